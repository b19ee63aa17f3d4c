''' <summary>
''' Codes that the rest of the control compares as plain numbers.
''' </summary>
Friend Module COConst

    ''' <summary>How a step ends: StepControls.Controlled.</summary>
    Public Enum Controlled
        TimeControl = 0
        VarControl = 1
        VarControl2 = 2
        ExprControl = 3
        CondControl = 4
    End Enum

    Public Enum AMControlledBy
        Time = 0
        External = 4
    End Enum

    Public Enum VariableFlags
        cpeDependentStepTime = 4
    End Enum

End Module
