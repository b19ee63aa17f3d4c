Option Strict Off

''' <summary>Generating, activating and chaining cycle tasks, the script call and CSS mode.</summary>
Public Class TaskTests

    ''' <summary>Cycle 1 on the sample as version Version stored it, its step 1 lasting 30 s.</summary>
    Private Shared Function StoredCycle(ByVal Version As String) As Func(Of String, String)
        Return Function(s) s.Replace("CO.COVersion" & vbTab & "String" & vbTab, "CO.COVersion" & vbTab & "String" & vbTab & Version) _
                            .Replace("CO.NumDefCycles" & vbTab & "Int32" & vbTab & "0", "CO.NumDefCycles" & vbTab & "Int32" & vbTab & "1") &
                            Replace("member|CO.Cycle_Data(1).NumSteps|Int32|1~member|CO.Cycle_Data(1).Generated|Boolean|True~" &
                                    "member|CO.Cycle_Data(1).Step_Data(1).StepTime.Amount|Double|30~", "|", vbTab).Replace("~", vbLf)
    End Function

    <Fact>
    Public Sub GeneratingWritesTheTaskAndAStructureChangeDeletesIt()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                User.Enter(.txtStepTime, "60")
                .MIGenerate.PerformClick()
                Assert.Contains("WAIT 60;", oSession.TaskText("Cycle1"))
                Assert.Equal("Ready", .stbMain_Status.Text)
                Assert.Equal("Cycle Active", .stbMain_Active.Text)
                Assert.True(.MIActivate.Enabled)
                Assert.Equal("Deactivate Cycle", .MIActivate.Text)

                oSession.Flowsheet.CreateTask("Cycle10", "TASK Cycle10 RUNS AT 0" & vbLf & "END")
                oSession.Flowsheet.CreateTask("Cycle2", "TASK Cycle2 RUNS AT 0" & vbLf & "END")
                Dialogs.Answer("After", "No")
                .MIAddStep.PerformClick()
                Assert.Null(oSession.TaskText("Cycle1"))
                Assert.NotNull(oSession.TaskText("Cycle10"))
                Assert.NotNull(oSession.TaskText("Cycle2"))
                Assert.Equal("Generate Cycle", .stbMain_Active.Text)
                Assert.False(.MIActivate.Enabled)
                Assert.Contains("Please re-generate the cyclic task.", oSession.Output)

                .MIGenerate.PerformClick()
            End With
            Dialogs.Answer("No")
            oSession.Close()
            Assert.Contains("WAIT 60;", CStr(Host.Application.Open(oSession.FilePath).Simulation.Flowsheet.Resolve("Cycle1").Text))
        End Using
    End Sub

    <Fact>
    Public Sub ActivatingSetsTheBlockAndFlowsheetAndAChainedCycleStaysActive()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                .MIOptions.PerformClick()
                User.Enter(.txtCycleOption_0, "10")
                User.Enter(.txtStepTime, "60")
                .MIGenerate.PerformClick()
                .MIActivate.PerformClick()
                Assert.False(oSession.Flowsheet.Resolve("Cycle1").Active)
                Assert.Equal("Cycle Inactive", .stbMain_Active.Text)
                Assert.Equal(0, CDbl(oSession.Block.Step_Time(1).Value))

                .MIActivate.PerformClick()
                Assert.True(oSession.Flowsheet.Resolve("Cycle1").Active)
                Assert.Equal(1, CInt(oSession.Block.ActiveSteps.Value))
                Assert.Equal(10, CInt(oSession.Block.MaxCycles.Value))
                Assert.Equal(10, CInt(oSession.Flowsheet.Global.Cycle_History.Value))
                Assert.Equal(60, CDbl(oSession.Block.Step_Time(1).Value))

                Dialogs.Answer("No")
                .MINew.PerformClick()
                .tbsCycles.SelectedIndex = 0
                .cboCycleOption.SelectedItem = "2"
                Dialogs.Answer("OK")
                .MIActivate.PerformClick()
                Assert.True(Dialogs.Shown("it is part of a chain of cycles!"))
                Assert.True(oSession.Flowsheet.Resolve("Cycle1").Active)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingANextCycleRegeneratesTheCyclesInvolved()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dialogs.Answer("No")
                .MINew.PerformClick()
                .tbsCycles.SelectedIndex = 0
                .MIOptions.PerformClick()
                Assert.False(.chkCycleOption_4.Enabled)
                .cboCycleOption.SelectedItem = "2"
                Assert.Contains("CO.HandOver : 2;", oSession.TaskText("Cycle1"))
                Assert.StartsWith("TASK Cycle2 RUNS WHEN CO.HandOver == 2", oSession.TaskText("Cycle2"))
                Assert.True(.chkCycleOption_4.Enabled)
                User.Click(.chkCycleOption_4)
                Assert.True(oSession.Data.Cycles(1).CycleControls.IsStartingCycle)

                .cboCycleOption.SelectedItem = "None"
                Assert.Equal(0, oSession.Data.Cycles(2).CycleControls.LastCycle)
                Assert.StartsWith("TASK Cycle2 RUNS AT 0", oSession.TaskText("Cycle2"))
                Assert.DoesNotContain("HandOver", oSession.TaskText("Cycle1"))
                Assert.Equal("Ready", .stbMain_Status.Text)
                Assert.DoesNotContain("Regenerating", .stbMain_Active.Text)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickingTheStatusGeneratesThenDeactivates()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Assert.Equal("Generate Cycle", .stbMain_Active.Text)
                User.Raise(.stbMain_Active, "DoubleClick", EventArgs.Empty)
                Assert.NotNull(oSession.TaskText("Cycle1"))
                Assert.Equal("Cycle Active", .stbMain_Active.Text)
                User.Raise(.stbMain_Active, "DoubleClick", EventArgs.Empty)
                Assert.Equal("Cycle Inactive", .stbMain_Active.Text)
                Assert.False(oSession.Flowsheet.Resolve("Cycle1").Active)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub ScriptCallGeneratesAStoredCycleWithoutAWindow()
        Dim sPath As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(sPath, StoredCycle("13.1")(IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Sample.flowsheet"))))
        Dim oStart As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Example.exe") & """ --generate 1 """ & sPath & """") With {.UseShellExecute = False}
        Using oProcess As Process = Process.Start(oStart)
            Assert.True(oProcess.WaitForExit(60000))
            Assert.Equal(0, oProcess.ExitCode)
        End Using
        Dim oFlow As Object = Host.Application.Open(sPath).Simulation.Flowsheet
        Assert.Contains("WAIT 30;", CStr(oFlow.Resolve("Cycle1").Text))
        Assert.True(CBool(oFlow.Resolve("CO").Cycle_Data(1).Generated.Value))
        IO.File.Delete(sPath)
    End Sub

    <Fact>
    Public Sub OldVersionDataIsRegeneratedOnceOnOpening()
        Using oSession As New Session("Sample.flowsheet", StoredCycle("11.1"))
            Assert.Contains("WAIT 30;", oSession.TaskText("Cycle1"))
            Assert.Equal("13.1", CStr(oSession.Block.COVersion.Value))
            Assert.Equal("Cycle Inactive", oSession.Organizer.stbMain_Active.Text)
            oSession.Flowsheet.DeleteTask("Cycle1")
            oSession.Close()
            oSession.Show()
            Assert.Null(oSession.TaskText("Cycle1"))
        End Using
    End Sub

    <Fact>
    Public Sub CSSCycleGeneratesCommitsTimeNodesAndSwitchesMode()
        Using oSession As New Session("CSS.flowsheet")
            With oSession.Organizer
                Dim oInfo As Object = oSession.Flowsheet.Resolve("CSSInfo")
                Assert.True(.txtTimeNodes.Visible)
                Assert.False(.optStepControl_1.Enabled)
                User.Enter(.txtStepTime, "40")
                .MIManipulated.PerformClick()
                User.AddVariables(.MIAddVariables, "B1.P_spec")
                User.TypeCell(.grdManip, 1, 1, "4")
                Assert.Equal(4, CDbl(oSession.Flowsheet.Resolve("B1.P_spec(1)").Value))
                Assert.Equal(40, CDbl(oInfo.StepTime(1).Value))

                .MIControl.PerformClick()
                User.Enter(.txtTimeNodes, "8")
                Assert.Equal(8, CInt(oInfo.TimeNodes(1).Value))
                Dialogs.Answer("OK")
                User.Enter(.txtTimeNodes, "2.5")
                Assert.True(Dialogs.Shown("is not an integer."))

                .MIGenerate.PerformClick()
                Assert.Contains("B1.P_spec(1) : 4;", oSession.TaskText("Cycle1"))

                Dialogs.Answer("No")
                .MINew.PerformClick()
                .MIGenerate.PerformClick()
                .MIOptions.PerformClick()
                User.Click(.chkCycleOption_2)
                Assert.Equal("Steady State", oSession.App.Simulation.RunMode)
                Assert.True(CBool(oSession.Flowsheet.Global.CSSModelSwitchOn.Value))
                Assert.True(oSession.Flowsheet.Resolve("Cycle2").Active)
                Assert.False(oSession.Flowsheet.Resolve("Cycle1").Active)
                Assert.False(oSession.Data.Cycles(1).TaskControls.Activated)

                Dialogs.Answer("Yes")
                User.Click(.chkCycleOption_2)
                Assert.True(Dialogs.Shown("maximum number of variable"))
                Assert.Equal(50, CInt(oSession.App.Simulation.Options.Nonlinear.MaxVarStep))
                Assert.Equal("Dynamic", oSession.App.Simulation.RunMode)
            End With
        End Using
    End Sub

End Class
