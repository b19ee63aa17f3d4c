Option Strict Off

Imports System.Reflection
Imports SELROLOR

''' <summary>The rules of the cycle data, storage and task writing.</summary>
Public Class ModelTests

    Private Shared Function Open(ByVal Sample As String) As Host.Application
        Return Host.Application.Open(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Sample))
    End Function

    ''' <summary>A cycle of Count time-controlled steps, numbered by description.</summary>
    Private Shared Function NewCycle(ByVal Data As CycleData, ByVal Count As Integer) As CycleInfo
        NewCycle = Data.Cycles.Add()
        For i As Integer = 1 To Count
            NewCycle.Steps.Add(0).Description = "Step " & i
            NewCycle.Steps(i).StepControls.StepTime.Value = 10 * i
        Next
    End Function

    ''' <summary>Every public field and property of the model, nested, one per line.</summary>
    Private Shared Function Describe(ByVal Item As Object, Optional ByVal Name As String = "") As String
        If Item Is Nothing OrElse TypeOf Item Is String OrElse Item.GetType().IsPrimitive Then Return Name & "=" & CStr(Item) & vbLf
        Dim sText As String = ""
        If TypeOf Item Is IEnumerable Then
            Dim i As Integer = 0
            For Each oChild As Object In CType(Item, IEnumerable)
                i += 1
                sText &= Describe(oChild, Name & "(" & i & ")")
            Next
        End If
        For Each oField As FieldInfo In Item.GetType().GetFields()
            sText &= Describe(oField.GetValue(Item), Name & "." & oField.Name)
        Next
        For Each oProperty As PropertyInfo In Item.GetType().GetProperties()
            If oProperty.GetIndexParameters().Length = 0 Then sText &= Describe(oProperty.GetValue(Item), Name & "." & oProperty.Name)
        Next
        Return sText
    End Function

    <Fact>
    Public Sub StepsAddAppendsOrInsertsAtThePosition()
        Dim oSteps As New Steps
        oSteps.Add(0).Description = "A"
        oSteps.Add(0).Description = "C"
        oSteps.Add(2).Description = "B"
        oSteps.Add(9).Description = "D"
        Assert.Equal({"A", "B", "C", "D"}, oSteps.Cast(Of StepInfo).Select(Function(s) s.Description))
        oSteps.Remove(1)
        Assert.Equal("B", oSteps(1).Description)
    End Sub

    <Fact>
    Public Sub StepReplicateCopiesEverythingOfTheStep()
        Dim oSteps As New Steps
        With oSteps.Add(0)
            .Description = "Feed"
            .StepControls.Controlled = Controlled.VarControl
            .StepControls.MonitoredVar.VarPath = "B1.T"
            .StepControls.MonitoredVar.Value = 300
            .StepControls.Comparator = "<"
            .Others.ScriptName = "EndOfStep"
            .Interactions.Add("I1", 2)
            .Manipulated.Add("B1.P_feed", 3, "bar", "Fixed").RampControls.RampType = 2
        End With
        oSteps.Add(0)
        oSteps.StepReplicate(1, 2)
        Assert.Equal(Describe(oSteps(1)), Describe(oSteps(2)))
        oSteps(1).Manipulated(1).Value = 4
        Assert.Equal(3, oSteps(2).Manipulated(1).Value)
    End Sub

    <Fact>
    Public Sub ManipulatedIsFoundByPathAndRemovedByPosition()
        Dim oManip As New ManipVars
        oManip.Add("B1.P_feed", 3, "bar", "Fixed")
        oManip.Add("B1.T_feed", 25, "C", "Fixed")
        Assert.True(oManip.Exists("B1.T_feed"))
        Assert.False(oManip.Exists("B2.T_feed"))
        Assert.Equal(25, oManip("B1.T_feed").Value)
        oManip.Remove(1)
        Assert.False(oManip.Exists("B1.P_feed"))
        Assert.Equal("B1.T_feed", oManip(1).VarPath)
    End Sub

    <Fact>
    Public Sub EmptyBlockGivesOneCycleWithOneStep()
        Dim oBlock As Object = Open("Sample.flowsheet").Simulation.Flowsheet.Resolve("CO")
        oBlock.NumDefCycles.Value = 1
        oBlock.Cycle_Data(1).NumSteps.Value = 1
        Dim oData As New CycleData
        Assert.Equal(1, oData.LoadData(oBlock, Nothing))
        Assert.Equal(1, oData.Cycles.Count)
        Assert.Equal(1, oData.Cycles(1).Steps.Count)
        Assert.True(oData.Cycles(1).CycleControls.ControlsReporting)
        Assert.Equal("I1", oData.Interactions.Cast(Of InteractionInfo).Single().BlockPath)
        Assert.Equal(0, oData.Cycles(1).Steps(1).Interactions(1).InteractingStep)
    End Sub

    <Fact>
    Public Sub StoredCyclesReadBackEqual()
        Dim sPath As String = IO.Path.GetTempFileName()
        Dim oApp As Host.Application = Open("Sample.flowsheet")
        Dim oData As New CycleData
        oApp.Simulation.Flowsheet.Resolve("CO").NumDefCycles.Value = 1
        oData.LoadData(oApp.Simulation.Flowsheet.Resolve("CO"), Nothing)
        With NewCycle(oData, 3)
            .Description = "Second"
            .CycleControls.MaxCycles = 13
            .CycleControls.ConvTest = True
            .CycleControls.ConvTol = 0.001
            .CycleControls.LastCycle = 1
            .TaskControls.Activated = True
            .TaskControls.Generated = True
            .TaskControls.TaskName = "Cycle2"
            oData.CheckInteractions(2)
            .Steps(1).Interactions(1).InteractingStep = 3
            .Steps(3).Interactions(1).InteractingStep = 1
            .Steps(2).StepControls.Controlled = Controlled.CondControl
            .Steps(2).StepControls.DependentStep = 1
            .Steps(2).StepControls.StepTimeNodes = 9
            .Steps(2).StepControls.MonitoredVar.VarPath = "B1.T"
            .Steps(2).StepControls.MonitoredVar.Units = "C"
            .Steps(2).StepControls.MonitoredVar.UOMOffset = 273.15
            .Steps(2).Others.ExecuteScript = True
            .Steps(2).Others.ScriptName = "EndOfStep"
            With .Steps(3).Manipulated.Add("B1.T_feed", 25, "C", "Fixed")
                .UOMOffset = 273.15
                .RampControls.RampType = 1
                .RampControls.TargetValue = 40
                .RampControls.RampTime.Value = 0.5
                .RampControls.RampTime.Units = "min"
                .RampControls.RampTime.UOMMult = 60
            End With
        End With
        oData.CheckInteractions(2)
        oData.Cycles(1).CycleControls.NextCycle = 2
        oData.Cycles(2).bDirty = True
        oData.StoreData(oApp.Simulation.Flowsheet.Resolve("CO"))
        Assert.False(oData.CyclesDirty)
        oApp.Save(sPath)

        Dim oRead As New CycleData
        Assert.Equal(2, oRead.LoadData(Host.Application.Open(sPath).Simulation.Flowsheet.Resolve("CO"), Nothing))
        Assert.Equal(Describe(oData), Describe(oRead))
        IO.File.Delete(sPath)
    End Sub

    <Fact>
    Public Sub RootStepDependencyFollowsTheChain()
        Dim oData As New CycleData
        With NewCycle(oData, 3)
            .Steps(2).StepControls.Controlled = Controlled.CondControl
            .Steps(2).StepControls.DependentStep = 1
            .Steps(3).StepControls.Controlled = Controlled.CondControl
            .Steps(3).StepControls.DependentStep = 2
        End With
        Assert.Equal(1, oData.RootStepDependency(1, 3))
        Assert.Equal(1, oData.RootStepDependency(1, 1))
        ' A step that names a step but ends on its own time is its own root.
        oData.Cycles(1).Steps(3).StepControls.Controlled = Controlled.TimeControl
        Assert.Equal(3, oData.RootStepDependency(1, 3))
    End Sub

    <Fact>
    Public Sub CheckTimesGivesDependentStepsTheTimeAndCutsLongRamps()
        Dim oApp As Host.Application = Open("Sample.flowsheet")
        Dim oData As New CycleData
        With NewCycle(oData, 2)
            .Steps(2).StepControls.Controlled = Controlled.CondControl
            .Steps(2).StepControls.DependentStep = 1
            .Steps(2).Manipulated.Add("B1.P_feed", 3, "bar", "Fixed").RampControls.RampTime.Value = 15
            .Steps(2).Manipulated.Add("B1.T_feed", 25, "C", "Fixed").RampControls.RampTime.Value = 0.1
            .Steps(2).Manipulated(1).RampControls.RampType = 1
            .Steps(2).Manipulated(2).RampControls.RampType = 2
            .Steps(2).Manipulated(2).RampControls.RampTime.Units = "min"
            .Steps(2).Manipulated(2).RampControls.RampTime.UOMMult = 60
        End With
        oData.CheckTimes(1, oApp.Simulation.Flowsheet.Resolve("CO"), Nothing)
        With oData.Cycles(1).Steps(2)
            Assert.Equal(10, .StepControls.StepTime.Value)
            Assert.Equal(10, .Manipulated(1).RampControls.RampTime.Value)
            ' 0.1 min is 6 s, within the step.
            Assert.Equal(0.1, .Manipulated(2).RampControls.RampTime.Value)
        End With
    End Sub

    <Fact>
    Public Sub CheckInteractionsSetsRefStepToTheEarlierPartner()
        Dim oData As New CycleData
        oData.Interactions.Add("I1", 0)
        oData.Interactions.Add("I2", 0)
        With NewCycle(oData, 3)
            .Steps(1).Interactions.Add("I1", 3)
            .Steps(3).Interactions.Add("I1", 1)
            .Steps(3).StepControls.Controlled = Controlled.CondControl
            .Steps(3).StepControls.DependentStep = 2
        End With
        oData.CheckInteractions(1)
        With oData.Cycles(1)
            Assert.Equal(0, .Steps(1).RefStep)
            Assert.Equal(1, .Steps(3).RefStep)
            Assert.Equal(0, .Steps(3).StepControls.DependentStep)
            Assert.Equal(Controlled.TimeControl, .Steps(3).StepControls.Controlled)
            Assert.Equal(2, .Steps(2).Interactions.Count)
        End With
    End Sub

    <Fact>
    Public Sub DeleteCycleRenumbersLinksAndTasks()
        Dim oApp As Host.Application = Open("Sample.flowsheet")
        Dim oBlock As Object = oApp.Simulation.Flowsheet.Resolve("CO")
        Dim oData As New CycleData
        For i As Integer = 1 To 3
            NewCycle(oData, 1)
        Next
        oData.Cycles(1).CycleControls.NextCycle = 3
        oData.Cycles(3).CycleControls.LastCycle = 1
        For i As Integer = 1 To 3
            Assert.True(oData.Generate(i, oBlock, Nothing))
        Next
        oApp.Simulation.Flowsheet.Resolve("Cycle3").Active = False
        oData.Cycles(3).TaskControls.Activated = False

        oData.DeleteCycle(2, oBlock, Nothing)
        Assert.Equal(2, oData.Cycles(1).CycleControls.NextCycle)
        Assert.Equal(1, oData.Cycles(2).CycleControls.LastCycle)
        Assert.Equal({"Cycle1", "Cycle2"}, oApp.Simulation.Flowsheet.Tasks.Select(Function(t) t.Name).OrderBy(Function(s) s))
        Dim oCycle2 As Object = oApp.Simulation.Flowsheet.Resolve("Cycle2")
        Assert.Contains("RUNS WHEN CO.HandOver == 2", CStr(oCycle2.Text))
        Assert.False(oCycle2.Active)
        Assert.Contains("CO.HandOver : 2;", CStr(oApp.Simulation.Flowsheet.Resolve("Cycle1").Text))
    End Sub

    <Fact>
    Public Sub GenerateWritesEveryEndRampAndBaseUnit()
        Dim oApp As Host.Application = Open("Sample.flowsheet")
        Dim oBlock As Object = oApp.Simulation.Flowsheet.Resolve("CO")
        Dim oData As New CycleData
        With NewCycle(oData, 5)
            .CycleControls.MaxCycles = 20
            .CycleControls.ConvTest = True
            .CycleControls.ConvTol = 0.001
            .CycleControls.ControlsReporting = True
            .Steps(1).StepControls.StepTime.Value = 2
            .Steps(1).StepControls.StepTime.UOMMult = 60
            .Steps(1).Manipulated.Add("B1.P_feed", 300, "kPa", "Fixed").UOMMult = 0.01
            .Steps(2).StepControls.Controlled = Controlled.VarControl
            .Steps(2).StepControls.MonitoredVar.VarPath = "B1.T"
            .Steps(2).StepControls.MonitoredVar.Value = 26.85
            .Steps(2).StepControls.MonitoredVar.UOMOffset = 273.15
            With .Steps(2).Manipulated.Add("B1.T_feed", 25, "C", "Fixed")
                .UOMOffset = 273.15
                .RampControls.RampType = 1
                .RampControls.TargetValue = 50
                .RampControls.RampTime.Value = 30
            End With
            .Steps(3).StepControls.Controlled = Controlled.VarControl2
            .Steps(3).StepControls.MonitoredVar.VarPath = "B1.P"
            .Steps(3).StepControls.Comparator = "<"
            .Steps(3).StepControls.ComparedVar = "B2.P"
            .Steps(3).Manipulated.Add("B2.P_feed", 2, "bar", "Fixed").RampControls.RampType = 2
            .Steps(3).Others.ExecuteScript = True
            .Steps(3).Others.ScriptName = "EndOfStep"
            .Steps(3).Others.TakeSnapshot = True
            .Steps(4).StepControls.Controlled = Controlled.ExprControl
            .Steps(4).StepControls.Expression = "B1.P > 2"
            .Steps(5).StepControls.Controlled = Controlled.CondControl
            .Steps(5).StepControls.DependentStep = 4
        End With

        Assert.True(oData.Generate(1, oBlock, Nothing))
        Dim sText As String = oApp.Simulation.Flowsheet.Resolve("Cycle1").Text
        Dim sExpected As String() = {
            "TASK Cycle1 RUNS AT 0",
            "RECORD FROM 1 EVERY 1;",
            "REPEAT 20 TIMES UNTIL CONVERGED 0.001",
            "B1.P_feed : 3;", "WAIT 120;",
            "RAMP (B1.T_feed, 323.15, 30, LINEAR);", "WAIT FOR B1.T >= 300;",
            "RAMP (B2.P_feed, 0, 0, S);", "WAIT FOR B1.P < B2.P;", "INVOKE EndOfStep;", "SNAPSHOT ""Cycle1 Step 3"";",
            "WAIT FOR B1.P > 2;",
            "WAIT CO.Step_Time(4);",
            "END REPEAT"}
        Dim iAt As Integer = 0
        For Each sLine As String In sExpected
            iAt = sText.IndexOf(sLine, iAt)
            Assert.True(iAt >= 0, sLine & " missing or out of order in:" & vbLf & sText)
        Next
        Assert.True(oData.Cycles(1).TaskControls.Generated And oData.Cycles(1).TaskControls.Activated)
        Assert.True(oApp.Simulation.Flowsheet.Resolve("Cycle1").Active)
        Assert.True(oBlock.Cycle_Data(1).Generated.Value And oBlock.Cycle_Data(1).ActiveCycle.Value)
    End Sub

    <Fact>
    Public Sub GenerateStartsChainedCyclesOnHandOverOnlyWhenNotStarting()
        Dim oApp As Host.Application = Open("Sample.flowsheet")
        Dim oBlock As Object = oApp.Simulation.Flowsheet.Resolve("CO")
        Dim oData As New CycleData
        NewCycle(oData, 1).CycleControls.NextCycle = 2
        NewCycle(oData, 1).CycleControls.LastCycle = 1
        oData.Cycles(1).CycleControls.LastCycle = 2
        oData.Cycles(1).CycleControls.IsStartingCycle = True
        oData.Generate(1, oBlock, Nothing)
        oData.Generate(2, oBlock, Nothing)
        Assert.StartsWith("TASK Cycle1 RUNS AT 0", CStr(oApp.Simulation.Flowsheet.Resolve("Cycle1").Text))
        Assert.StartsWith("TASK Cycle2 RUNS WHEN CO.HandOver == 2", CStr(oApp.Simulation.Flowsheet.Resolve("Cycle2").Text))
    End Sub

    <Fact>
    Public Sub GenerateRefusesAStepWithNoMonitoredVariable()
        Dim oApp As Host.Application = Open("Sample.flowsheet")
        Dim oData As New CycleData
        NewCycle(oData, 2).Steps(2).StepControls.Controlled = Controlled.VarControl
        Dim oOutput As New IO.StringWriter, oConsole As IO.TextWriter = Console.Out
        Console.SetOut(oOutput)
        Try
            Assert.False(oData.Generate(1, oApp.Simulation.Flowsheet.Resolve("CO"), Nothing))
        Finally
            Console.SetOut(oConsole)
        End Try
        Assert.Contains("step 2 has no monitored variable", oOutput.ToString())
        Assert.True(oData.CyclesErrors)
        Assert.False(oData.Cycles(1).TaskControls.Generated)
        Assert.Empty(oApp.Simulation.Flowsheet.Tasks)
    End Sub

    <Theory>
    <InlineData(True, "B1.P_spec(2)")>
    <InlineData(False, "B1.P_spec(1)")>
    Public Sub CommitCSSWritesStepsIntoCSSInfoAndSpecs(ByVal SwitchOn As Boolean, ByVal LastWritten As String)
        Dim oApp As Host.Application = Open("CSS.flowsheet")
        Dim oFlow As Object = oApp.Simulation.Flowsheet
        Dim oInfo As Object = oApp.Simulation.CreateStructure("CSS_Info", "CSSInfo")
        oFlow.Global.CSSModelSwitchOn.Value = SwitchOn
        Dim oData As New CycleData With {.IsCSS = True}
        With NewCycle(oData, 2)
            .Steps(1).StepControls.StepTimeNodes = 7
            .Steps(1).Manipulated.Add("B1.P_spec", 4, "bar", "Fixed")
            .Steps(2).Manipulated.Add("B1.P_spec", 500, "kPa", "Fixed")
        End With
        oData.CommitCSS(1, oInfo, oFlow.Resolve("CO"), New Dictionary(Of String, String) From {{"B1.P_spec", "B1.P_spec(*)"}})
        Assert.Equal(2, CInt(oInfo.NumSteps.Value))
        Assert.Equal(20.0, CDbl(oInfo.StepTime(2).Value))
        Assert.Equal(7, CInt(oInfo.TimeNodes(1).Value))
        Assert.Equal(5.0, CDbl(oFlow.Resolve(LastWritten).Value), 9)
        If SwitchOn Then Assert.Equal(4.0, CDbl(oFlow.Resolve("B1.P_spec(1)").Value), 9)
    End Sub

End Class
