' Routes the cycle organizer's toolbar and menu clicks to handlers for cycles, steps and
' variables, and generates, activates, creates and deletes cycles against a flowsheet object
' model. Toolbar buttons for cycles, steps and variables forward a menu item to
' tbrMain_ButtonMenuClick, which picks a handler from the tag of that item's parent menu. The
' handlers share the COData cycle store, the flowsheet reference oFlow, the bIsCSS flag and the
' two variable collections AMCurrentVars and cCSSSpecVars, which choose the data passed to loading
' and generation. AutoGenerateTask sets oFlow and bIsCSS itself before it loads and generates,
' while the menu handlers rely on values already set. Option Compare Text makes every tag match,
' the Like test and the script-name comparison case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

#Region "Toolbar"
    ''' <summary>
    ''' Handles the top-level toolbar buttons by their Tag. Cycle, Step and Variable each pass one
    ''' menu item to tbrMain_ButtonMenuClick, so that item's parent menu tag must be the matching
    ''' "Cycle", "Step" or "Variable" string for any handler to run.
    ''' </summary>
    Private Sub tbrMain_ButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tbrMain_Cycle.ButtonClick, tbrMain_Print.Click, tbrMain_Help.Click, tbrMain_Step.ButtonClick, tbrMain_Variables.ButtonClick
        ' Option Strict Off allows this implicit cast, so a sender that is not a ToolStripItem
        ' fails here with a cast error.
        Dim btnSender As System.Windows.Forms.ToolStripItem = eventSender

        Select Case btnSender.Tag
            Case "Cycle" : tbrMain_ButtonMenuClick(MIOptions, New System.EventArgs())
            Case "Step" : tbrMain_ButtonMenuClick(MIControl, New System.EventArgs())
            Case "Variable" : tbrMain_ButtonMenuClick(MIAddVariables, New System.EventArgs())
            Case "Print" : PrintView()
            Case "Help" : ADSIMShared.General.CallHelp2(ControlContext, sHelpFile, lHelpID, sHelpWin)
            ' An unknown tag only shows a message box and changes nothing.
            Case Else : MsgBox("Self destruction will start in 10 seconds...", vbExclamation + vbOKOnly, "Duff Button Option")
        End Select
    End Sub

    Private Sub tbrMain_ButtonMenuClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
    Handles MIOptions.Click, MIActivate.Click, MIControl.Click, MIAddVariables.Click, _
            MIDeleteCycle.Click, MINew.Click, MIGenerate.Click, MIDeleteStep.Click, MIDeleteVariables.Click, _
            MIInteractions.Click, MIManipulated.Click, MIOther.Click, MIAddStep.Click
        ' Menu items arrive here from their own Click events and from tbrMain_ButtonClick, which
        ' passes the items directly.
        Dim mnuButton As System.Windows.Forms.ToolStripMenuItem = eventSender

        Try
            ' The parent menu's tag picks the handler and the item's own tag picks the action
            ' within it. A missing parent makes this line throw, which the Catch reports. A tag
            ' matching no case does nothing.
            Select Case mnuButton.OwnerItem.Tag
                Case "Cycle" : HandleCycleMenuItem(mnuButton.Tag)
                Case "Step" : HandleStepMenuItem(mnuButton.Tag)
                Case "Variable" : HandleVariableMenuItem(mnuButton.Tag)

            End Select
        Catch ex As Exception
            ADSIMShared.General.DisplayError("tbrMain_ButtonMenuClick")
            ' The cursor is put back to the default after any error raised inside a handler.
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub
#End Region
#Region "AutoGeneration"
    ''' <summary>
    ''' Generates cycle CycleNum without the user interface. It reinitialises the control, binds the
    ''' application, simulation and flowsheet from DataStore, detects a CSS flowsheet, gathers
    ''' variables, then loads data and generates with the matching variable collection.
    ''' </summary>
    Public Sub AutoGenerateTask(CycleNum As Integer, DataStore As Object)
        Dim Blk
        Dim Stm
        Dim oFM As Object

        UserControl_Initialize()

        oApp = DataStore.Application
        oSim = oApp.Simulation
        oFlow = oSim.Flowsheet

        ' Any block whose type name matches "gCSS_*" marks the flowsheet as CSS. Under text
        ' comparison "gcss_Bed" also matches. The loop stops at the first match.
        For Each Blk In oFlow.Blocks
            If Blk.TypeName Like "gCSS_*" Then
                bIsCSS = True
                Exit For
            End If
        Next Blk

        ' Streams are scanned only when no block matched, because one match is enough.
        If Not bIsCSS Then
            For Each Stm In oFlow.Streams
                If Stm.TypeName Like "gCSS_*" Then
                    bIsCSS = True
                    Exit For
                End If
            Next Stm
        End If

        COData.IsCSS = bIsCSS

        If Not bIsCSS Then
            ' Non-CSS flowsheets get their variable collection from the flowsheet's
            ' matching-variables call. CSS flowsheets build theirs through ProcessCSSVars.
            oFM = oFlow.FindMatchingVariables
        Else
            ProcessCSSVars(oFM)
        End If

        ' Parsing is skipped when no collection was obtained, so a Nothing result leaves
        ' AMCurrentVars unparsed.
        If oFM IsNot Nothing Then AMCurrentVars.ParseAMCollection(oFM, Nothing)

        ' Drops the reference to the flowsheet collection once it has been parsed.
        oFM = Nothing

        ' LoadData and Generate must get the same collection: AMCurrentVars for ordinary
        ' flowsheets, cCSSSpecVars for CSS ones.
        If Not bIsCSS Then
            COData.LoadData(DataStore, AMCurrentVars)
            COData.Generate(CycleNum, DataStore, AMCurrentVars)

        Else
            COData.LoadData(DataStore, cCSSSpecVars)
            COData.Generate(CycleNum, DataStore, cCSSSpecVars)
        End If

    End Sub

#End Region
#Region "Cycle Option Handling"
    ''' <summary>
    ''' Carries out one cycle action named by the menu item's tag. Each branch updates both COData
    ''' and the status bar and menu text, so the two stay in step.
    ''' </summary>
    Private Sub HandleCycleMenuItem(ByVal strItem As String)
        Dim Intr As InteractionInfo
        Dim oCycle As Object

        Dim iCycleNum As Integer
        Dim iCycles As Integer
        Dim lCycle As Integer

        Dim bExclusive As Boolean

        Select Case strItem
            ' Options shows only the first cycle frame and hides every step frame and the step
            ' tabs.
            Case "Options"
                fraStep0.Visible = False
                fraStep1.Visible = False
                fraStep2.Visible = False
                tbsSteps.Visible = False

                fraCycle0.Visible = True
                fraCycle1.Visible = False

            Case "New"
                ' The new cycle is appended, so its index is always Cycles.Count. With 2 cycles
                ' and cycle 2 current, replicating copies cycle 2 into the new cycle 3.
                COData.Cycles.Add("")
                If MsgBox("Do you wish to replicate the" & vbNewLine & "data in cycle " & CurrentCycle() & " in the new cycle?", vbDefaultButton2 + vbYesNo + vbQuestion, "Replicate Cycle") = vbYes Then
                    COData.Cycles.CycleReplicate(CurrentCycle(), COData.Cycles.Count)

                Else
                    'need to add to at least one step and move interactions there
                    COData.Cycles(COData.Cycles.Count).Steps.Add(0)
                    ' A non-replicated cycle gets one step, and each known interaction is added to
                    ' step 1 with a value of 0, so every interaction belongs to a step.
                    For Each Intr In COData.Interactions
                        COData.Cycles(COData.Cycles.Count).Steps(1).Interactions.Add(Intr.BlockPath, 0)
                    Next Intr
                End If

                CycleDirty(CurrentCycle(), False)
                ' Rebuilds the tabs for the new count and selects the new last cycle.
                PrepareCycleTabs(COData.Cycles.Count, COData.Cycles.Count)

            Case "Generate"
                ' The status text, progress timer and disabled items are shown first, and DoEvents
                ' repaints them before the long generation runs.
                stbMain_Status.Text = "Generating Cycle " & CurrentCycle() & " Task"
                tmrProgress.Enabled = True
                EnableCycleItems(False)
                Application.DoEvents()
                ' Generation runs only when the step script name is accepted. Either way the items
                ' are re-enabled and the status is reset.
                If CheckScriptExist() Then
                    If Not bIsCSS Then
                        COData.Generate(CurrentCycle(), ControlContext, AMCurrentVars)
                    Else
                        COData.Generate(CurrentCycle(), ControlContext, cCSSSpecVars)
                    End If
                End If
                EnableCycleItems(True)
                tmrProgress.Enabled = False
                stbMain_Status.Image = imgProgress.Images("LightOn")
                stbMain_Status.Text = "Ready"

                ' Sets one of three states: active (can deactivate), generated but inactive (can
                ' activate), or not generated (activation disabled until the cycle is generated).
                If COData.Cycles(CurrentCycle()).TaskControls.Activated Then
                    stbMain_Active.Text = "Cycle Active"
                    stbMain_Active.Image = imgProgress.Images("LeafGood")
                    MIActivate.Text = "Deactivate Cycle"
                    MIActivate.Enabled = True
                    mnuActivate.Text = "Deactivate Cycle"
                    mnuActivate.Enabled = True
                Else
                    stbMain_Active.Image = imgProgress.Images("LeafBad")
                    MIActivate.Text = "Activate Cycle"
                    mnuActivate.Text = "Activate Cycle"
                    If COData.Cycles(CurrentCycle()).TaskControls.Generated Then
                        stbMain_Active.Text = "Cycle Inactive"
                        MIActivate.Enabled = True
                        mnuActivate.Enabled = True
                    Else
                        stbMain_Active.Text = "Generate Cycle"
                        MIActivate.Enabled = False
                        mnuActivate.Enabled = False
                    End If
                End If
                Application.DoEvents()

            Case "Activate"
                ' Toggles activation. Deactivation is refused while LastCycle or NextCycle is
                ' non-zero, because 0 means no link in the chain.
                If COData.Cycles(CurrentCycle()).TaskControls.Activated Then
                    If COData.Cycles(CurrentCycle()).CycleControls.LastCycle <> 0 Or COData.Cycles(CurrentCycle()).CycleControls.NextCycle <> 0 Then
                        MsgBox("Cannot deactivate this cycle as" & vbNewLine & "it is part of a chain of cycles!" & vbNewLine & vbNewLine & _
                               "Previous cycle: " & IIf(COData.Cycles(CurrentCycle()).CycleControls.LastCycle <> 0, CStr(COData.Cycles(CurrentCycle()).CycleControls.LastCycle), sNone) & vbNewLine & _
                               "Next cycle: " & IIf(COData.Cycles(CurrentCycle()).CycleControls.NextCycle <> 0, CStr(COData.Cycles(CurrentCycle()).CycleControls.NextCycle), sNone), _
                                 vbExclamation, "Deactivate Chained Cycle")
                    Else
                        MIActivate.Text = "Activate Cycle"
                        mnuActivate.Text = "Activate Cycle"
                        stbMain_Active.Text = "Cycle Inactive"
                        stbMain_Active.Image = imgProgress.Images("LeafBad")

                        ' The flowsheet object is found by name, for example "Cycle2" for cycle 2.
                        oCycle = oFlow.Resolve("Cycle" & CurrentCycle())
                        oCycle.Active = False

                        COData.Cycles(CurrentCycle()).TaskControls.Activated = False
                    End If

                Else
                    MIActivate.Text = "Deactivate Cycle"
                    mnuActivate.Text = "Deactivate Cycle"
                    stbMain_Active.Text = "Cycle Active"
                    stbMain_Active.Image = imgProgress.Images("LeafGood")

                    oCycle = oFlow.Resolve("Cycle" & CurrentCycle())
                    oCycle.Active = True

                    COData.Cycles(CurrentCycle()).TaskControls.Activated = True

                    ' On activation the cycle's step count, maximum cycles and convergence test
                    ' and tolerance are copied into the control context and flowsheet globals.
                    ControlContext.ActiveSteps.Value = COData.Cycles(CurrentCycle()).Steps.Count
                    ControlContext.MaxCycles.Value = COData.Cycles(CurrentCycle()).CycleControls.MaxCycles
                    oFlow.Global.CyclicConvTest.Value = COData.Cycles(CurrentCycle()).CycleControls.ConvTest
                    oFlow.Global.CyclicSSTol.Value = COData.Cycles(CurrentCycle()).CycleControls.ConvTol
                    If oFlow.Global.Reporting.Value Then
                        ' The integer division gives the history count. RecordIni 5, MaxCycles 105
                        ' and RecordFreq 10 give 5 + 100 \ 10 = 15. A RecordFreq of 0 raises a
                        ' divide-by-zero error, which the click handler's Catch reports.
                        oFlow.Global.Cycle_History.Value = COData.Cycles(CurrentCycle()).CycleControls.RecordIni + (COData.Cycles(CurrentCycle()).CycleControls.MaxCycles - COData.Cycles(CurrentCycle()).CycleControls.RecordIni) \ COData.Cycles(CurrentCycle()).CycleControls.RecordFreq
                    End If
                End If
                ' These run after every branch, including a refused deactivation.
                PresetStepTimes()
                CycleDirty(CurrentCycle(), False)
                oCycle = Nothing

            Case "DeleteCycle"
                ' Deletes the current cycle after a confirmation that defaults to No.
                If MsgBox("Do you want to delete" & vbNewLine & "cycle number " & CurrentCycle() & "?", vbDefaultButton2 + vbYesNo + vbQuestion, "Delete Cycle") = vbYes Then
                    stbMain_Status.Text = "Deleting Cycle " & CurrentCycle()
                    tmrProgress.Enabled = True
                    EnableCycleItems(False)
                    Application.DoEvents()

                    iCycleNum = CurrentCycle()
                    COData.DeleteCycle(CurrentCycle(), ControlContext, AMCurrentVars)

                    ' At least one cycle must remain. After deleting the only cycle, a fresh cycle
                    ' 1 is built with one step holding every interaction.
                    If COData.Cycles.Count = 0 Then
                        COData.Cycles.Add("")
                        COData.Cycles(1).Steps.Add(0)
                        For Each Intr In COData.Interactions
                            COData.Cycles(1).Steps(1).Interactions.Add(Intr.BlockPath, 0)
                        Next Intr
                    End If

                    ' Keeps the remembered index in range. Deleting cycle 3 of 3 leaves 2 cycles,
                    ' so the selection moves to cycle 2.
                    If iCycleNum > COData.Cycles.Count Then iCycleNum = COData.Cycles.Count

                    COData.bDirty = True

                    'check cycle reporting
                    iCycles = 0
                    ' Exactly one cycle must control reporting. When the count is 0 (the deleted
                    ' cycle held it) or more than 1, the flag is cleared everywhere and given to
                    ' the first activated cycle, or to cycle 1 if none is activated.
                    For lCycle = 1 To COData.Cycles.Count
                        If COData.Cycles(lCycle).CycleControls.ControlsReporting Then iCycles += 1
                    Next lCycle

                    If iCycles <> 1 Then
                        bExclusive = False
                        For lCycle = 1 To COData.Cycles.Count
                            COData.Cycles(lCycle).CycleControls.ControlsReporting = False
                        Next lCycle

                        'try the first active cycle:
                        For lCycle = 1 To COData.Cycles.Count
                            If COData.Cycles(lCycle).TaskControls.Activated Then
                                COData.Cycles(lCycle).CycleControls.ControlsReporting = True
                                bExclusive = True
                                Exit For
                            End If
                        Next lCycle

                        'resort to try the first cycle
                        If Not bExclusive Then COData.Cycles(1).CycleControls.ControlsReporting = True
                    End If

                    'save to store
                    COData.StoreData(ControlContext)

                    ' Rebuilds the tabs and selects the clamped cycle index.
                    PrepareCycleTabs(COData.Cycles.Count, iCycleNum)
                    EnableCycleItems(True)

                    tmrProgress.Enabled = False
                    stbMain_Status.Image = imgProgress.Images("LightOn")
                    stbMain_Status.Text = "Ready"

                    ' Refreshes the active-state display with the same three states used after
                    ' generation.
                    If COData.Cycles(iCycleNum).TaskControls.Activated Then
                        stbMain_Active.Text = "Cycle Active"
                        stbMain_Active.Image = imgProgress.Images("LeafGood")
                        MIActivate.Text = "Deactivate Cycle"
                        MIActivate.Enabled = True
                        mnuActivate.Text = "Deactivate Cycle"
                        mnuActivate.Enabled = True
                    Else
                        stbMain_Active.Image = imgProgress.Images("LeafBad")
                        MIActivate.Text = "Activate Cycle"
                        mnuActivate.Text = "Activate Cycle"
                        If COData.Cycles(CurrentCycle()).TaskControls.Generated Then
                            stbMain_Active.Text = "Cycle Inactive"
                            MIActivate.Enabled = True
                            mnuActivate.Enabled = True
                        Else
                            stbMain_Active.Text = "Generate Cycle"
                            MIActivate.Enabled = False
                            mnuActivate.Enabled = False
                        End If
                    End If

                    ' Stores the data again after the display has been refreshed.
                    COData.StoreData(ControlContext)
                    Application.DoEvents()
                End If
        End Select
    End Sub


    ''' <summary>
    ''' Checks the step script name typed for the current step before generation. Returns True when
    ''' the name is unchanged or accepted. Returns False for an invalid name, a declined reuse or an
    ''' error, and restores the stored name in the first two cases.
    ''' </summary>
    Private Function CheckScriptExist() As Boolean
        Dim iResp As Integer
        Dim ErrorStatus As ADSIMShared.General.CheckNameErrors
        Dim sSource As String

        ' Text comparison means a change only in letter case counts as unchanged, so "MyScript"
        ' against "myscript" returns True at once.
        If txtStepOpt.Text <> COData.Cycles(CurrentCycle()).Steps(CurrentStep()).Others.ScriptName Then
            ErrorStatus = ADSIMShared.General.CheckName(txtStepOpt.Text)

            ' The check result is an enumeration, and any non-zero value counts as an error.
            If ErrorStatus Then
                'naughty boy - entered a duff name!
                MsgBox("Invalid script name given" & vbNewLine & vbNewLine & _
                       "Original name restored.", vbExclamation + vbOKOnly, "Step Script Name")

                txtStepOpt.Text = COData.Cycles(CurrentCycle()).Steps(CurrentStep()).Others.ScriptName
                CheckScriptExist = False
                Exit Function
            End If

            Try
                ' The script counts as present when GetScriptText returns; when it fails, the name
                ' is free for a new script.
                Try
                    sSource = oFlow.GetScriptText(txtStepOpt.Text)
                    ' The returned script text is discarded, and "OK" only records that the lookup
                    ' succeeded.
                    sSource = "OK"
                Catch
                    sSource = ""
                End Try

                If sSource = "" Then
                    ' OK to create the script

                    COData.Cycles(CurrentCycle()).Steps(CurrentStep()).Others.ScriptName = txtStepOpt.Text
                    CycleDirty(CurrentCycle(), True)

                Else
                    iResp = MsgBox("The script " & txtStepOpt.Text & " is" & vbNewLine & _
                                   "already present in the flowsheet." & vbNewLine & vbNewLine & _
                                   "Do you wish to reuse this script?", vbQuestion + vbYesNo, "Step Script Name")

                    ' Reusing an existing script stores the typed name just as a new name would.
                    If iResp = vbYes Then
                        COData.Cycles(CurrentCycle()).Steps(CurrentStep()).Others.ScriptName = txtStepOpt.Text
                        CycleDirty(CurrentCycle(), True)
                    Else
                        txtStepOpt.Text = COData.Cycles(CurrentCycle()).Steps(CurrentStep()).Others.ScriptName

                        CheckScriptExist = False
                        Exit Function

                    End If
                End If
            Catch ex As Exception
                ADSIMShared.General.DisplayError("CheckScriptExist")
                ' The typed name is left in the text box when an error is reported.
                CheckScriptExist = False
                Exit Function
            End Try
        End If

        ' Reached when the name was unchanged or when a new or reused name was stored.
        CheckScriptExist = True
    End Function

#End Region
End Class
