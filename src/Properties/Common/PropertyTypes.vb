Namespace Properties.Common

    ''' <summary>
    ''' Property grid ids of the common appearance properties, kept apart from the ids of
    ''' PropertyIdEnumeration.
    ''' </summary>
    Public Enum PropertyTypes
        PropertyTypeBoolean = 100
        PropertyTypeColor
        PropertyTypeInteger
    End Enum

End Namespace
