Option Strict Off

Public Class ControlTests

    <Fact>
    Public Sub ControlConstructsWithToolbarFramesAndImages()
        Using oOrganizer As New SELROLOR.CycleOrganizer
            Assert.Equal(5, oOrganizer.tbrMain.Items.Count)
            Assert.Equal(25, oOrganizer.imgProgress.Images.Count)
            Assert.Equal(20, oOrganizer.imgToolbar.Images.Count)
            Assert.NotNull(oOrganizer.imgProgress.Images("LightOn"))
            Assert.NotNull(oOrganizer.tbrMain_Cycle.Image)
            Assert.False(oOrganizer.fraStep0.Visible)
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
                Dim oMonitored = .cboStepMonVar.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToList()
                Dim oCompared = .cboStepCompVar.Items.Cast(Of Object).Select(Function(o) CStr(o)).ToList()
                Assert.Contains("B1.P", oMonitored)
                Assert.Contains("B1.Tw", oMonitored)
                Assert.Contains("B1.y(1)", oMonitored)
                Assert.DoesNotContain("B1.P_feed", oMonitored)
                Assert.Contains("B1.P_feed", oCompared)
                Assert.Contains("B1.Tw", oCompared)
            End With
            Assert.True(oSession.Flowsheet.Global.Cyclic.Value)
            Assert.Equal("21.0", oSession.Flowsheet.Global.Model_Version.Value)
            Assert.Empty(Dialogs.Unexpected)
        End Using
    End Sub

End Class
