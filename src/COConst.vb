''' <summary>
''' Codes that the control's data and views share.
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

End Module
