Option Strict Off
Option Explicit On

''' <summary>
''' All cycles of the organizer block, with the flowsheet's interactions. Stores into and loads
''' from the block handed in as DataStore, and writes each cycle's task into the flowsheet.
''' DataStore and the host objects reached from it are late bound.
''' </summary>
Friend Class CycleData

    Public ReadOnly Cycles As New Cycles
    ''' <summary>The flowsheet's interaction blocks, in flowsheet order.</summary>
    Public ReadOnly Interactions As New Interactions
    Public IsCSS As Boolean
    ''' <summary>Set when the data changed outside any one cycle, e.g. a cycle was deleted.</summary>
    Public bDirty As Boolean

    ''' <summary>True when any cycle holds unstored changes.</summary>
    Public ReadOnly Property CyclesDirty() As Boolean
        Get
            For Each oCycle As CycleInfo In Cycles
                If oCycle.bDirty Then Return True
            Next
            CyclesDirty = False
        End Get
    End Property

    ''' <summary>True when any cycle failed to generate.</summary>
    Public ReadOnly Property CyclesErrors() As Boolean
        Get
            For Each oCycle As CycleInfo In Cycles
                If oCycle.bErrors Then Return True
            Next
            CyclesErrors = False
        End Get
    End Property

#Region "Storage"
    ''' <summary>
    ''' Reads every cycle stored in the block and the flowsheet's interaction blocks. Returns the
    ''' cycle to show: the first active one, else 1.
    ''' </summary>
    Public Function LoadData(ByVal DataStore As Object, ByVal Vars As Object) As Integer
        Dim oCycle As CycleInfo
        Dim oStep As StepInfo
        Dim oManip As ManipVar
        Dim oStoredCycle As Object, oStoredStep As Object
        Dim lCycle As Integer, lStep As Integer, lIndex As Integer, X As Integer
        Dim lPartner As Integer

        Interactions.ClearAll()
        For Each oBlock As Object In DataStore.Application.Simulation.Flowsheet.Blocks
            If oBlock.TypeName Like "*Interaction*" Then Interactions.Add(oBlock.GetPath, 0)
        Next

        Cycles.ClearAll()
        LoadData = 0
        For lCycle = 1 To CInt(DataStore.NumDefCycles.Value)
            oCycle = Cycles.Add()
            oStoredCycle = DataStore.Cycle_Data(lCycle)
            oCycle.Description = Stored(oStoredCycle.Description, oCycle.Description)
            With oCycle.CycleControls
                .MaxCycles = Stored(oStoredCycle.MaxCycles, .MaxCycles)
                .RecordIni = Stored(oStoredCycle.RecordIni, .RecordIni)
                .RecordFreq = Stored(oStoredCycle.RecordFreq, .RecordFreq)
                .TakeSnapshot = Stored(oStoredCycle.TakeSnapshot, .TakeSnapshot)
                .ConvTest = Stored(oStoredCycle.ConvTest, .ConvTest)
                .ConvTol = Stored(oStoredCycle.ConvTol, .ConvTol)
                .ControlsReporting = Stored(oStoredCycle.ControlsReporting, .ControlsReporting)
                .NextCycle = Stored(oStoredCycle.NextCycle, .NextCycle)
                .LastCycle = Stored(oStoredCycle.LastCycle, .LastCycle)
                .IsStartingCycle = Stored(oStoredCycle.IsStartingCycle, .IsStartingCycle)
            End With
            oCycle.TaskControls.Generated = Stored(oStoredCycle.Generated, False)
            oCycle.TaskControls.Activated = Stored(oStoredCycle.ActiveCycle, False)
            oCycle.TaskControls.TaskName = Stored(oStoredCycle.TaskName, "")
            If oCycle.TaskControls.Activated And LoadData = 0 Then LoadData = lCycle

            For lStep = 1 To Math.Max(1, CInt(Stored(oStoredCycle.NumSteps, 1)))
                oStep = oCycle.Steps.Add(0)
                oStoredStep = oStoredCycle.Step_Data(lStep)
                oStep.Description = Stored(oStoredStep.Description, oStep.Description)
                oStep.RefStep = Stored(oStoredStep.RefStep, 0)
                With oStep.StepControls
                    .Controlled = Stored(oStoredStep.Controlled, 0)
                    LoadVarInfo(oStoredStep.StepTime, .StepTime)
                    LoadVarInfo(oStoredStep.MonitoredVar, .MonitoredVar)
                    .Comparator = Stored(oStoredStep.Comparator, .Comparator)
                    .ComparedVar = Stored(oStoredStep.ComparedVar, .ComparedVar)
                    .Expression = Stored(oStoredStep.Expression, .Expression)
                    .DependentStep = Stored(oStoredStep.DependentStep, 0)
                    .StepTimeNodes = Stored(oStoredStep.StepTimeNodes, .StepTimeNodes)
                End With
                oStep.Others.ScriptName = Stored(oStoredStep.ScriptName, "")
                oStep.Others.ExecuteScript = Stored(oStoredStep.ExecuteScript, False)
                oStep.Others.TakeSnapshot = Stored(oStoredStep.TakeSnapshot, False)

                For lIndex = 1 To CInt(Stored(oStoredStep.NumManip, 0))
                    With oStoredStep.Manip(lIndex)
                        oManip = oStep.Manipulated.Add(.VarPath.Value, .Amount.Value, .UOM.Value, .VarSpec.Value)
                        oManip.BaseUOM = .BaseUOM.Value
                        oManip.UOMMult = .UOMMult.Value
                        oManip.UOMOffset = .UOMOffset.Value
                        oManip.RampControls.RampType = .RampType.Value
                        oManip.RampControls.TargetValue = .Target.Value
                        LoadVarInfo(.RampTime, oManip.RampControls.RampTime)
                    End With
                Next

                ' One entry per flowsheet interaction, in flowsheet order, whatever was stored.
                For X = 1 To Interactions.Count
                    lPartner = 0
                    For lIndex = 1 To CInt(Stored(oStoredStep.NumInteractions, 0))
                        If oStoredStep.Interaction(lIndex).BlockPath.Value = Interactions(X).BlockPath Then lPartner = oStoredStep.Interaction(lIndex).InteractingStep.Value
                    Next
                    oStep.Interactions.Add(Interactions(X).BlockPath, lPartner)
                Next
            Next
            CheckInteractions(lCycle)
        Next

        ' Exactly one cycle controls reporting.
        If Cycles.Count > 0 Then
            Dim bReporting As Boolean = False
            For Each oCycle In Cycles
                If oCycle.CycleControls.ControlsReporting Then bReporting = True
            Next
            If Not bReporting Then Cycles(1).CycleControls.ControlsReporting = True
        End If

        If LoadData = 0 Then LoadData = 1
        bDirty = False
    End Function

    ''' <summary>
    ''' Writes every cycle into the block and clears the dirty flags.
    ''' </summary>
    Public Sub StoreData(ByVal DataStore As Object)
        Dim oCycle As CycleInfo
        Dim oStep As StepInfo
        Dim lCycle As Integer, lStep As Integer, lIndex As Integer

        DataStore.NumDefCycles.Value = Cycles.Count
        For lCycle = 1 To Cycles.Count
            oCycle = Cycles(lCycle)
            With DataStore.Cycle_Data(lCycle)
                .NumSteps.Value = oCycle.Steps.Count
                .Description.Value = oCycle.Description
                .MaxCycles.Value = oCycle.CycleControls.MaxCycles
                .RecordIni.Value = oCycle.CycleControls.RecordIni
                .RecordFreq.Value = oCycle.CycleControls.RecordFreq
                .TakeSnapshot.Value = oCycle.CycleControls.TakeSnapshot
                .ConvTest.Value = oCycle.CycleControls.ConvTest
                .ConvTol.Value = oCycle.CycleControls.ConvTol
                .ControlsReporting.Value = oCycle.CycleControls.ControlsReporting
                .NextCycle.Value = oCycle.CycleControls.NextCycle
                .LastCycle.Value = oCycle.CycleControls.LastCycle
                .IsStartingCycle.Value = oCycle.CycleControls.IsStartingCycle
                .Generated.Value = oCycle.TaskControls.Generated
                .ActiveCycle.Value = oCycle.TaskControls.Activated
                .TaskName.Value = oCycle.TaskControls.TaskName

                For lStep = 1 To oCycle.Steps.Count
                    oStep = oCycle.Steps(lStep)
                    With .Step_Data(lStep)
                        .Description.Value = oStep.Description
                        .RefStep.Value = oStep.RefStep
                        .Controlled.Value = oStep.StepControls.Controlled
                        StoreVarInfo(.StepTime, oStep.StepControls.StepTime)
                        StoreVarInfo(.MonitoredVar, oStep.StepControls.MonitoredVar)
                        .Comparator.Value = oStep.StepControls.Comparator
                        .ComparedVar.Value = oStep.StepControls.ComparedVar
                        .Expression.Value = oStep.StepControls.Expression
                        .DependentStep.Value = oStep.StepControls.DependentStep
                        .StepTimeNodes.Value = oStep.StepControls.StepTimeNodes
                        .ScriptName.Value = oStep.Others.ScriptName
                        .ExecuteScript.Value = oStep.Others.ExecuteScript
                        .TakeSnapshot.Value = oStep.Others.TakeSnapshot

                        .NumManip.Value = oStep.Manipulated.Count
                        lIndex = 0
                        For Each oManip As ManipVar In oStep.Manipulated
                            lIndex += 1
                            With .Manip(lIndex)
                                .VarPath.Value = oManip.VarPath
                                .Amount.Value = oManip.Value
                                .UOM.Value = oManip.Units
                                .VarSpec.Value = oManip.Spec
                                .BaseUOM.Value = oManip.BaseUOM
                                .UOMMult.Value = oManip.UOMMult
                                .UOMOffset.Value = oManip.UOMOffset
                                .RampType.Value = oManip.RampControls.RampType
                                .Target.Value = oManip.RampControls.TargetValue
                                StoreVarInfo(.RampTime, oManip.RampControls.RampTime)
                            End With
                        Next

                        .NumInteractions.Value = oStep.Interactions.Count
                        For lIndex = 1 To oStep.Interactions.Count
                            .Interaction(lIndex).BlockPath.Value = oStep.Interactions(lIndex).BlockPath
                            .Interaction(lIndex).InteractingStep.Value = oStep.Interactions(lIndex).InteractingStep
                        Next
                    End With
                Next
            End With
            oCycle.bDirty = False
        Next
        bDirty = False
    End Sub

    ''' <summary>The stored value, or Default when the block holds none.</summary>
    Private Function Stored(ByVal Item As Object, ByVal DefaultValue As Object) As Object
        Stored = Item.Value
        If Stored Is Nothing Then Stored = DefaultValue
    End Function

    Private Sub StoreVarInfo(ByVal Item As Object, ByVal Info As VarInfo)
        Item.VarPath.Value = Info.VarPath
        Item.Amount.Value = Info.Value
        Item.UOM.Value = Info.Units
        Item.BaseUOM.Value = Info.BaseUOM
        Item.UOMMult.Value = Info.UOMMult
        Item.UOMOffset.Value = Info.UOMOffset
    End Sub

    Private Sub LoadVarInfo(ByVal Item As Object, ByVal Info As VarInfo)
        Info.VarPath = Stored(Item.VarPath, Info.VarPath)
        Info.Value = Stored(Item.Amount, Info.Value)
        Info.Units = Stored(Item.UOM, Info.Units)
        Info.BaseUOM = Stored(Item.BaseUOM, Info.BaseUOM)
        Info.UOMMult = Stored(Item.UOMMult, Info.UOMMult)
        Info.UOMOffset = Stored(Item.UOMOffset, Info.UOMOffset)
    End Sub
#End Region

#Region "Rules"
    ''' <summary>
    ''' Follows DependentStep from a step ended by another step to the step that carries the time.
    ''' A step with no dependency is its own root.
    ''' </summary>
    Public Function RootStepDependency(ByVal CycleNum As Integer, ByVal StepNum As Integer) As Integer
        RootStepDependency = StepNum
        With Cycles(CycleNum).Steps
            Do While .Item(RootStepDependency).StepControls.Controlled = Controlled.CondControl And .Item(RootStepDependency).StepControls.DependentStep <> 0 _
                     And .Item(RootStepDependency).StepControls.DependentStep <> RootStepDependency
                RootStepDependency = .Item(RootStepDependency).StepControls.DependentStep
            Loop
        End With
    End Function

    ''' <summary>
    ''' Gives every step one entry per flowsheet interaction and sets its RefStep to its earlier
    ''' interacting partner (0 when none). A step timed through an interaction loses any dependency
    ''' on another step.
    ''' </summary>
    Public Sub CheckInteractions(ByVal CycleNum As Integer)
        Dim lStep As Integer, X As Integer, lPartner As Integer
        With Cycles(CycleNum)
            For lStep = 1 To .Steps.Count
                With .Steps(lStep)
                    Do While .Interactions.Count < Interactions.Count
                        .Interactions.Add(Interactions(.Interactions.Count + 1).BlockPath, 0)
                    Loop
                    .RefStep = 0
                    For X = 1 To .Interactions.Count
                        lPartner = Math.Abs(.Interactions(X).InteractingStep)
                        If lPartner <> 0 And lPartner < lStep And .RefStep = 0 Then .RefStep = lPartner
                    Next
                    If .RefStep <> 0 And .StepControls.Controlled = Controlled.CondControl Then
                        .StepControls.Controlled = Controlled.TimeControl
                        .StepControls.DependentStep = 0
                    End If
                End With
            Next
        End With
    End Sub

    ''' <summary>
    ''' Steps ended by another step, or timed through an interaction, take their governing step's
    ''' time. Ramps longer than a time-controlled step are cut to the step time.
    ''' </summary>
    Public Sub CheckTimes(ByVal CycleNum As Integer, ByVal DataStore As Object, ByVal Vars As Object)
        Dim lStep As Integer
        With Cycles(CycleNum)
            For lStep = 1 To .Steps.Count
                Dim oGoverning As StepInfo = .Steps(GoverningStep(CycleNum, lStep))
                With .Steps(lStep).StepControls
                    .StepTime.CopyFrom(oGoverning.StepControls.StepTime)
                    If oGoverning.StepControls.Controlled = Controlled.TimeControl Then
                        For Each oManip As ManipVar In Cycles(CycleNum).Steps(lStep).Manipulated
                            If oManip.RampControls.RampType <> 0 And oManip.RampControls.RampTime.BaseValue > .StepTime.BaseValue Then
                                DataStore.Application.Msg("Ramped variable " & oManip.VarPath & " in step " & lStep & " has its ramp time cut to the step time.")
                                oManip.RampControls.RampTime.CopyFrom(.StepTime)
                            End If
                        Next
                    End If
                End With
            Next
        End With
    End Sub

    ''' <summary>The step whose time ends StepNum: through RefStep or DependentStep, else itself.</summary>
    Private Function GoverningStep(ByVal CycleNum As Integer, ByVal StepNum As Integer) As Integer
        Dim lRoot As Integer
        GoverningStep = StepNum
        With Cycles(CycleNum).Steps
            Do
                If .Item(GoverningStep).RefStep <> 0 Then
                    GoverningStep = .Item(GoverningStep).RefStep
                Else
                    lRoot = RootStepDependency(CycleNum, GoverningStep)
                    If lRoot = GoverningStep Then Exit Do
                    GoverningStep = lRoot
                End If
            Loop
        End With
    End Function
#End Region

#Region "Tasks"
    ''' <summary>
    ''' Writes the task "Cycle&lt;n&gt;" into the flowsheet from the cycle's data, in base units, marks
    ''' the cycle generated and active and stores the data into the block. A step whose end cannot be
    ''' written is reported through the host's messages, marks the cycle's errors and nothing is
    ''' written.
    ''' </summary>
    Public Function Generate(ByVal CycleNum As Integer, ByVal DataStore As Object, ByVal Vars As Object) As Boolean
        Dim oApp As Object = DataStore.Application
        Dim oFlow As Object = oApp.Simulation.Flowsheet
        Dim oCycle As CycleInfo = Cycles(CycleNum)
        Dim sTask As String = "Cycle" & CycleNum
        Dim sBlock As String = DataStore.GetPath
        Dim sText As New System.Text.StringBuilder
        Dim lStep As Integer, lGoverning As Integer
        Dim sPath As String

        oCycle.bErrors = False
        With oCycle.CycleControls
            If .IsStartingCycle Or .LastCycle = 0 Then
                sText.AppendLine("TASK " & sTask & " RUNS AT 0")
            Else
                sText.AppendLine("TASK " & sTask & " RUNS WHEN " & sBlock & ".HandOver == " & CycleNum)
            End If
            sText.AppendLine("  // " & oCycle.Description)
            If .ControlsReporting Then sText.AppendLine("  RECORD FROM " & .RecordIni & " EVERY " & .RecordFreq & ";")
            sText.AppendLine("  REPEAT " & .MaxCycles & " TIMES" & If(.ConvTest, " UNTIL CONVERGED " & Num(.ConvTol), ""))
        End With

        For lStep = 1 To oCycle.Steps.Count
            With oCycle.Steps(lStep)
                sText.AppendLine("    // Step " & lStep & ": " & .Description)
                For Each oManip As ManipVar In .Manipulated
                    sPath = oManip.VarPath
                    If IsCSS Then sPath = SpecPath(oFlow, Vars, sPath, lStep)
                    Select Case oManip.RampControls.RampType
                        Case 0
                            sText.AppendLine("    " & sPath & " : " & Num(oManip.Value * oManip.UOMMult + oManip.UOMOffset) & ";")
                        Case Else
                            sText.AppendLine("    RAMP (" & sPath & ", " & Num(oManip.RampControls.TargetValue * oManip.UOMMult + oManip.UOMOffset) & ", " &
                                             Num(oManip.RampControls.RampTime.BaseValue) & ", " & If(oManip.RampControls.RampType = 2, "S", "LINEAR") & ");")
                    End Select
                Next

                If .RefStep <> 0 Or .StepControls.Controlled = Controlled.CondControl Then
                    lGoverning = GoverningStep(CycleNum, lStep)
                    If lGoverning = lStep Then
                        StepError(oApp, oCycle, CycleNum, lStep, "depends on no other step")
                    Else
                        sText.AppendLine("    WAIT " & sBlock & ".Step_Time(" & lGoverning & ");")
                    End If
                Else
                    With .StepControls
                        Select Case .Controlled
                            Case Controlled.TimeControl
                                sText.AppendLine("    WAIT " & Num(.StepTime.BaseValue) & ";")
                            Case Controlled.VarControl, Controlled.VarControl2
                                If Not Defined(.MonitoredVar.VarPath) Then
                                    StepError(oApp, oCycle, CycleNum, lStep, "has no monitored variable")
                                ElseIf .Controlled = Controlled.VarControl Then
                                    sText.AppendLine("    WAIT FOR " & .MonitoredVar.VarPath & " " & .Comparator & " " & Num(.MonitoredVar.BaseValue) & ";")
                                ElseIf Not Defined(.ComparedVar) Then
                                    StepError(oApp, oCycle, CycleNum, lStep, "has no compared variable")
                                Else
                                    sText.AppendLine("    WAIT FOR " & .MonitoredVar.VarPath & " " & .Comparator & " " & .ComparedVar & ";")
                                End If
                            Case Controlled.ExprControl
                                If Trim(.Expression) = "" Then
                                    StepError(oApp, oCycle, CycleNum, lStep, "has an empty expression")
                                Else
                                    sText.AppendLine("    WAIT FOR " & Trim(.Expression) & ";")
                                End If
                        End Select
                    End With
                End If

                If .Others.ExecuteScript And .Others.ScriptName <> "" Then sText.AppendLine("    INVOKE " & .Others.ScriptName & ";")
                If .Others.TakeSnapshot Then sText.AppendLine("    SNAPSHOT """ & sTask & " Step " & lStep & """;")
            End With
        Next

        sText.AppendLine("  END REPEAT")
        If oCycle.CycleControls.TakeSnapshot Then sText.AppendLine("  SNAPSHOT """ & sTask & """;")
        If oCycle.CycleControls.NextCycle <> 0 Then sText.AppendLine("  " & sBlock & ".HandOver : " & oCycle.CycleControls.NextCycle & ";")
        sText.AppendLine("END")

        If oCycle.bErrors Then Return False

        DeleteTask(oFlow, sTask)
        oFlow.CreateTask(sTask, sText.ToString)
        oFlow.Resolve(sTask).Active = True
        oCycle.TaskControls.TaskName = sTask
        oCycle.TaskControls.Generated = True
        oCycle.TaskControls.Activated = True
        ' The block keeps the data that the task was written from.
        StoreData(DataStore)
        Generate = True
    End Function

    Private Sub StepError(ByVal oApp As Object, ByVal oCycle As CycleInfo, ByVal CycleNum As Integer, ByVal StepNum As Integer, ByVal sWhat As String)
        oApp.Msg("Cycle " & CycleNum & ", step " & StepNum & " " & sWhat & ": its end cannot be generated.")
        oCycle.bErrors = True
    End Sub

    Private Function Defined(ByVal VarPath As String) As Boolean
        Defined = VarPath <> "" And VarPath <> "[Undefined]"
    End Function

    Private Function Num(ByVal Value As Double) As String
        Num = Value.ToString("R", System.Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Sub DeleteTask(ByVal oFlow As Object, ByVal sTask As String)
        For Each oTask As Object In oFlow.Tasks
            If oTask.Name = sTask Then
                oFlow.DeleteTask(sTask)
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Removes cycle CycleNum and its task. Later cycles move down one number, links follow them,
    ''' and their tasks are written again under their new names, keeping their activation.
    ''' </summary>
    Public Sub DeleteCycle(ByVal CycleNum As Integer, ByVal DataStore As Object, ByVal Vars As Object)
        Dim oFlow As Object = DataStore.Application.Simulation.Flowsheet
        Dim oRegenerate As New List(Of CycleInfo)
        Dim lCycle As Integer

        ' The tasks of this and the later cycles go; the later ones come back under their new numbers.
        For lCycle = CycleNum To Cycles.Count
            If Cycles(lCycle).TaskControls.Generated Then
                DeleteTask(oFlow, "Cycle" & lCycle)
                If lCycle > CycleNum Then oRegenerate.Add(Cycles(lCycle))
            End If
        Next
        Cycles.Remove(CycleNum)

        ' Links to the deleted cycle are cut and links past it follow their cycles down.
        For Each oCycle As CycleInfo In Cycles
            With oCycle.CycleControls
                If (.NextCycle >= CycleNum Or .LastCycle >= CycleNum) And oCycle.TaskControls.Generated And Not oRegenerate.Contains(oCycle) Then oRegenerate.Add(oCycle)
                If .NextCycle >= CycleNum Then .NextCycle = If(.NextCycle = CycleNum, 0, .NextCycle - 1)
                If .LastCycle >= CycleNum Then .LastCycle = If(.LastCycle = CycleNum, 0, .LastCycle - 1)
            End With
        Next

        For lCycle = 1 To Cycles.Count
            If oRegenerate.Contains(Cycles(lCycle)) Then
                Dim bActive As Boolean = Cycles(lCycle).TaskControls.Activated
                Cycles(lCycle).TaskControls.Generated = False
                If Generate(lCycle, DataStore, Vars) Then
                    Cycles(lCycle).TaskControls.Activated = bActive
                    oFlow.Resolve("Cycle" & lCycle).Active = bActive
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Writes the cycle's step times, time nodes and specified values into the CSS_Info structure
    ''' and the "*_spec(...)" variables.
    ''' </summary>
    Public Sub CommitCSS(ByVal CycleNum As Integer, ByVal oCSSInfo As Object, ByVal DataStore As Object, ByVal CSSVars As Object)
        Dim oFlow As Object = DataStore.Application.Simulation.Flowsheet
        Dim lStep As Integer
        With Cycles(CycleNum)
            oCSSInfo.NumSteps.Value = .Steps.Count
            For lStep = 1 To .Steps.Count
                oCSSInfo.StepTime(lStep).Value = .Steps(lStep).StepControls.StepTime.BaseValue
                oCSSInfo.TimeNodes(lStep).Value = .Steps(lStep).StepControls.StepTimeNodes
                For Each oManip As ManipVar In .Steps(lStep).Manipulated
                    oFlow.Resolve(SpecPath(oFlow, CSSVars, oManip.VarPath, lStep)).Value(oManip.Units) = oManip.Value
                Next
            Next
        End With
    End Sub

    ''' <summary>
    ''' The "*_spec(...)" variable that stands for VarPath in step StepNum: "*" is the step number
    ''' when the model switch is on, else 1.
    ''' </summary>
    Private Function SpecPath(ByVal oFlow As Object, ByVal CSSVars As Object, ByVal VarPath As String, ByVal StepNum As Integer) As String
        SpecPath = Replace(CSSVars(VarPath), "*", If(CBool(oFlow.Global.CSSModelSwitchOn.Value), CStr(StepNum), "1"))
    End Function
#End Region

End Class
