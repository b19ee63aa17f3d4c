''' <summary>
''' One step of a cycle: how it ends, what it manipulates, how it interacts and what else it does.
''' </summary>
Friend Class StepInfo

    Public Description As String = "Undefined Step Description"
    ''' <summary>The earlier step that times this one through an interaction; 0 when none.</summary>
    Public RefStep As Integer
    Public ReadOnly StepControls As New StepControls
    Public ReadOnly Manipulated As New ManipVars
    Public ReadOnly Interactions As New Interactions
    Public ReadOnly Others As New Others

End Class

''' <summary>
''' How a step ends: Controlled is 0 time, 1 variable vs value, 2 variable vs variable, 3 expression,
''' 4 another step.
''' </summary>
Friend Class StepControls

    Public Controlled As Integer
    Public ReadOnly StepTime As New VarInfo With {.VarPath = "", .Units = "s", .BaseUOM = "s"}
    Public ReadOnly MonitoredVar As New VarInfo
    Public Comparator As String = ">="
    Public ComparedVar As String = "[Undefined]"
    Public Expression As String = ""
    Public DependentStep As Integer
    Public StepTimeNodes As Integer = 5

End Class

''' <summary>
''' The end-of-step script and snapshot.
''' </summary>
Friend Class Others

    Public ScriptName As String = ""
    Public ExecuteScript As Boolean
    Public TakeSnapshot As Boolean

End Class

''' <summary>
''' A manipulated variable of a step and how it moves to its value.
''' </summary>
Friend Class ManipVar

    Public VarPath As String
    Public Value As Double
    Public Units As String
    Public Spec As String
    Public BaseUOM As String = ""
    Public UOMMult As Double = 1
    Public UOMOffset As Double
    Public ReadOnly RampControls As New RampControls

End Class

''' <summary>
''' RampType is 0 for a step change, 1 for a linear ramp and 2 for an S-shaped ramp.
''' </summary>
Friend Class RampControls

    Public RampType As Integer
    Public ReadOnly RampTime As New VarInfo With {.VarPath = ""}
    Public TargetValue As Double

End Class

''' <summary>
''' One flowsheet interaction seen from a step: the partner step, 0 when none.
''' </summary>
Friend Class InteractionInfo

    Public BlockPath As String
    Public InteractingStep As Integer

End Class
