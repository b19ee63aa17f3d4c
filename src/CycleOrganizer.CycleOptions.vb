' Event handlers for the per-cycle option controls on the cycle organiser. They validate and store
' the convergence tolerance, keep the next-cycle and previous-cycle links consistent between
' cycles and regenerate each affected cycle's task. They also switch between steady-state and
' dynamic run modes and keep a single reporting cycle and a single starting cycle per chain. Every
' handler reads and writes the cycle records in COData for the cycle returned by CurrentCycle().
' Handlers do nothing until bInitialise is set, and they ignore changes made while bStepUpdate or
' bCycleUpdate is set, so code can set controls without triggering these handlers.
Option Compare Text
Option Strict Off
Option Explicit On
Imports System.Windows.Forms

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

#Region "Options: Next Cycle Link"
    ''' <summary>
    ''' Commits or cancels an edit of the convergence tolerance. The box's Tag carries the cycle
    ''' index while an edit is pending; when Tag is Nothing, Escape and Return pass through
    ''' untouched.
    ''' </summary>
    Private Sub txtCycleOption3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtCycleOption_3.KeyPress
        ' Key codes are compared as Short values against the Keys enumeration, which Option Strict
        ' Off permits.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim oTextBox As System.Windows.Forms.TextBox = txtCycleOption_3

        Dim iIndex As Integer
        Dim iMaxCycles As Integer
        Dim iRecordIni As Integer
        Dim iRecordFreq As Integer
        Dim iDiff As Integer

        Dim bWriteData As Boolean

        If KeyAscii = System.Windows.Forms.Keys.Escape And oTextBox.Tag IsNot Nothing Then
            ' ESC key
            iIndex = CInt(oTextBox.Tag)
            ' Escape restores the stored tolerance for that cycle and clears Tag, so a later Leave
            ' does not commit.
            oTextBox.Text = COData.Cycles(iIndex).CycleControls.ConvTol
            oTextBox.Tag = Nothing
            KeyAscii = 0
        ElseIf KeyAscii = System.Windows.Forms.Keys.Return And oTextBox.Tag IsNot Nothing Then
            iIndex = CInt(oTextBox.Tag)
            ' Text that is not numeric is rejected before any CDbl conversion, so the conversions
            ' below cannot throw.
            If Not IsNumeric(oTextBox.Text) Then
                MsgBox("The value entered was not" & vbNewLine & "a positive integer or real." & vbNewLine & vbNewLine &
                       "Original value restored.", MsgBoxStyle.Exclamation, "Cycle Options")
                oTextBox.Text = COData.Cycles(iIndex).CycleControls.ConvTol
            ElseIf Not (CDbl(oTextBox.Text) >= oFlow.Global.CyclicSSTol.Lower _
                        And CDbl(oTextBox.Text) <= oFlow.Global.CyclicSSTol.Upper) Then
                ' The range check is inclusive at both ends. For example, with bounds of 0.001 to
                ' 0.1, an entry of 0.5 is rejected and the stored value is written back into the
                ' box.
                MsgBox("The value entered was not between the" & vbNewLine _
                       & "bounds of " & CStr(oFlow.Global.CyclicSSTol.Lower) & " to " _
                       & CStr(oFlow.Global.CyclicSSTol.Upper) & "." & vbNewLine & vbNewLine _
                       & "Original value restored.", MsgBoxStyle.Exclamation, "Cycle Options")
                oTextBox.Text = COData.Cycles(iIndex).CycleControls.ConvTol
            Else
                bWriteData = False

                ' Storing and persisting happen only when the value actually changes, so pressing
                ' Return on an unchanged value does no work.
                If COData.Cycles(iIndex).CycleControls.ConvTol <> CDbl(oTextBox.Text) Then
                    COData.Cycles(iIndex).CycleControls.ConvTol = CDbl(oTextBox.Text)
                    ' The live flow tolerance is updated only for a cycle whose task is both
                    ' generated and activated. For any other cycle the new value is kept only in
                    ' COData until the cycle is used.
                    If COData.Cycles(iIndex).TaskControls.Generated And COData.Cycles(iIndex).TaskControls.Activated Then
                        oFlow.Global.CyclicSSTol.Value = CDbl(oTextBox.Text)
                    End If
                    oTextBox.SelectAll()
                    bWriteData = False
                    ' Persists all cycle data for this control's context right after the change.
                    COData.StoreData(Me.ControlContext)
                End If

                If bWriteData = True Then
                    iMaxCycles = COData.Cycles(iIndex).CycleControls.MaxCycles
                    iRecordIni = COData.Cycles(iIndex).CycleControls.RecordIni
                    iRecordFreq = COData.Cycles(iIndex).CycleControls.RecordFreq

                    iDiff = COData.Cycles(iIndex).CycleControls.MaxCycles - COData.Cycles(iIndex).CycleControls.RecordIni
                    If (iDiff Mod iRecordFreq) > 0 Then
                        iMaxCycles = iRecordIni + iRecordFreq * (iDiff \ iRecordFreq + 1)
                        COData.Cycles(iIndex).CycleControls.MaxCycles = iMaxCycles
                        txtCycleOption_0.Text = CStr(iMaxCycles)
                        txtCycleOption_0.Tag = Nothing
                        oApp.Msg(" ")
                        oApp.Msg("The maximum number of cycles has been modified")
                        oApp.Msg("to " & CStr(iMaxCycles) & " to ensure the last cycle is recorded.")
                    End If
                    CycleDirty(iIndex, False)
                End If

            End If
            ' Whether the value was accepted or rejected, the pending-edit marker is cleared and
            ' the key is swallowed.
            oTextBox.Tag = Nothing
            KeyAscii = 0
        End If
        oTextBox = Nothing

        ' Writing back KeyAscii lets the handler replace or suppress the typed character. A value
        ' of 0 marks the key as handled, so the Return or Escape is not processed further.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Leaving a box is treated as pressing Return, so moving focus away commits a pending edit
    ''' through the same validation path. This and the three Leave handlers below each route to
    ''' their matching KeyPress handler.
    ''' </summary>
    Private Sub txtCycleOption0_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycleOption_0.Leave
        txtCycleOption0_KeyPress(eventSender, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Sub txtCycleOption1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycleOption_1.Leave
        txtCycleOption1_KeyPress(eventSender, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Sub txtCycleOption2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycleOption_2.Leave
        txtCycleOption2_KeyPress(eventSender, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    Private Sub txtCycleOption3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCycleOption_3.Leave
        txtCycleOption3_KeyPress(eventSender, New System.Windows.Forms.KeyPressEventArgs(ControlChars.Cr))
    End Sub

    ''' <summary>
    ''' Relinks the current cycle to the cycle chosen in the combo box, or unlinks it when sNone is
    ''' chosen. Because of Option Compare Text, the comparison with sNone ignores case.
    ''' </summary>
    Private Sub cboCycleOption_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboCycleOption.SelectedIndexChanged
        Dim iOption As Integer

        If Not bInitialise Then Exit Sub

        If bStepUpdate Or bCycleUpdate Then Exit Sub

        If cboCycleOption.Text = sNone Then
            iOption = 0
        Else
            iOption = CInt(cboCycleOption.Text)
        End If
        ' Each cycle stores both NextCycle and LastCycle, so the handler updates both ends of the
        ' old link and the new link. It then regenerates every cycle whose links changed.
        chkCycleOption_4.Enabled = (iOption <> 0)

        ' Choosing the cycle that is already linked changes nothing and regenerates nothing.
        If iOption = COData.Cycles(CurrentCycle()).CycleControls.NextCycle Then Exit Sub

        ' Unhooks the old successor. If the successor pointed back to the current cycle (a
        ' two-cycle loop), its forward link and starting flag are cleared. Otherwise it now heads
        ' its own chain and becomes a starting cycle. Example: 2→3→5 relinked to 2→4 leaves 3 with
        ' LastCycle 0, and 3 is marked as starting.
        If COData.Cycles(CurrentCycle()).CycleControls.NextCycle <> 0 Then
            COData.Cycles(COData.Cycles(CurrentCycle()).CycleControls.NextCycle).CycleControls.LastCycle = 0
            If COData.Cycles(COData.Cycles(CurrentCycle()).CycleControls.NextCycle).CycleControls.NextCycle = CurrentCycle() Then
                COData.Cycles(COData.Cycles(CurrentCycle()).CycleControls.NextCycle).CycleControls.NextCycle = 0
                ' NextCycle of the current cycle is not reassigned until later, so this still
                ' addresses the old successor.
                If COData.Cycles(COData.Cycles(CurrentCycle()).CycleControls.NextCycle).CycleControls.IsStartingCycle Then
                    COData.Cycles(COData.Cycles(CurrentCycle()).CycleControls.NextCycle).CycleControls.IsStartingCycle = False
                End If
            Else
                COData.Cycles(COData.Cycles(CurrentCycle()).CycleControls.NextCycle).CycleControls.IsStartingCycle = True
            End If
            stbMain.Items(0).Text = "Regenerating Cycle " & CStr(COData.Cycles(CurrentCycle()).CycleControls.NextCycle) & _
                " Task"
            ' The progress timer runs while Generate works, and DoEvents lets the status text and
            ' timer repaint before and after each blocking regeneration.
            tmrProgress.Enabled = True
            Application.DoEvents()
            ' bIsCSS selects which variable set Generate receives for the regenerated task.
            If bIsCSS = False Then
                Call COData.Generate(COData.Cycles(CurrentCycle()).CycleControls.NextCycle, Me.ControlContext, AMCurrentVars)
            Else
                Call COData.Generate(COData.Cycles(CurrentCycle()).CycleControls.NextCycle, Me.ControlContext, cCSSSpecVars)
            End If

            tmrProgress.Enabled = False
            stbMain_Status.Image = imgProgress.Images("LightOn")
            stbMain_Status.Text = "Ready"
            Application.DoEvents()
        End If

        ' The new successor gets the current cycle as its predecessor. A cycle that has a
        ' predecessor cannot be a starting cycle, so that flag is cleared.
        If iOption <> 0 Then
            COData.Cycles(iOption).CycleControls.LastCycle = CurrentCycle()
            If COData.Cycles(iOption).CycleControls.IsStartingCycle Then
                COData.Cycles(iOption).CycleControls.IsStartingCycle = False
            End If
            stbMain_Status.Text = "Regenerating Cycle " & CStr(iOption) & " Task"
            tmrProgress.Enabled = True
            Application.DoEvents()
            If bIsCSS = False Then
                Call COData.Generate(iOption, Me.ControlContext, AMCurrentVars)
            Else
                Call COData.Generate(iOption, Me.ControlContext, cCSSSpecVars)
            End If
            tmrProgress.Enabled = False

            stbMain_Status.Image = imgProgress.Images("LightOn")
            stbMain_Status.Text = "Ready"
            Application.DoEvents()
        End If

        ' The forward link is stored only after both neighbours are regenerated, and before the
        ' current cycle is regenerated, so the current cycle's task is built from its new link.
        COData.Cycles(CurrentCycle()).CycleControls.NextCycle = iOption

        ' A cycle left with no links in either direction is not a starting cycle.
        If iOption = 0 And COData.Cycles(CurrentCycle()).CycleControls.LastCycle = 0 And COData.Cycles(CurrentCycle()).CycleControls.IsStartingCycle Then
            COData.Cycles(CurrentCycle()).CycleControls.IsStartingCycle = False
        End If
        stbMain_Status.Text = "Regenerating Cycle " & CStr(CurrentCycle()) & " Task"
        tmrProgress.Enabled = True
        Application.DoEvents()
        If bIsCSS = False Then
            Call COData.Generate(CurrentCycle(), Me.ControlContext, AMCurrentVars)
        Else
            Call COData.Generate(CurrentCycle(), Me.ControlContext, cCSSSpecVars)
        End If

        tmrProgress.Enabled = False
        stbMain_Status.Image = imgProgress.Images("LightOn")
        stbMain_Status.Text = "Ready"
        Application.DoEvents()
    End Sub

#End Region

#Region "Options: Others"
    ''' <summary>
    ''' Snapshot and convergence-test flags are stored on the current cycle, and CycleDirty is
    ''' called for that cycle.
    ''' </summary>
    Private Sub chkCycleOption0_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCycleOption_0.CheckStateChanged
        ' Take snapshot?
        If Not bInitialise Then Exit Sub
        If bStepUpdate Or bCycleUpdate Then Exit Sub
        COData.Cycles(CurrentCycle()).CycleControls.TakeSnapshot = (chkCycleOption_0.CheckState = CheckState.Checked)
        CycleDirty(CurrentCycle(), False)
    End Sub

    Private Sub chkCycleOption1_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCycleOption_1.CheckStateChanged
        ' Perform convergence test?
        If Not bInitialise Then Exit Sub
        If bStepUpdate Or bCycleUpdate Then Exit Sub
        COData.Cycles(CurrentCycle()).CycleControls.ConvTest = (chkCycleOption_1.CheckState = CheckState.Checked)
        ' The tolerance label and text box are usable only while the convergence test is on.
        lblCycleOption_3.Enabled = COData.Cycles(CurrentCycle()).CycleControls.ConvTest
        txtCycleOption_3.Enabled = lblCycleOption_3.Enabled
        CycleDirty(CurrentCycle(), False)
    End Sub

    ''' <summary>
    ''' Switches the model between steady-state (CSS) mode and dynamic mode. The wait cursor and the
    ''' progress timer stay on until the switch ends.
    ''' </summary>
    Private Sub chkCycleOption2_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCycleOption_2.CheckStateChanged
        Dim iCycle As Integer
        Dim oTask As Object

        ' Procedure type?
        If Not bInitialise Then Exit Sub
        If bStepUpdate Or bCycleUpdate Then Exit Sub

        Me.Cursor = Cursors.WaitCursor
        stbMain_Status.Text = "Changing CSS Mode"
        tmrProgress.Enabled = True
        Application.DoEvents()

        ' Set options
        oSim.Options.MA48.UseTranspose = chkCycleOption_2.CheckState
        Application.DoEvents()

        oFlow.Global.CSSModelSwitchOn.Value = (chkCycleOption_2.CheckState = CheckState.Checked)
        If chkCycleOption_2.CheckState = CheckState.Checked Then
            ' Entering CSS mode commits the current cycle's CSS setup before the run mode changes.
            Call COData.CommitCSS(CurrentCycle(), oCSSInfo, m_ControlContext, cCSSSpecVars)
            oSim.RunMode = "Steady State"

            ' Resolve is expected to fail for cycles that have no task in the flow. Errors are
            ' trapped, and Err is cleared on each pass, so that Err.Number tells on each cycle
            ' whether its task was found.
            On Error Resume Next
            For iCycle = 1 To COData.Cycles.Count
                Err.Clear()
                oTask = oFlow.Resolve("Cycle" & CStr(iCycle))
                If Err.Number = 0 Then
                    ' In CSS mode only the current cycle's task stays active, and every other task
                    ' that was active is deactivated. The Activated flags are kept in step with
                    ' the tasks.
                    If iCycle = CurrentCycle() Then
                        oTask.Active = True
                        COData.Cycles(iCycle).TaskControls.Activated = True
                    Else
                        If oTask.Active = True Then
                            oTask.Active = False
                            COData.Cycles(iCycle).TaskControls.Activated = False
                        End If
                    End If
                Else
                    ' A cycle whose task cannot be resolved is marked as neither generated nor
                    ' activated, so its flags match the flow.
                    If COData.Cycles(iCycle).TaskControls.Generated Then
                        COData.Cycles(iCycle).TaskControls.Generated = False
                    End If
                    If COData.Cycles(iCycle).TaskControls.Activated Then
                        COData.Cycles(iCycle).TaskControls.Activated = False
                    End If
                End If
            Next

            ' Error trapping is turned off once the loop ends, so later errors are raised
            ' normally.
            On Error GoTo 0

        Else
            ' On leaving CSS mode, the user is asked whether to reset the solver step limit, but
            ' only when it is above 50.
            If oSim.Options.Nonlinear.MaxVarStep > 50 Then
                If MsgBox("Do you wish to reset the" & vbNewLine & _
                           "maximum number of variable" & vbNewLine & _
                           "steps allowed by the non-" & vbNewLine & _
                           "linear solver?", MsgBoxStyle.YesNo, "MaxVarSteps") = MsgBoxResult.Yes Then
                    oSim.Options.Nonlinear.MaxVarStep = 50
                End If
            End If

            oSim.RunMode = "Dynamic"
        End If

        CycleDirty(CurrentCycle(), False)

        tmrProgress.Enabled = False
        stbMain_Status.Image = imgProgress.Images("LightOn")
        stbMain_Status.Text = "Ready"
        Me.Cursor = Cursors.Default

    End Sub

    ''' <summary>
    ''' Keeps exactly one cycle in control of reporting. Checking the box moves reporting to the
    ''' current cycle, and every other cycle's flag is cleared.
    ''' </summary>
    Private Sub chkCycleOption3_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCycleOption_3.CheckStateChanged
        ' Reporting control?
        If Not bInitialise Then Exit Sub
        If bStepUpdate Or bCycleUpdate Then Exit Sub

        If chkCycleOption_3.CheckState = CheckState.Checked Then
            If COData.Cycles.Count = 1 Then
                COData.Cycles(CurrentCycle()).CycleControls.ControlsReporting = True
            Else
                Dim iIndex As Integer
                For iIndex = 1 To COData.Cycles.Count
                    If iIndex <> CurrentCycle() And COData.Cycles(iIndex).CycleControls.ControlsReporting Then
                        COData.Cycles(iIndex).CycleControls.ControlsReporting = False
                    End If
                Next
                COData.Cycles(CurrentCycle()).CycleControls.ControlsReporting = True
            End If
            CycleDirty(CurrentCycle(), False)

        Else
            'check reporting not unclicked if only one cycle
            If COData.Cycles.Count = 1 Then
                ' With only one cycle, unchecking is refused. The box is re-checked while
                ' bCycleUpdate is set, so this handler does not run again.
                MsgBox("There must be 1 cycle" & vbNewLine & "that controls reporting" & vbNewLine & vbNewLine & "Action Ignored!", MsgBoxStyle.Exclamation, "Reporting Cycle")
                bCycleUpdate = True
                chkCycleOption_3.CheckState = CheckState.Checked
                bCycleUpdate = False
                Exit Sub
            End If
            COData.Cycles(CurrentCycle()).CycleControls.ControlsReporting = False

            Dim iIndex As Integer
            Dim bFound As Boolean

            ' This code searches for a cycle that is activated (not excluded from the flow path)
            ' if this cycle is not found then it searches for a cycle that is not excluded from the flow path. 

            bFound = False
            ' Reporting passes to the first other cycle whose task is activated. If there is none,
            ' it passes to the first other cycle by index, for example cycle 1, or cycle 2 when
            ' cycle 1 is current.
            For iIndex = 1 To COData.Cycles.Count
                If iIndex <> CurrentCycle() And COData.Cycles(iIndex).TaskControls.Activated Then
                    COData.Cycles(iIndex).CycleControls.ControlsReporting = True
                    bFound = True
                    Exit For
                End If
            Next

            If Not bFound Then
                For iIndex = 1 To COData.Cycles.Count
                    If iIndex <> CurrentCycle() Then
                        COData.Cycles(iIndex).CycleControls.ControlsReporting = True
                        Exit For
                    End If
                Next
            End If

            CycleDirty(CurrentCycle(), False)

        End If
    End Sub

    ''' <summary>
    ''' Makes the current cycle the only starting cycle in its chain. The handler collects every
    ''' cycle reachable through the NextCycle and LastCycle links and clears any existing starting
    ''' flag among them.
    ''' </summary>
    Private Sub chkCycleOption4_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkCycleOption_4.CheckStateChanged
        Dim iIndex As Integer

        If Not bInitialise Then Exit Sub
        If bStepUpdate Or bCycleUpdate Then Exit Sub

        ' Keys and values are the same cycle index, so the dictionary works as a visited set that
        ' stops each walk at a loop.
        Dim dicCycles As New Dictionary(Of Integer, Integer)

        If chkCycleOption_4.CheckState = CheckState.Checked Then
            ' Reset any existing starting cycles
            iIndex = CurrentCycle()

            ' Walks forward from the current cycle and adds each cycle until the chain ends
            ' (NextCycle 0) or a cycle repeats. Example: in 1→2→3, starting from 2 this adds 2 and
            ' then 3.
            Do While iIndex <> 0
                If COData.Cycles(iIndex).CycleControls.NextCycle <> 0 Then
                    If Not dicCycles.ContainsKey(iIndex) Then
                        dicCycles.Add(iIndex, iIndex)
                        iIndex = COData.Cycles(iIndex).CycleControls.NextCycle
                    Else
                        Exit Do
                    End If
                Else
                    If Not dicCycles.ContainsKey(iIndex) Then
                        dicCycles.Add(iIndex, iIndex)
                    End If
                    Exit Do
                End If
            Loop
            ' Walks backward starting from the current cycle's predecessor. Since the current
            ' cycle is already in the set, a loop stops when the walk returns to it. In the 1→2→3
            ' example this adds 1.
            iIndex = COData.Cycles(CurrentCycle()).CycleControls.LastCycle
            Do While iIndex <> 0
                If COData.Cycles(iIndex).CycleControls.LastCycle <> 0 Then
                    If Not dicCycles.ContainsKey(iIndex) Then
                        dicCycles.Add(iIndex, iIndex)
                        iIndex = COData.Cycles(iIndex).CycleControls.LastCycle
                    Else
                        Exit Do
                    End If
                Else
                    If Not dicCycles.ContainsKey(iIndex) Then
                        dicCycles.Add(iIndex, iIndex)
                    End If
                    Exit Do
                End If
            Loop

            ' Keys are copied to an array so the set can be looked up by position.
            Dim iCount As Integer, iInt() As Integer
            iCount = 0
            ReDim iInt(dicCycles.Count - 1)
            dicCycles.Keys.CopyTo(iInt, 0)
            For iIndex = 0 To dicCycles.Count - 1
                If COData.Cycles(dicCycles(iInt(iIndex))).CycleControls.IsStartingCycle Then iCount += 1
            Next

            ' All starting flags found in the chain are cleared. iCount is then reset, so the
            ' current cycle is always marked as starting when the box is checked.
            If iCount > 0 Then
                For iIndex = 0 To dicCycles.Count - 1
                    If COData.Cycles(dicCycles(iInt(iIndex))).CycleControls.IsStartingCycle Then
                        COData.Cycles(dicCycles(iInt(iIndex))).CycleControls.IsStartingCycle = False
                    End If
                Next

                iCount = 0
            End If

            If iCount = 0 Then
                COData.Cycles(CurrentCycle()).CycleControls.IsStartingCycle = True
            End If
        Else
            ' Unchecking clears only the current cycle's flag, so the chain may be left with no
            ' starting cycle.
            COData.Cycles(CurrentCycle()).CycleControls.IsStartingCycle = False
        End If

        CycleDirty(CurrentCycle(), False)
    End Sub
#End Region

End Class
