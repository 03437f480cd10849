''' <summary>
''' Friend module-level fields shared across the project: two path strings and two symbol strings
''' that start empty, and Boolean flags that start False until other code sets them.
''' </summary>
Module MyGlobalVariables
    Friend OpenWithFilePath As String = String.Empty
    Friend OpenWithFilePathAndPrint As String = String.Empty
    Friend BasicFacts As Boolean
    Friend Professional As Boolean
    Friend Enterprise As Boolean
    Friend Site As Boolean
    Friend Basic As Boolean
    Friend Starter As Boolean
    Friend DebugBuild As Boolean
    Friend DoLogging As Boolean
    Friend SubtractionSymbol As String = String.Empty
    Friend AdditionSymbol As String = String.Empty
End Module
