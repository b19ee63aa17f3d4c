''' <summary>
''' A cycle's repeat, recording and chaining settings.
''' </summary>
Friend Class CycleControls

    Public MaxCycles As Integer
    Public RecordIni As Integer
    Public RecordFreq As Integer
    Public TakeSnapshot As Boolean
    Public ConvTest As Boolean
    Public ConvTol As Double
    Public ControlsReporting As Boolean
    Public NextCycle As Integer
    Public LastCycle As Integer
    Public IsStartingCycle As Boolean

    Private Sub Class_Initialize()
        MaxCycles = 1
        RecordIni = 1
        RecordFreq = 1
        ConvTol = 0.00001
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub

End Class

''' <summary>
''' The state of a cycle's task in the flowsheet.
''' </summary>
Friend Class TaskControls

    Public Activated As Boolean
    Public Generated As Boolean
    Public TaskName As String = ""

End Class
