Option Strict Off

''' <summary>Menus, boxes and grids whose events the control handles.</summary>
Public Class EventTests

    ''' <summary>The number of jobs the printing system has seen, or of those Which (e.g. not-completed).</summary>
    Private Shared Function PrintJobs(Optional ByVal Which As String = "all") As Integer
        Dim oStart As New ProcessStartInfo("lpstat", "-W " & Which & " -o") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using oProcess As Process = Process.Start(oStart)
            Dim sJobs As String = oProcess.StandardOutput.ReadToEnd()
            oProcess.WaitForExit()
            Return sJobs.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
        End Using
    End Function

    Private Shared ReadOnly PdfFolder As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")

    ''' <summary>The files the PDF printer has written.</summary>
    Private Shared Function PdfFiles() As String()
        Return If(IO.Directory.Exists(PdfFolder), IO.Directory.GetFiles(PdfFolder, "*.pdf"), New String() {})
    End Function

    ''' <summary>
    ''' The page of the first PDF that is not one of Before, once every job is done, as ghostscript
    ''' draws it at 100 dots an inch: a pixel of the printed window then stands at its own place past
    ''' the one-inch margins.
    ''' </summary>
    Private Shared Function PrintedPage(ByVal Before As String()) As Drawing.Bitmap
        Dim sPicture As String = IO.Path.GetTempFileName()
        For i As Integer = 1 To 150
            For Each sPdf As String In If(PrintJobs("not-completed") = 0, PdfFiles().Except(Before), {})
                Dim oStart As New ProcessStartInfo("gs", "-q -dNOPAUSE -dBATCH -dSAFER -sDEVICE=png16m -r100 -sOutputFile=""" & sPicture & """ """ & sPdf & """") With {.UseShellExecute = False}
                Using oProcess As Process = Process.Start(oStart)
                    oProcess.WaitForExit()
                    If oProcess.ExitCode = 0 Then Return New Drawing.Bitmap(New IO.MemoryStream(IO.File.ReadAllBytes(sPicture)))
                End Using
            Next
            Threading.Thread.Sleep(200)
        Next
        Throw New TimeoutException("No PDF was written in " & PdfFolder)
    End Function

    ''' <summary>The dark pixels of the page where Part of the organizer is shown.</summary>
    Private Shared Function DarkPixels(ByVal Page As Drawing.Bitmap, ByVal Organizer As Control, ByVal Part As Control) As Integer
        Dim oPlace As Drawing.Rectangle = Organizer.RectangleToClient(Part.RectangleToScreen(Part.ClientRectangle))
        For x As Integer = oPlace.Left To oPlace.Right - 1
            For y As Integer = oPlace.Top To oPlace.Bottom - 1
                If Page.GetPixel(100 + x, 100 + y).GetBrightness() < 0.3 Then DarkPixels += 1
            Next
        Next
    End Function

    <Fact>
    Public Sub StepTabMenuItemsDoWhatTheirTagsSay()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                User.Raise(.tbsSteps, "MouseDown", New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                Assert.True(.ContextStep.Visible)
                .ContextStep.Close()
                .mnuManipulated.PerformClick()
                Assert.True(.fraStep1.Visible)
                .mnuOther.PerformClick()
                Assert.True(.fraStep2.Visible)
                .mnuInteractions.PerformClick()
                Assert.True(.fraCycle1.Visible)
                .mnuControl.PerformClick()
                Assert.True(.fraStep0.Visible And .tbsSteps.Visible)
                Dialogs.Answer("After", "No")
                .mnuAddStep.PerformClick()
                Assert.Equal(2, .tbsSteps.TabCount)
                Dialogs.Answer("Yes")
                .mnuDeleteStep.PerformClick()
                Assert.Equal(1, .tbsSteps.TabCount)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub VariableMenuAddsCopiesPastesAndDeletes()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                .MIManipulated.PerformClick()
                User.AddVariables(.mnuAddVar, "B1.P_feed")
                User.AddVariables(.mnuAddVar, "B2.P_feed")
                User.ClickCell(.grdManip, 1, 0, Button:=2)
                Assert.True(.ContextMani.Visible)
                Assert.False(.mnuPasteVar.Visible)
                .ContextMani.Close()

                User.TypeCell(.grdManip, 2, 1, "2")
                .grdManip.Rows(2).Selected = True
                .mnuCopyVar.PerformClick()
                Dialogs.Answer("After", "No")
                .MIAddStep.PerformClick()
                .MIManipulated.PerformClick()
                .mnuPasteVar.PerformClick()
                Dim oPasted As SELROLOR.ManipVar = oSession.Data.Cycles(1).Steps(2).Manipulated.Cast(Of SELROLOR.ManipVar).Single()
                Assert.Equal("B2.P_feed", oPasted.VarPath)
                Assert.Equal(2, oPasted.Value)
                Assert.Equal(2, .grdManip.Rows.Count)

                .grdManip.Rows(1).Selected = True
                Dialogs.Answer("Yes")
                .mnuDeleteVar.PerformClick()
                Assert.Equal(0, oSession.Data.Cycles(1).Steps(2).Manipulated.Count)
                Assert.Equal(2, oSession.Data.Cycles(1).Steps(1).Manipulated.Count)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub OptionButtonsChooseTheEndAndTheExpressionIsStored()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dim oControls As SELROLOR.StepControls = oSession.Data.Cycles(1).Steps(1).StepControls
                User.Click(.optStepControl_3)
                Assert.Equal(SELROLOR.Controlled.ExprControl, oControls.Controlled)
                Assert.True(.txtStepExp.Enabled)
                Assert.False(.txtStepTime.Enabled)

                User.Enter(.txtStepExp, " B1.P > 2 ")
                Assert.Equal("B1.P > 2", oControls.Expression)
                .txtStepExp.Text = "B1.P"
                User.Escape(.txtStepExp)
                Assert.Equal("B1.P > 2", .txtStepExp.Text)
                .txtStepExp.Text = "B1.T < 300"
                User.Raise(.txtStepExp, "Leave", EventArgs.Empty)
                Assert.Equal("B1.T < 300", oControls.Expression)

                User.Click(.optStepControl_0)
                Assert.Equal(SELROLOR.Controlled.TimeControl, oControls.Controlled)
                Assert.True(.txtStepTime.Enabled)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub MonitoredValueIsStoredWithinItsBounds()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dim oMonitored As SELROLOR.VarInfo = oSession.Data.Cycles(1).Steps(1).StepControls.MonitoredVar
                User.Click(.optStepControl_1)
                .cboStepMonVar.SelectedItem = "B1.P"
                User.Enter(.txtStepMonVarVal, "5")
                Assert.Equal(5, oMonitored.Value)

                Dialogs.Answer("No")
                User.Enter(.txtStepMonVarVal, "500")
                Assert.True(Dialogs.Shown("is beyond"))
                Assert.Equal("5", .txtStepMonVarVal.Text)
                Assert.Equal(5, oMonitored.Value)

                Dialogs.Answer("Yes")
                User.Enter(.txtStepMonVarVal, "500")
                Assert.Equal(500, oMonitored.Value)
                Assert.Equal(500, CDbl(oSession.Flowsheet.Resolve("B1.P").Upper))
            End With
        End Using
    End Sub

    <Fact>
    Public Sub TypedMonitoredAndComparedVariablesStayOnTheirSteps()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dim oSteps As SELROLOR.Steps = oSession.Data.Cycles(1).Steps
                User.Click(.optStepControl_1)
                User.Enter(.cboStepMonVar, "B2.T")
                Assert.Equal("B2.T", oSteps(1).StepControls.MonitoredVar.VarPath)
                Dialogs.Answer("After", "No")
                .MIAddStep.PerformClick()
                Assert.Equal("B2.T", oSteps(1).StepControls.MonitoredVar.VarPath)

                User.Click(.optStepControl_2)
                User.Enter(.cboStepCompVar, "B1.P_feed")
                Assert.Equal("B1.P_feed", oSteps(2).StepControls.ComparedVar)
                .tbsSteps.SelectedIndex = 0
                User.Pump()
                Assert.Equal("B2.T", .cboStepMonVar.Text)
                Assert.Equal("B1.P_feed", oSteps(2).StepControls.ComparedVar)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub InteractionsGridPicksPartnersEditsAndLinksTheTimedStep()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                User.Enter(.txtStepTime, "45")
                Dialogs.Answer("After", "No")
                .MIAddStep.PerformClick()
                .MIInteractions.PerformClick()
                User.PickCell(.grdInteraction, 1, 2, "1")
                Dim oSteps As SELROLOR.Steps = oSession.Data.Cycles(1).Steps
                Assert.Equal(1, oSteps(2).Interactions(1).InteractingStep)
                Assert.Equal(2, oSteps(1).Interactions(1).InteractingStep)
                Assert.Equal(1, oSteps(2).RefStep)
                Assert.Equal(45, oSteps(2).StepControls.StepTime.Value)
                Assert.Equal("2", .grdInteraction.Rows(1).Cells(1).Value)

                ' A ramp in the timed step takes the partner's time and may be shortened.
                .tbsSteps.SelectedIndex = 1
                .MIManipulated.PerformClick()
                User.AddVariables(.MIAddVariables, "B1.P_feed")
                Dialogs.Answer("OK")
                User.PickCell(.grdManip, 1, 4, "Linear")
                Assert.True(Dialogs.Shown("involved in an interaction"))
                Assert.Equal(45, oSteps(2).Manipulated(1).RampControls.RampTime.Value)
                User.TypeCell(.grdManip, 1, 6, "30")
                Assert.Equal(30, oSteps(2).Manipulated(1).RampControls.RampTime.Value)
                Assert.Equal("30", .grdManip.Rows(1).Cells(6).Value)
                .MIInteractions.PerformClick()

                User.ClickCell(.grdInteraction, 1, 1, Twice:=True)
                Assert.True(.grdInteraction.Rows(1).Cells(1).IsInEditMode)
                .grdInteraction.PerformAction(Infragistics.Win.UltraWinGrid.UltraGridAction.ExitEditMode)

                User.PickCell(.grdInteraction, 1, 2, "None")
                Assert.Equal(0, oSteps(1).Interactions(1).InteractingStep)
                Assert.Equal(0, oSteps(2).RefStep)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub DoubleClickingTheTimedByLabelShowsThatStep()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dialogs.Answer("After", "No", "After", "No")
                .MIAddStep.PerformClick()
                .MIAddStep.PerformClick()
                .MIInteractions.PerformClick()
                User.PickCell(.grdInteraction, 1, 3, "2")
                .MIControl.PerformClick()
                .tbsSteps.SelectedIndex = 2
                Assert.True(.lblRefInt.Visible)
                Assert.Equal("This step is time controlled by step 2", .lblRefInt.Text)
                Assert.False(.optStepControl_0.Visible)
                User.Raise(.lblRefInt, "DoubleClick", EventArgs.Empty)
                Assert.Equal(1, .tbsSteps.SelectedIndex)
                Assert.False(.lblRefInt.Visible)
            End With
        End Using
    End Sub

    <Fact>
    Public Sub PrintSendsTheViewToThePrintingSystemAndHelpReachesTheHost()
        Using oSession As New Session("Sample.flowsheet")
            With oSession.Organizer
                Dim iJobs As Integer = PrintJobs()
                Dim sPdfs As String() = PdfFiles()
                .MIManipulated.PerformClick()
                User.AddVariables(.MIAddVariables, "B1.P_feed")
                .tbrMain_Print.PerformClick()
                Dim oPage As Drawing.Bitmap = PrintedPage(sPdfs)
                For Each oPart As Control In {.tbrMain, .tbsCycles, .txtCycleName, .grdManip}
                    Assert.True(DarkPixels(oPage, oSession.Organizer, oPart) > 20, oPart.Name & " is not on the printed page")
                Next
                .mnuPrintVar.PerformClick()
                .MIInteractions.PerformClick()
                User.ClickCell(.grdInteraction, 1, 1, Button:=2)
                Assert.True(.ContextPrintI.Visible)
                .mnuInteractionsPrint.PerformClick()
                Assert.Equal(iJobs + 3, PrintJobs())

                .tbrMain_Help.PerformClick()
                User.Raise(oSession.Organizer, "HelpRequested", New HelpEventArgs(Drawing.Point.Empty))
                Assert.Contains("Help: ADSref 510", oSession.Output)
                Assert.Contains("Help: adsref 510", oSession.Output)
            End With
        End Using
    End Sub

End Class
