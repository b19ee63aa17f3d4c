''' <summary>
''' The 1-based steps of a cycle.
''' </summary>
Friend Class Steps
    Inherits ItemCollection(Of StepInfo)

    ''' <summary>
    ''' Index 0 (or past the end) appends; index n inserts the new step as step n.
    ''' </summary>
    Public Function Add(ByVal Index As Integer) As StepInfo
        Dim NewStep As New StepInfo
        If Index > 0 And Index <= mCol.Count Then
            mCol.Add(NewStep, , Index)
        Else
            mCol.Add(NewStep)
        End If
        Add = NewStep
    End Function

    ''' <summary>
    ''' Copies everything of step lSource into step lTarget.
    ''' </summary>
    Public Sub StepReplicate(ByVal lSource As Integer, ByVal lTarget As Integer)
        Dim Source As StepInfo = Item(lSource)
        Dim Target As StepInfo = Item(lTarget)
        Dim Manip As ManipVar
        Dim Intr As InteractionInfo

        Target.Description = Source.Description
        Target.RefStep = Source.RefStep
        With Target.StepControls
            .Controlled = Source.StepControls.Controlled
            .StepTime.CopyFrom(Source.StepControls.StepTime)
            .MonitoredVar.CopyFrom(Source.StepControls.MonitoredVar)
            .Comparator = Source.StepControls.Comparator
            .ComparedVar = Source.StepControls.ComparedVar
            .Expression = Source.StepControls.Expression
            .DependentStep = Source.StepControls.DependentStep
            .StepTimeNodes = Source.StepControls.StepTimeNodes
        End With
        Target.Manipulated.ClearAll()
        For Each Manip In Source.Manipulated
            Target.Manipulated.AddCopy(Manip)
        Next
        Target.Interactions.ClearAll()
        For Each Intr In Source.Interactions
            Target.Interactions.Add(Intr.BlockPath, Intr.InteractingStep)
        Next
        Target.Others.ScriptName = Source.Others.ScriptName
        Target.Others.ExecuteScript = Source.Others.ExecuteScript
        Target.Others.TakeSnapshot = Source.Others.TakeSnapshot
    End Sub

End Class

''' <summary>
''' The manipulated variables of a step, 1-based and keyed by variable path: Item takes a position
''' or a path.
''' </summary>
Friend Class ManipVars
    Inherits ItemCollection(Of ManipVar)

    Public Function Add(ByVal VarPath As String, ByVal Value As Double, ByVal Units As String, ByVal Spec As String) As ManipVar
        Dim NewVar As New ManipVar With {.VarPath = VarPath, .Value = Value, .Units = Units, .Spec = Spec}
        mCol.Add(NewVar, VarPath)
        Add = NewVar
    End Function

    ''' <summary>Adds a copy of Source with its units factors and ramp.</summary>
    Public Function AddCopy(ByVal Source As ManipVar) As ManipVar
        AddCopy = Add(Source.VarPath, Source.Value, Source.Units, Source.Spec)
        AddCopy.BaseUOM = Source.BaseUOM
        AddCopy.UOMMult = Source.UOMMult
        AddCopy.UOMOffset = Source.UOMOffset
        AddCopy.RampControls.RampType = Source.RampControls.RampType
        AddCopy.RampControls.RampTime.CopyFrom(Source.RampControls.RampTime)
        AddCopy.RampControls.TargetValue = Source.RampControls.TargetValue
    End Function

    Public Function Exists(ByVal VarPath As String) As Boolean
        Exists = mCol.Contains(VarPath)
    End Function

End Class

''' <summary>
''' The flowsheet's interactions, 1-based in flowsheet order. In CycleData each item names an
''' interaction block; in a step each item also holds that step's partner step (0 when none).
''' </summary>
Friend Class Interactions
    Inherits ItemCollection(Of InteractionInfo)

    Public Function Add(ByVal BlockPath As String, ByVal InteractingStep As Integer) As InteractionInfo
        Dim NewIntr As New InteractionInfo With {.BlockPath = BlockPath, .InteractingStep = InteractingStep}
        mCol.Add(NewIntr)
        Add = NewIntr
    End Function

    ''' <summary>True when the step has a partner in any interaction.</summary>
    Public Function Present() As Boolean
        Dim Intr As InteractionInfo
        For Each Intr In mCol
            If Intr.InteractingStep <> 0 Then Return True
        Next
        Present = False
    End Function

    ''' <summary>True when the step has a partner earlier than step lStep.</summary>
    Public Function PresentP(ByVal lStep As Integer) As Boolean
        Dim Intr As InteractionInfo
        For Each Intr In mCol
            If Intr.InteractingStep <> 0 And Math.Abs(Intr.InteractingStep) < lStep Then Return True
        Next
        PresentP = False
    End Function

End Class

''' <summary>
''' Items kept 1-based in a Collection, as Cycles keeps its cycles; Item takes a position or a key.
''' </summary>
Friend MustInherit Class ItemCollection(Of T)
    Implements System.Collections.IEnumerable

    Protected mCol As Collection

    Public Sub ClearAll()
        mCol = New Collection
    End Sub

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As T
        Get
            Item = mCol.Item(vntIndexKey)
        End Get
    End Property
    Public ReadOnly Property Count() As Integer
        Get
            Count = mCol.Count
        End Get
    End Property
    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        GetEnumerator = mCol.GetEnumerator
    End Function
    Public Sub Remove(ByVal vntIndexKey As Object)
        mCol.Remove(vntIndexKey)
    End Sub
    Private Sub Class_Initialize()
        mCol = New Collection
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize()
    End Sub
End Class
