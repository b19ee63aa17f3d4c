''' <summary>
''' A value with its units and the factors that take it to base units:
''' base = Value * UOMMult + UOMOffset. Serves step times, monitored variables and ramp times.
''' </summary>
Friend Class VarInfo

    Public VarPath As String = "[Undefined]"
    Public Value As Double
    Public Units As String = ""
    Public BaseUOM As String = ""
    Public UOMMult As Double = 1
    Public UOMOffset As Double

    Public Sub CopyFrom(ByVal Source As VarInfo)
        VarPath = Source.VarPath
        Value = Source.Value
        Units = Source.Units
        BaseUOM = Source.BaseUOM
        UOMMult = Source.UOMMult
        UOMOffset = Source.UOMOffset
    End Sub

    Public ReadOnly Property BaseValue() As Double
        Get
            BaseValue = Value * UOMMult + UOMOffset
        End Get
    End Property

End Class
