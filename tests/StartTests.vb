Option Strict Off

''' <summary>Opening the control on a block, and storing its cycles there.</summary>
Public Class StartTests

    <Fact>
    Public Sub ControlConstructsWithToolbarFramesAndImages()
        Using oOrganizer As New SELROLOR.CycleOrganizer
            Assert.Equal(5, oOrganizer.tbrMain.Items.Count)
            Assert.Equal(25, oOrganizer.imgProgress.Images.Count)
            Assert.Equal(20, oOrganizer.imgToolbar.Images.Count)
            Assert.NotNull(oOrganizer.imgProgress.Images("LightOn"))
            Assert.NotNull(oOrganizer.tbrMain_Cycle.Image)
            Assert.Same(oOrganizer.pnlStep, oOrganizer.fraStep1.Parent)
            Assert.Same(oOrganizer.fraCycle1, oOrganizer.grdInteraction.Parent)
        End Using
    End Sub

    <Fact>
    Public Sub OpeningShowsCycleOneStepOneReady()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Assert.Equal(1, .tbsCycles.TabCount)
                Assert.Equal(1, .tbsSteps.TabCount)
                Assert.True(.fraStep0.Visible)
                Assert.Equal("Ready", .stbMain_Status.Text)
                Assert.True(.tbrMain_Cycle.Enabled And .tbrMain_Step.Enabled And .tbrMain_Print.Enabled And .tbrMain_Help.Enabled)
                Dim oMonitored As List(Of String) = .cboStepMonVar.Items.Cast(Of String).ToList()
                Dim oCompared As List(Of String) = .cboStepCompVar.Items.Cast(Of String).ToList()
                Assert.Contains("B1.P", oMonitored)
                Assert.Contains("B1.Tw", oMonitored)
                Assert.Contains("B1.y(1)", oMonitored)
                Assert.DoesNotContain("B1.P_feed", oMonitored)
                Assert.Contains("B1.P_feed", oCompared)
                Assert.Contains("B1.Tw", oCompared)
            End With
            Assert.True(oSession.Flowsheet.Global.Cyclic.Value)
            Assert.Equal("21.0", oSession.Flowsheet.Global.Model_Version.Value)
        End Using
    End Sub

    <Fact>
    Public Sub RunningSimulationDoesNotOpen()
        Using oSession As New Session("Sample.flowsheet", Function(s) s.Replace("state" & vbTab & "Ready", "state" & vbTab & "Running"))
            With oSession.Organizer.lblNoOpen
                Assert.True(.Visible)
                Assert.Same(oSession.Organizer.lblNoOpen, oSession.Organizer.GetChildAtPoint(.Location + New Drawing.Size(.Width \ 2, .Height \ 2)))
            End With
            Assert.False(oSession.Organizer.tbsCycles.Visible)
            Assert.False(oSession.Organizer.tbrMain_Cycle.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub BlockOfAnotherTypeGivesTheWarning()
        Dialogs.Answer("OK")
        Using oSession As New Session("Sample.flowsheet", BlockPath:="B1")
            Assert.True(Dialogs.Shown("only be used"))
            Assert.Equal(0, oSession.Organizer.tbsCycles.TabCount)
        End Using
    End Sub

    <Fact>
    Public Sub CSSFlowsheetFindsSpecVariablesAndCreatesCSSInfo()
        Using oSession As New Session("CSS.flowsheet")
            Dim oStructures As New List(Of Object)
            For Each oContainer As Object In oSession.Flowsheet.StructureContainers
                For Each oStructure As Object In oContainer.Structures
                    oStructures.Add(oStructure)
                Next
            Next
            Assert.Equal("CSS_Info", oStructures.Single().TypeName)
            Assert.Equal(oStructures.Single().GetPath, oSession.Flowsheet.Global.GlobalStrucName.Value)

            ' The spec variables are offered once each, by array.
            oSession.Organizer.MIManipulated.PerformClick()
            Dim oOffered As List(Of String) = User.AddVariables(oSession.Organizer.MIAddVariables, "B1.P_spec")
            Assert.Equal({"B1.P_spec", "B1.y_spec(1)", "B2.P_spec", "B2.y_spec(1)"}, oOffered.OrderBy(Function(s) s))
            Dim oManip As SELROLOR.ManipVar = oSession.Data.Cycles(1).Steps(1).Manipulated("B1.P_spec")
            Assert.Equal(CDbl(oSession.Flowsheet.Resolve("B1.P_spec(1)").Value("CurrentUnits")), oManip.Value)

            ' A later step may end with another step.
            Dialogs.Answer("After", "No")
            oSession.Organizer.MIAddStep.PerformClick()
            Assert.True(oSession.Organizer.optStepControl_4.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingAfterAChangeStoresOnYesAndReopensTheSame()
        Using oSession As New Session("Sample.flowsheet")
            User.Enter(oSession.Organizer.txtCycleName, "Feed and purge")
            Dialogs.Answer("After", "No")
            oSession.Organizer.MIAddStep.PerformClick()
            Dialogs.Answer("Yes")
            oSession.Close()
            Assert.True(Dialogs.Shown("Do you wish to store it?"))

            oSession.Show()
            Assert.Equal(2, oSession.Organizer.tbsSteps.TabCount)
            Assert.Equal("Feed and purge", oSession.Organizer.txtCycleName.Text)
            Assert.Equal(1, CInt(Host.Application.Open(oSession.FilePath).Simulation.Flowsheet.Resolve("CO").NumDefCycles.Value))

            ' Cleared and given the block again, the same control starts afresh.
            oSession.Organizer.ControlContext = Nothing
            oSession.Organizer.ControlContext = oSession.Block
            Assert.Equal(2, oSession.Data.Cycles(1).Steps.Count)
        End Using
    End Sub

End Class
