Namespace MyMath

    ''' <summary>
    ''' Utilities.X names whose work is done by StringUtilities and the random numbers of Utilities.
    ''' </summary>
    Partial Module Utilities

        Public Function GetNewRandom(ByVal max As Integer) As Integer
            ' Both overloads pass their bounds unchanged to m_myRandom, so every number drawn here
            ' comes from one shared generator and each call advances it.
            Return m_myRandom.Next(max)
        End Function

        Public Function GetNewRandom(ByVal min As Integer, ByVal max As Integer) As Integer
            ' The min and max pair goes to the same generator as the one-bound overload, so calls
            ' to either overload share one sequence.
            Return m_myRandom.Next(min, max)
        End Function

        Public Function GetStringWidth(ByVal text As String, ByVal font As Font) As Integer
            ' Width goes through the non-buffered measure of StringUtilities, while the height and
            ' line members below call its methods of the same name.
            Return StringUtilities.GetNonBufferedStringWidth(text, font)
        End Function

        Public Function GetSingleLineStringHeight(ByVal text As String, ByVal font As Font) As Integer
            Return StringUtilities.GetSingleLineStringHeight(text, font)
        End Function

        Public Function GetStringHeight(ByVal text As String, ByVal font As Font, ByVal width As Integer) As Integer
            Return StringUtilities.GetStringHeight(text, font, width)
        End Function

        Public Function GetTextLines(ByVal text As String, ByVal width As Decimal, ByVal font As Font) As ArrayList
            Return StringUtilities.GetTextLines(text, width, font)
        End Function

    End Module

End Namespace
