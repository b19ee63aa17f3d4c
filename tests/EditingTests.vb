Option Strict Off

''' <summary>Editing cycles, steps and manipulated variables through the control.</summary>
Public Class EditingTests

    <Fact>
    Public Sub NewCycleIsBlankOrACopy()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                User.Enter(.txtCycleName, "Feed")
                Dialogs.Answer("After", "No")
                .MIAddStep.PerformClick()
                Dialogs.Answer("No")
                .MINew.PerformClick()
                Assert.Equal(2, .tbsCycles.TabCount)
                Assert.Equal(1, .tbsCycles.SelectedIndex)
                Assert.Equal(1, .tbsSteps.TabCount)
                Assert.Equal("Undefined Cycle Description", .txtCycleName.Text)

                .tbsCycles.SelectedIndex = 0
                Dialogs.Answer("Yes")
                .MINew.PerformClick()
                Assert.Equal(3, .tbsCycles.TabCount)
                Assert.Equal("Feed [copy of cycle 1]", .txtCycleName.Text)
                Assert.Equal(2, .tbsSteps.TabCount)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub DeletingTheLastCycleLeavesAFreshCycleOne()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dialogs.Answer("No")
                .MINew.PerformClick()
                User.Enter(.txtCycleName, "Second")
                .tbsCycles.SelectedIndex = 0
                Dialogs.Answer("Yes")
                .MIDeleteCycle.PerformClick()
                Assert.Equal(1, .tbsCycles.TabCount)
                Assert.Equal("Second", .txtCycleName.Text)
                Assert.Equal(1, CInt(oSession.Block.NumDefCycles.Value))

                Dialogs.Answer("Yes")
                .MIDeleteCycle.PerformClick()
                Assert.Equal(1, .tbsCycles.TabCount)
                Assert.Equal("Undefined Cycle Description", .txtCycleName.Text)
                Assert.Equal(1, oSession.Data.Cycles(1).Steps(1).Interactions.Count)
                Assert.True(oSession.Data.Cycles(1).CycleControls.ControlsReporting)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub MaximumCyclesIsRoundedUpSoTheLastCycleIsRecorded()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                .MIOptions.PerformClick()
                Assert.True(.fraCycle0.Visible)
                User.Enter(.txtCycleOption_2, "4")
                User.Enter(.txtCycleOption_0, "10")
                Assert.Equal("13", .txtCycleOption_0.Text)
                Assert.Equal(13, oSession.Data.Cycles(1).CycleControls.MaxCycles)
                Assert.Contains("to 13 to ensure the last cycle is recorded", oSession.Output)
                User.Enter(.txtCycleOption_1, "2")
                Assert.Equal("14", .txtCycleOption_0.Text)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub CycleOptionsRefuseValuesOutOfRange()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                .MIOptions.PerformClick()
                Dialogs.Answer("OK")
                User.Enter(.txtCycleOption_0, "0")
                Assert.True(Dialogs.Shown("a positive integer."))
                Assert.Equal("1", .txtCycleOption_0.Text)
                Dialogs.Answer("OK")
                User.Enter(.txtCycleOption_0, "9999999999")
                Assert.Equal("1", .txtCycleOption_0.Text)

                User.Click(.chkCycleOption_1)
                Assert.True(.txtCycleOption_3.Enabled)
                Dialogs.Answer("OK")
                User.Enter(.txtCycleOption_3, "2")
                Assert.True(Dialogs.Shown("bounds of 1E-10 to 1"))
                User.Enter(.txtCycleOption_3, "0.001")
                Assert.Equal(0.001, oSession.Data.Cycles(1).CycleControls.ConvTol)
                Assert.True(oSession.Data.Cycles(1).CycleControls.ConvTest)

                User.Click(.chkCycleOption_0)
                Assert.True(oSession.Data.Cycles(1).CycleControls.TakeSnapshot)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub ExactlyOneCycleControlsReporting()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                .MIOptions.PerformClick()
                Dialogs.Answer("OK")
                User.Click(.chkCycleOption_3)
                Assert.True(Dialogs.Shown("There must be 1 cycle"))
                Assert.True(.chkCycleOption_3.Checked)

                Dialogs.Answer("No")
                .MINew.PerformClick()
                User.Click(.chkCycleOption_3)
                Assert.False(oSession.Data.Cycles(1).CycleControls.ControlsReporting)
                Assert.True(oSession.Data.Cycles(2).CycleControls.ControlsReporting)
                User.Click(.chkCycleOption_3)
                Assert.True(oSession.Data.Cycles(1).CycleControls.ControlsReporting)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub StepsAreInsertedCopiedAndDeletedWithTheirLinks()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dialogs.Answer("After", "No", "After", "No")
                .MIAddStep.PerformClick()
                .MIAddStep.PerformClick()
                Assert.Equal(2, .tbsSteps.SelectedIndex)
                .tbsSteps.SelectedIndex = 1
                .optStepControl_4.Checked = True
                .cboStepDepend.SelectedItem = "1"
                Dim oSteps As SELROLOR.Steps = oSession.Data.Cycles(1).Steps
                Assert.Equal(1, oSteps(2).StepControls.DependentStep)
                oSteps(1).Interactions(1).InteractingStep = 3
                oSteps(3).Interactions(1).InteractingStep = 1

                .tbsSteps.SelectedIndex = 0
                User.Enter(.txtStepName, "Pressurise")
                Dialogs.Answer("Before", "Yes")
                .MIAddStep.PerformClick()
                Assert.Equal(4, .tbsSteps.TabCount)
                Assert.Equal("Pressurise", oSteps(1).Description)
                Assert.Equal(2, oSteps(3).StepControls.DependentStep)
                Assert.Equal(4, oSteps(2).Interactions(1).InteractingStep)
                Assert.Equal(2, oSteps(4).Interactions(1).InteractingStep)
                Assert.Equal(2, oSteps(4).RefStep)

                .tbsSteps.SelectedIndex = 0
                Dialogs.Answer("Yes")
                .MIDeleteStep.PerformClick()
                Assert.Equal(3, .tbsSteps.TabCount)
                Assert.Equal(1, oSteps(2).StepControls.DependentStep)
                Assert.Equal(3, oSteps(1).Interactions(1).InteractingStep)
                Assert.Equal(1, oSteps(3).RefStep)

                .tbsSteps.SelectedIndex = 0
                Dialogs.Answer("Yes")
                .MIDeleteStep.PerformClick()
                Assert.Equal(0, oSteps(1).StepControls.DependentStep)
                Assert.Equal(SELROLOR.Controlled.TimeControl, oSteps(1).StepControls.Controlled)
                Assert.Equal(0, oSteps(2).Interactions(1).InteractingStep)

                ' A pair stored with signed partners keeps its signs when a step goes in before it.
                .tbsSteps.SelectedIndex = 1
                Dialogs.Answer("After", "No", "Before", "No")
                .MIAddStep.PerformClick()
                oSteps(2).Interactions(1).InteractingStep = -3
                oSteps(3).Interactions(1).InteractingStep = -2
                .tbsSteps.SelectedIndex = 0
                .MIAddStep.PerformClick()
                Assert.Equal(-4, oSteps(3).Interactions(1).InteractingStep)
                Assert.Equal(-3, oSteps(4).Interactions(1).InteractingStep)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub AStepEndsOnTimeOrOnVariablesOrOnAnotherStep()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dim oSteps As SELROLOR.Steps = oSession.Data.Cycles(1).Steps
                User.Enter(.txtStepTime, "120")
                .cboStepTimeUOM.SelectedItem = "min"
                Assert.Equal("2", .txtStepTime.Text)
                Assert.Equal(60, oSteps(1).StepControls.StepTime.UOMMult)

                .optStepControl_1.Checked = True
                Assert.True(.cboStepMonVar.Enabled And .txtStepMonVarVal.Enabled)
                .cboStepMonVar.SelectedItem = "B1.T"
                .cboStepMonComp.SelectedItem = "<"
                .cboStepMonVarUOM.SelectedItem = "C"
                With oSteps(1).StepControls
                    Assert.Equal(SELROLOR.Controlled.VarControl, .Controlled)
                    Assert.Equal("B1.T", .MonitoredVar.VarPath)
                    Assert.Equal("<", .Comparator)
                    Assert.Equal(26.85, .MonitoredVar.Value, 9)
                    Assert.Equal(273.15, .MonitoredVar.UOMOffset, 9)
                End With

                .optStepControl_2.Checked = True
                .cboStepCompVar.SelectedItem = "B2.T"
                Assert.Equal("B2.T", oSteps(1).StepControls.ComparedVar)
                .optStepControl_0.Checked = True

                Dialogs.Answer("After", "No")
                .MIAddStep.PerformClick()
                .optStepControl_4.Checked = True
                .cboStepDepend.SelectedItem = "1"
                Assert.Equal(1, oSteps(2).StepControls.DependentStep)
                Assert.Equal(2, oSteps(2).StepControls.StepTime.Value)
                Assert.Equal("min", oSteps(2).StepControls.StepTime.Units)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub ManipulatedVariablesAreAddedEditedWithinBoundsAndDeleted()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                .MIManipulated.PerformClick()
                Assert.True(.fraStep1.Visible)
                Assert.False(.MIDeleteVariables.Enabled)
                Assert.True(.MIDeleteStep.Enabled)
                Assert.DoesNotContain("B1.P", User.AddVariables(.MIAddVariables, "B1.P_feed", "B1.Tw"))
                Dim oManip As SELROLOR.ManipVars = oSession.Data.Cycles(1).Steps(1).Manipulated
                Assert.Equal(2, oManip.Count)
                Assert.Equal("B1.P_feed", .grdManip.Rows(1).Cells(0).Value)
                Assert.Equal(3, oManip(1).Value)

                User.TypeCell(.grdManip, 1, 1, "5")
                Assert.Equal(5, oManip(1).Value)

                ' Out of bounds: Yes widens the upper bound of every pressure, and only that.
                Dialogs.Answer("Yes")
                User.TypeCell(.grdManip, 1, 1, "500")
                Assert.True(Dialogs.Shown("Do you wish to modify the" & vbNewLine & "bounds for all variables of" & vbNewLine & "type pressure"))
                Assert.Equal(500, oManip(1).Value)
                Assert.Equal(500, CDbl(oSession.Flowsheet.Resolve("B2.P").Upper("bar")))
                Assert.Equal(0.01, CDbl(oSession.Flowsheet.Resolve("B2.P").Lower("bar")), 9)
                Assert.Equal(600, CDbl(oSession.Flowsheet.Resolve("B1.T").Upper))
                Dialogs.Answer("No")
                User.TypeCell(.grdManip, 1, 1, "-3")
                Assert.Equal(500, oManip(1).Value)
                Assert.Equal("500", .grdManip.Rows(1).Cells(1).Value)

                ' Two cells of one row delete that row's variable once.
                .grdManip.Rows(1).Selected = False
                .grdManip.Rows(1).Cells(0).Selected = True
                .grdManip.Rows(1).Cells(1).Selected = True
                Dialogs.Answer("Yes")
                .MIDeleteVariables.PerformClick()
                Assert.Equal("B1.Tw", oManip.Cast(Of SELROLOR.ManipVar).Single().VarPath)
                Assert.Equal(2, .grdManip.Rows.Count)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub UnitsAndRampsOfManipulatedVariables()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                User.Enter(.txtStepTime, "60")
                .MIManipulated.PerformClick()
                User.AddVariables(.MIAddVariables, "B1.T_feed")
                Dim oVar As SELROLOR.ManipVar = oSession.Data.Cycles(1).Steps(1).Manipulated(1)
                Assert.Equal("C", oVar.Units)

                User.PickCell(.grdManip, 1, 2, "K")
                Assert.Equal(298.15, oVar.Value, 9)
                Assert.Equal(0, oVar.UOMOffset, 9)
                Assert.Equal("298.15", .grdManip.Rows(1).Cells(1).Value)

                User.PickCell(.grdManip, 1, 4, "S")
                Assert.Equal(2, oVar.RampControls.RampType)
                Assert.Equal(298.15, oVar.RampControls.TargetValue, 9)
                Assert.Equal(60, oVar.RampControls.RampTime.Value)
                Assert.Equal("60", .grdManip.Rows(1).Cells(6).Value)

                User.TypeCell(.grdManip, 1, 5, "310")
                Assert.Equal(310, oVar.RampControls.TargetValue)
                User.TypeCell(.grdManip, 1, 6, "30")
                Assert.Equal(30, oVar.RampControls.RampTime.Value)
                Dialogs.Answer("OK")
                User.TypeCell(.grdManip, 1, 6, "90")
                Assert.True(Dialogs.Shown("does not" & vbNewLine & "correspond with the step time"))
                Assert.Equal(30, oVar.RampControls.RampTime.Value)

                User.PickCell(.grdManip, 1, 4, "No")
                Assert.Equal(0, oVar.RampControls.RampType)
                Assert.Equal("", .grdManip.Rows(1).Cells(6).Value.ToString)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub InteractionsViewHasARowPerInteractionAndAColumnPerStep()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dialogs.Answer("After", "No")
                .MIAddStep.PerformClick()
                .MIInteractions.PerformClick()
                Assert.True(.fraCycle1.Visible)
                Assert.False(.tbsSteps.Visible)
                Assert.Equal(2, .grdInteraction.Rows.Count)
                Assert.Equal(3, .grdInteraction.DisplayLayout.Bands(0).Columns.Count)
                Assert.Equal("I1", .grdInteraction.Rows(1).Cells(0).Value)
                Assert.Equal("Step 2", .grdInteraction.Rows(0).Cells(2).Value)
                Assert.Equal("None", .grdInteraction.Rows(1).Cells(1).Value)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub EndOfStepScriptNameIsCheckedAndSnapshotSet()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dim oOthers As SELROLOR.Others = oSession.Data.Cycles(1).Steps(1).Others
                .MIOther.PerformClick()
                Assert.True(.fraStep2.Visible)
                Assert.False(.txtStepOpt.Enabled)
                User.Click(.chkStepOpt1)
                Assert.True(oOthers.ExecuteScript)
                Assert.True(.txtStepOpt.Enabled)

                Dialogs.Answer("OK")
                User.Enter(.txtStepOpt, "2nd")
                Assert.True(Dialogs.Shown("Invalid script name"))
                Assert.Equal("", .txtStepOpt.Text)

                Dialogs.Answer("Yes")
                User.Enter(.txtStepOpt, "EndOfStep")
                Assert.True(Dialogs.Shown("Do you wish to reuse this script?"))
                Assert.Equal("EndOfStep", oOthers.ScriptName)

                User.Enter(.txtStepOpt, "Purge_Done")
                Assert.Equal("Purge_Done", oOthers.ScriptName)

                User.Click(.chkStepOpt2)
                Assert.True(oOthers.TakeSnapshot)
            End With
        End Using
    End Sub

End Class
