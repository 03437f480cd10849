Namespace Algebra

    ''' <summary>Ids of the rows the equations settings append to the property grid.</summary>
    Public Enum PropertyBuilderTypeEnumeration
        [Integer] = 1
        Checkbox = 2
        Edit = 12
        EditDecimal = 4
        EditUpDown = 5
    End Enum

    ''' <summary>LeftSide lays out expression = solution, RightSide solution = expression.</summary>
    Public Enum EquationSideEnumeration
        LeftSide
        RightSide
    End Enum

    ''' <summary>The operation codes an inequality's value set stores.</summary>
    Public Enum EquationOperation
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    Public Enum NumericOperation
        Addition
        Subtraction
        Multiplication
        Division
    End Enum

    ''' <summary>x + 3, 3 + x, 3x, x/3.</summary>
    Public Enum LinearInequalityElementOrder
        VariableOperationValue
        ValueOperationVariable
        ValueVariableValue
        VariableValueOperation
    End Enum

End Namespace
