Imports ADSIMShared.General

Friend Class Cycles
    Implements System.Collections.IEnumerable
    'PURPOSE: Collection to hold Cycles

    Private mCol As Collection

    Public Function CycleReplicate(ByVal lSource As Integer, _
                                   ByVal lTarget As Integer) As Boolean
        'PURPOSE: Duplicates source cyclegroup into target cyclegroup
        'Inputs:  lSourceStep - source cyclegroup to duplicate from
        '         lTargetStep - destination cyclegroup to duplicate into
        'Assumes: Tests if source and target are out of range or the same
        Dim ManipTemp As ManipVar
        Dim Intr As InteractionInfo
        Dim StepInfoSource As StepInfo
        Dim ManipVarSource As ManipVar
        Dim CycTemp As CycleInfo
        Dim CycleControlsSource As CycleControls
        Dim StepControlsSource As StepControls
        Dim RampControlsSource As RampControls


        Try
            Err.Clear()
            ' Cycles are 1-based. A target equal to the source, or an index above Count, leaves
            ' everything unchanged.
            If lSource <= mCol.Count And _
               lTarget <= mCol.Count And _
               lSource <> lTarget Then

                'NOTE: INITIALIZE SOURCE CYCLE DATA
                CycTemp = Me.Item(lSource)
                'NOTE: INITIALIZE TARGET CYCLE DATA (NO EXTRA DATA HERE)
                Me.Item(lTarget).bDirty = True
                Me.Item(lTarget).bErrors = CycTemp.bErrors
                ' Example: "Feed" copied from cycle 2 becomes "Feed [copy of cycle 2]".
                Me.Item(lTarget).Description = CycTemp.Description & _
                                               " [copy of cycle " & _
                                               lSource & "]"

                'Note: COPY CYCLE CONTROLS INFORMATION
                CycleControlsSource = CycTemp.CycleControls
                Me.Item(lTarget).CycleControls.MaxCycles = CycleControlsSource.MaxCycles
                Me.Item(lTarget).CycleControls.RecordFreq = CycleControlsSource.RecordFreq
                Me.Item(lTarget).CycleControls.RecordIni = CycleControlsSource.RecordIni
                Me.Item(lTarget).CycleControls.TakeSnapshot = CycleControlsSource.TakeSnapshot
                Me.Item(lTarget).CycleControls.ConvTol = CycleControlsSource.ConvTol
                CycleControlsSource = Nothing

                'Note: COPY TASK CONTROLS INFORMATION
                ' The copy never inherits the source's generated or active state. Its task name
                ' follows the "Cycle<n>" form that KillCycleTask searches for.
                Me.Item(lTarget).TaskControls.Activated = False
                Me.Item(lTarget).TaskControls.Generated = False
                Me.Item(lTarget).TaskControls.TaskName = "Cycle" & CStr(lTarget)

                'NOTE: ERASE BOGUS STEP NUMBER 0
                Me.Item(lTarget).Steps.ClearAll()

                'NOTE: INITIALIZE STEPS OF SRC CYCLE TO TARLGET CYCLE
                Dim tail As StepInfo
                For Each StepInfoSource In CycTemp.Steps
                    tail = Me.Item(lTarget).Steps.Add(0)

                    'NOTE: COPY STEPINFO INFORMATION
                    tail.Description = StepInfoSource.Description
                    tail.RefStep = StepInfoSource.RefStep

                    'NOTE: COPY STEP CONTROLS INFORMATION
                    StepControlsSource = StepInfoSource.StepControls
                    tail.StepControls.Controlled = StepControlsSource.Controlled
                    ' Only the fields used by the chosen control type are copied. Other
                    ' step-control fields keep whatever Steps.Add gave them, and VarControl2
                    ' copies the monitored path but not its value or units.
                    Select Case StepControlsSource.Controlled
                        Case Controlled.TimeControl
                            tail.StepControls.StepTime.Value = StepControlsSource.StepTime.Value
                            tail.StepControls.StepTime.Units = StepControlsSource.StepTime.Units
                            tail.StepControls.StepTime.BaseUOM = StepControlsSource.StepTime.BaseUOM
                            tail.StepControls.StepTime.UOMMult = StepControlsSource.StepTime.UOMMult
                            tail.StepControls.StepTime.UOMOffset = StepControlsSource.StepTime.UOMOffset
                        Case Controlled.VarControl
                            tail.StepControls.Comparator = StepControlsSource.Comparator
                            tail.StepControls.MonitoredVar.VarPath = StepControlsSource.MonitoredVar.VarPath
                            tail.StepControls.MonitoredVar.Value = StepControlsSource.MonitoredVar.Value
                            tail.StepControls.MonitoredVar.Units = StepControlsSource.MonitoredVar.Units
                            tail.StepControls.MonitoredVar.BaseUOM = StepControlsSource.MonitoredVar.BaseUOM
                            tail.StepControls.MonitoredVar.UOMMult = StepControlsSource.MonitoredVar.UOMMult
                            tail.StepControls.MonitoredVar.UOMOffset = StepControlsSource.MonitoredVar.UOMOffset
                        Case Controlled.VarControl2
                            tail.StepControls.Comparator = StepControlsSource.Comparator
                            tail.StepControls.MonitoredVar.VarPath = StepControlsSource.MonitoredVar.VarPath
                            tail.StepControls.ComparedVar = StepControlsSource.ComparedVar
                        Case Controlled.ExprControl
                            tail.StepControls.Expression = StepControlsSource.Expression
                        Case Controlled.CondControl
                            tail.StepControls.DependentStep = StepControlsSource.DependentStep
                    End Select
                    StepControlsSource = Nothing

                    'NOTE: CREATE THE MANIPULATED VARIABJLE STRUCTURE
                    For Each ManipVarSource In StepInfoSource.Manipulated
                        ' Add takes path, value, units and spec only. UOM factors and ramp data
                        ' must be set afterwards or they keep their defaults.
                        ManipTemp = tail.Manipulated.Add(ManipVarSource.VarPath, ManipVarSource.Value, ManipVarSource.Units, ManipVarSource.Spec)
                        ManipTemp.BaseUOM = ManipVarSource.BaseUOM
                        ManipTemp.UOMMult = ManipVarSource.UOMMult
                        ManipTemp.UOMOffset = ManipVarSource.UOMOffset

                        'Note:INSERT RAMPCONTROL INFO
                        RampControlsSource = ManipVarSource.RampControls
                        ManipTemp.RampControls.RampType = RampControlsSource.RampType
                        ManipTemp.RampControls.RampTime.Value = RampControlsSource.RampTime.Value
                        ManipTemp.RampControls.RampTime.Units = RampControlsSource.RampTime.Units
                        ManipTemp.RampControls.RampTime.BaseUOM = RampControlsSource.RampTime.BaseUOM
                        ManipTemp.RampControls.RampTime.UOMMult = RampControlsSource.RampTime.UOMMult
                        ManipTemp.RampControls.RampTime.UOMOffset = RampControlsSource.RampTime.UOMOffset
                        ManipTemp.RampControls.TargetValue = RampControlsSource.TargetValue
                        RampControlsSource = Nothing

                    Next
                    ManipTemp = Nothing

                    'NOTE: CREATE THE INTERACTIONS STRUCTURES FOR THE STEP
                    tail.Interactions.ClearAll()
                    For Each Intr In StepInfoSource.Interactions
                        tail.Interactions.Add(Intr.BlockPath, Intr.InteractingStep)
                    Next
                Next
                tail = Nothing
                CycTemp = Nothing
            End If
        Catch ex As Exception
            ' An exception partway through leaves the target partly overwritten. Nothing is rolled
            ' back.
            DisplayError("CycleReplicate")
        End Try
    End Function
    Public Function ClearAll() As Boolean
        ' Collection is 1-based and reindexes after each removal, so removing item 1 until empty
        ' clears it.
        While (mCol.Count > 0)
            mCol.Remove(1)
        End While
    End Function
    Public Function Add(Optional ByVal sKey As String = "") As CycleInfo
        Dim NewCycle As CycleInfo
        NewCycle = New CycleInfo
        ' An empty key adds the item unkeyed. A key already in the collection makes Collection.Add
        ' throw.
        If Len(sKey) > 0 Then
            mCol.Add(NewCycle, sKey)
        Else
            mCol.Add(NewCycle)
        End If
        Add = NewCycle
        NewCycle = Nothing
    End Function

    Default Public ReadOnly Property Item(ByVal vntIndexKey As Object) As CycleInfo
        Get
            ' vntIndexKey is either a 1-based position or a string key.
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
    Private Sub Class_Terminate()
        mCol = Nothing
    End Sub
End Class
