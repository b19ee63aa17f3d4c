' Prepares the cycle organizer control when it is loaded: it checks that the simulation is Paused
' or Ready, then readies the flowsheet, gathers its variables and loads or creates the cycle data
' before enabling the toolbar. StartUp decides whether the flowsheet is a CSS one, and that flag
' picks the variable source for the rest of the run: AMCurrentVars, filled from a "~" search, or
' cCSSSpecVars, filled by ProcessCSSVars. That store then goes to COData.LoadData and
' COData.Generate. Option Compare Text makes the "=", "<>" and Like string tests here ignore case.
Option Compare Text

Imports ADSIMShared
Imports VB = Microsoft.VisualBasic

Partial Public Class CycleOrganizer
    Inherits System.Windows.Forms.UserControl

    ''' -------------------------------------------------'
    ''' StartUP: Routine To Initialise The Control       '
    ''' -------------------------------------------------'
    Private Sub StartUp()

        Dim lIdx As Integer
        ' Holds the key array returned by SelectKeys, which is tested with VarType before it is
        ' indexed.
        Dim vVarNames As Object
        Dim lRowBlkSize As Integer
        Dim bGenOK As Boolean
        Dim oBlock As Object
        Dim oStream As Object
        Dim oTS As Object
        Dim oStruct As Object
        Dim bFoundCSSInfo As Boolean

        ' The toolbar stays disabled until loading finishes, so no handler can run against
        ' half-loaded data; only the success path at the end enables it again.
        Cursor = Cursors.WaitCursor
        ' Disable Toolbar
        tbrMain_Cycle.Enabled = False
        tbrMain_Step.Enabled = False
        tbrMain_Variables.Enabled = False
        tbrMain_Print.Enabled = False
        tbrMain_Help.Enabled = False

        ' Check That Session Is In The Correct State, & That oFlow Is Initialised.
        If oSim.State.ToString <> "Paused" And oSim.State.ToString <> "Ready" Then

            ' Any state other than Paused or Ready shows only the "not open" label. Nothing is
            ' loaded, and Help, disabled above, stays disabled.
            lblNoOpen.Visible = True
            lblNoOpen.BringToFront()
            tbsCycles.Visible = False
            ' Disable Toolbar
            tbrMain_Cycle.Enabled = False
            tbrMain_Step.Enabled = False
            tbrMain_Variables.Enabled = False
            tbrMain_Print.Enabled = False
            ' Set Mouse Pointer Icon To Default
            Cursor = Cursors.Default
            ' Allow System To Process Events.
            Application.DoEvents()

        Else

            ' Read/Set SigFig Value The Registry
            Call GetSigFigValueFromRegistry(lSigFig)
            ' A registry value of zero or below falls back to eight significant figures.
            If lSigFig <= 0 Then lSigFig = 8

            ' Clear Data From ClipBoard
            Call cManipClipboard.Clear()

            ' Start Timer First.
            tmrProgress.Enabled = True
            ' The timer starts before the long work, and DoEvents lets the status text paint
            ' before control returns to the loops below.
            stbMain_Status.Text = "Sorting Variables"
            Application.DoEvents()

            ' Check That Flowsheet Is Available
            If Not oFlow Is Nothing Then

                ''''''''''''''''''''''''''''
                '    CSS Device
                ''''''''''''''''''''''''''''
                bIsCSS = False
                ' A flowsheet counts as CSS when any block, or failing that any stream, has a type
                ' name starting "gCSS_". The first match ends the search.
                If bIsCSS = False Then
                    For Each oBlock In oFlow.Blocks
                        If oBlock.TypeName Like "gCSS_*" Then
                            bIsCSS = True
                            Exit For
                        End If
                    Next
                End If
                If bIsCSS = False Then
                    For Each oStream In oFlow.Streams
                        If oStream.TypeName Like "gCSS_*" Then
                            bIsCSS = True
                            Exit For
                        End If
                    Next
                End If

                ' COData has to know the mode before LoadData and Generate are called further
                ' down.
                COData.IsCSS = bIsCSS

                If bIsCSS = True Then
                    ' Process CSS Vars and get oCSSInfo
                    bFoundCSSInfo = False
                    ' Takes the first structure of type CSS_Info across all containers. The flag
                    ' check after each inner pass stops the outer loop too, so a later duplicate
                    ' never replaces it.
                    For Each oTS In oFlow.StructureContainers
                        For Each oStruct In oTS.Structures
                            If oStruct.TypeName.ToString = "CSS_Info" Then
                                oCSSInfo = oStruct
                                bFoundCSSInfo = True
                            End If
                            If bFoundCSSInfo = True Then Exit For
                        Next
                        If bFoundCSSInfo = True Then Exit For
                    Next
                    ' With no CSS_Info structure present, one is created so that oCSSInfo is
                    ' always set in CSS mode.
                    If bFoundCSSInfo = False Then oCSSInfo = oSim.CreateStructure("CSS_Info", "CSSInfo")
                    ' Copy CSS_Info name to flowsheet global variable.
                    If Not oFlow.Global.GlobalStrucName.Value = oCSSInfo.GetPath Then
                        ' The global is written only when the path differs, so an unchanged
                        ' flowsheet is not touched.
                        oFlow.Global.GlobalStrucName.Value = oCSSInfo.GetPath
                    End If
                End If



                ' Initialize Cycle Step/Variable Lists
                ''''''''''''''''''''''''''''''''''''''

                For Each oBlock In oFlow.Blocks
                    ' Separator and carousel blocks have their SetCycleTime flag cleared, so the
                    ' cycle time is not set by those blocks.
                    If oBlock.TypeName Like "*CCC_Separator*" Or oBlock.TypeName Like "*_r_Carousel" Then
                        If oBlock.SetCycleTime.Value Then oBlock.SetCycleTime.Value = False
                    End If
                Next

                Application.DoEvents()

                ' Refresh Variables In Flowsheet: Check Variables For Changes And Performs Any Actions/Errors For Changes.
                oFlow.UpdateVariables()

                ' UpdateVariables has already run by this point, so the search below sees current
                ' variables.
                Application.DoEvents()


                ' Update The Variable Store With The Latest Variable Information From The Flowsheet.
                ' Sort and Parse The Var Store.

                Dim oAMVars As Object = Nothing

                If bIsCSS = False Then
                    ' Only a non-CSS flowsheet fills oAMVars. ProcessCSSVars receives its argument
                    ' ByVal, so oAMVars is still Nothing afterwards in CSS mode and the parse
                    ' below is skipped; the CSS variables go to cCSSSpecVars instead.
                    oAMVars = oFlow.FindMatchingVariables("~")
                Else
                    ' The '~' search no longer looks in the 'Spec' variables, filter those out of the oAMVars
                    ProcessCSSVars(oAMVars)
                End If

                If Not oAMVars Is Nothing Then
                    AMCurrentVars.ParseAMCollection(oAMVars, stbMain_Progress)
                End If

                oAMVars = Nothing


                ' Initialise Variable Dropdown Controls
                ''''''''''''''''''''''''''''''''''''''
                ' Load Variables Comboboxes If Not A CSS Flowsheet.
                If bIsCSS = False Then

                    ' The comboboxes are filled only outside CSS mode. "[Undefined]" is added
                    ' first and so sits at index 0 in both lists.
                    stbMain_Status.Text = "Loading Controls"
                    Application.DoEvents()

                    ' Reset Comboboxes
                    cboStepMonVar.Items.Clear()
                    cboStepCompVar.Items.Clear()

                    ' Add Undefined As First Value In Comboboxes
                    cboStepMonVar.Items.Add("[Undefined]")
                    cboStepCompVar.Items.Add("[Undefined]")

                    ' Add Variable Names To Comboboxes
                    vVarNames = AMCurrentVars.SelectKeys("FIXED")
                    ' VariantType.Array plus VariantType.Object means an array of objects. The
                    ' Count test also skips a group that holds no entries.
                    If VarType(vVarNames) = VariantType.Array + VariantType.Object And AMCurrentVars.SelectGroup("FIXED").Count > 0 Then

                        stbMain_Status.Text = "Loading Controls 1"
                        With stbMain_Progress
                            .Minimum = 0
                            .Maximum = UBound(vVarNames)
                            ' The progress bar moves about fifty times whatever the size, e.g.
                            ' UBound 1234 gives a block of 24, so updates fall at 0, 24, 48 and so
                            ' on. A UBound under 50 gives 0, which is raised to 1 so the Mod below
                            ' never divides by zero.
                            lRowBlkSize = UBound(vVarNames) \ 50
                            If lRowBlkSize = 0 Then lRowBlkSize = 1
                            .Value = 0
                            .Visible = True
                            Application.DoEvents()

                            For lIdx = LBound(vVarNames) To UBound(vVarNames)
                                ' DoEvents runs only on block boundaries, which keeps the UI alive
                                ' without yielding on every item.
                                If (lIdx Mod lRowBlkSize) = 0 Then .Value = lIdx : Application.DoEvents()
                                cboStepCompVar.Items.Add(vVarNames(lIdx))
                            Next

                            .Visible = False
                            Application.DoEvents()
                        End With

                    End If

                    Application.DoEvents()

                    ' FIXED variables go only to the comparison list; FREE, INITIAL and
                    ' RATEINITIAL variables go to both the monitor and comparison lists.
                    vVarNames = AMCurrentVars.SelectKeys("FREE")
                    If VarType(vVarNames) = VariantType.Array + VariantType.Object And AMCurrentVars.SelectGroup("FREE").Count > 0 Then

                        stbMain_Status.Text = "Loading Controls 2"
                        With stbMain_Progress
                            .Minimum = 0
                            .Maximum = UBound(vVarNames)
                            lRowBlkSize = UBound(vVarNames) \ 50
                            If lRowBlkSize = 0 Then lRowBlkSize = 1
                            .Value = 0
                            .Visible = True
                            Application.DoEvents()

                            For lIdx = LBound(vVarNames) To UBound(vVarNames)
                                If (lIdx Mod lRowBlkSize) = 0 Then .Value = lIdx : Application.DoEvents()
                                cboStepMonVar.Items.Add(vVarNames(lIdx))
                                cboStepCompVar.Items.Add(vVarNames(lIdx))
                            Next

                            .Visible = False
                            Application.DoEvents()
                        End With

                    End If

                    Application.DoEvents()

                    ' Same load pattern as above, for the INITIAL group.
                    vVarNames = AMCurrentVars.SelectKeys("INITIAL")
                    If VarType(vVarNames) = VariantType.Array + VariantType.Object And AMCurrentVars.SelectGroup("INITIAL").Count > 0 Then

                        stbMain_Status.Text = "Loading Controls 3"
                        With stbMain_Progress
                            .Minimum = 0
                            .Maximum = UBound(vVarNames)
                            lRowBlkSize = UBound(vVarNames) \ 50
                            If lRowBlkSize = 0 Then lRowBlkSize = 1
                            .Value = 0
                            .Visible = True
                            Application.DoEvents()

                            For lIdx = LBound(vVarNames) To UBound(vVarNames)
                                If (lIdx Mod lRowBlkSize) = 0 Then .Value = lIdx : Application.DoEvents()
                                cboStepMonVar.Items.Add(vVarNames(lIdx))
                                cboStepCompVar.Items.Add(vVarNames(lIdx))
                            Next

                            .Visible = False
                            Application.DoEvents()
                        End With

                    End If

                    Application.DoEvents()
                    ' Same load pattern again, for the RATEINITIAL group.
                    vVarNames = AMCurrentVars.SelectKeys("RATEINITIAL")
                    If VarType(vVarNames) = VariantType.Array + VariantType.Object And AMCurrentVars.SelectGroup("RATEINITIAL").Count > 0 Then

                        stbMain_Status.Text = "Loading Controls 4"
                        With stbMain_Progress
                            .Minimum = 0
                            .Maximum = UBound(vVarNames)
                            lRowBlkSize = UBound(vVarNames) \ 50
                            If lRowBlkSize = 0 Then lRowBlkSize = 1
                            .Value = 0
                            .Visible = True
                            Application.DoEvents()

                            For lIdx = LBound(vVarNames) To UBound(vVarNames)
                                If (lIdx Mod lRowBlkSize) = 0 Then .Value = lIdx : Application.DoEvents()
                                cboStepMonVar.Items.Add(vVarNames(lIdx))
                                cboStepCompVar.Items.Add(vVarNames(lIdx))
                            Next

                            .Visible = False
                            Application.DoEvents()
                        End With

                    End If

                    Application.DoEvents()

                End If

                ' Set Cyclic Flag In Flowsheet To True If Not Already Set
                If Not oFlow.Global.Cyclic.Value Then oFlow.Global.Cyclic.Value = True

                ' Update Model_Version Flag In Flowsheet To '21.0'
                If oFlow.Global.Model_Version.Value <> "21.0" Then oFlow.Global.Model_Version.Value = "21.0"


                ' Allow System To Process Events.
                Application.DoEvents()

            End If

            ' bGenOK can become True only in the conversion branch. It decides whether a one-time
            ' Generate runs after the data is loaded.
            bGenOK = False
            If CBool(ControlContext.Committed.Value) And CInt(ControlContext.NumStages.Value) > 0 Then

                ' Convert Old Data If Available
                stbMain_Status.Text = "Converting Old Data"
                Application.DoEvents()

                ' The Generated flag is read before the conversion script runs, so it reflects the
                ' state saved before conversion.
                bGenOK = ControlContext.Generated.Value
                oFlow.InvokeLibraryScript("ADSIM", "Convert_CycOrgData")

                ' Allow System To Process Events.
                Application.DoEvents()

            End If

            ' A stored cycle count above zero means saved data exists; otherwise a single default
            ' cycle is built in the Else branch.
            If ControlContext.NumDefCycles.Value > 0 Then

                ' Load Cycle Data
                stbMain_Status.Text = "Loading Data"
                Application.DoEvents()

                If bIsCSS = False Then
                    ' LoadData returns the index that PrepareCycleTabs uses for its starting
                    ' cycle, alongside the cycle count.
                    lIdx = COData.LoadData(ControlContext, AMCurrentVars)
                Else
                    lIdx = COData.LoadData(ControlContext, cCSSSpecVars)
                End If

                ' Prepare Cycle Tabs
                Call PrepareCycleTabs(COData.Cycles.Count, lIdx)

                ' Check If To Display Interactions Tab
                If COData.Interactions.Count = 0 Then
                    ' The interactions menu items are shown only when COData holds at least one
                    ' interaction.
                    Me.MIInteractions.Visible = False
                    Me.mnuInteractions.Visible = False
                Else
                    Me.MIInteractions.Visible = True
                    Me.mnuInteractions.Visible = True
                End If

                ' This Shall Be A Once Off Generate Only When Converting Old Data Settings.
                If bGenOK = True Then

                    ' Regenerate CAPE-OPEN Tasks
                    stbMain_Status.Text = "Regenerating Task"
                    Application.DoEvents()

                    ' Generation is started by calling the toolbar menu handler directly, as if
                    ' MIGenerate had been clicked.
                    Call tbrMain_ButtonMenuClick(MIGenerate, New System.EventArgs)

                End If


                ' Data saved with version 11.1 or 12.1 has every generated task regenerated once.
                ' Cycles are indexed from 1 to Count.
                If ControlContext.COVersion.Value = "11.1" Or ControlContext.COVersion.Value = "12.1" Then
                    Dim bTaskGen As Boolean
                    Dim bTaskAct As Boolean
                    Dim lStep As Integer

                    ' Regenerate CAPE-OPEN Tasks Of Saved Data From Older Versions, Keeping Their Activation State.
                    stbMain_Status.Text = "Regenerating Task/s"
                    For lStep = 1 To COData.Cycles.Count
                        ' The activation state is read before Generate runs and written back only
                        ' when Generate returns True; a failed generation leaves the state as
                        ' Generate left it.
                        bTaskAct = COData.Cycles(lStep).TaskControls.Activated
                        If COData.Cycles(lStep).TaskControls.Generated = True Then
                            If bIsCSS = False Then
                                bTaskGen = COData.Generate(lStep, ControlContext, AMCurrentVars)
                                If bTaskGen = True Then COData.Cycles(lStep).TaskControls.Activated = bTaskAct
                            Else
                                bTaskGen = COData.Generate(lStep, ControlContext, cCSSSpecVars)
                                If bTaskGen = True Then COData.Cycles(lStep).TaskControls.Activated = bTaskAct
                            End If
                        End If
                        Application.DoEvents()
                    Next
                    ' Stamping 13.1 makes this migration run only once for a given saved context.
                    ControlContext.COVersion.Value = "13.1"

                End If


            Else

                ' Create Default Cycle Data
                stbMain_Status.Text = "Loading Data"
                Application.DoEvents()

                ' The default is one cycle of one step, written to the context before LoadData
                ' reads it back.
                ControlContext.NumDefCycles.Value = 1
                ControlContext.Cycle_Data(1).NumSteps.Value = 1

                lIdx = COData.LoadData(ControlContext, If(bIsCSS, cCSSSpecVars, AMCurrentVars))


                ' Prepare Cycle Tabs
                Call PrepareCycleTabs(COData.Cycles.Count, lIdx)
                ' Unlike the saved-data branch, this only hides the Interactions item;
                ' mnuInteractions and the show case are left as they were.
                If COData.Interactions.Count = 0 Then Me.MIInteractions.Visible = False
                ' Marking the new default cycle dirty flags it as unsaved, since it was never
                ' stored.
                COData.Cycles(lIdx).bDirty = True

            End If

            ' Raise Cycle Tab, Step And Variable Click To Initialise GUI
            Call tbrMain_ButtonClick(tbrMain_Step, New System.EventArgs)


            ' Stop Timer
            tmrProgress.Enabled = False

            ' Everything from here on runs on the success path, whether saved data was loaded or a
            ' default cycle was built.
            stbMain_Status.Image = imgProgress.Images("LightOn")
            stbMain_Status.Text = "Ready"

            ' Set Mouse Pointer Icon To Default
            Cursor = Cursors.Default

            ' Enable Toolbar
            tbrMain_Cycle.Enabled = True
            tbrMain_Step.Enabled = True
            tbrMain_Variables.Enabled = True
            tbrMain_Print.Enabled = True
            tbrMain_Help.Enabled = True

            ' Assign Toolbar Images
            tbrMain_Cycle.Image = imgToolbar.Images("DeactivateTask")
            ' Each toolbar button gets its image from the imgToolbar list by key.
            tbrMain_Step.Image = imgToolbar.Images("Step")
            tbrMain_Variables.Image = imgToolbar.Images("Variable")

        End If

    End Sub
    ''' <summary>
    ''' Builds cCSSSpecVars from every "_spec" variable in the flowsheet. It strips each path down
    ''' to one entry per spec, keyed by the spec name, with a wildcard path as the value.
    ''' </summary>
    Private Sub ProcessCSSVars(ByVal oCSSVars As Object)

        Dim oVar As Object
        Dim lOpen As Integer, lSep As Integer
        Dim sCSS As String, sVar As String

        ' A new Dictionary uses the default ordinal comparer, so its keys are case-sensitive even
        ' under Option Compare Text.
        cCSSSpecVars = New Dictionary(Of String, String)
        cCSSSpecVars.Clear()

        ' The incoming argument is ignored and replaced by this search result.
        oCSSVars = oFlow.FindMatchingVariables("~.*_spec(*)")
        For Each oVar In oCSSVars

            sVar = oVar.GetPath

            ' For "B1.Y_spec(1,2)" the last "(" is at 10 and the comma at 12. That gives the key
            ' "B1.Y_spec(1)" and the value "B1.Y_spec(1,*)", so every second index of that row
            ' shares one entry.
            lOpen = InStrRev(sVar, "(", -1, CompareMethod.Text)
            lSep = InStr(lOpen, sVar, ",", CompareMethod.Text)
            If lSep > lOpen Then ' need a clean spec, e.g. (1,1) -> (1,2)
                sCSS = VB.Left(sVar, lSep - 1) & ")"
                sVar = VB.Left(sVar, lSep) & "*)"
            Else ' need clean spec, e.g. (1) -> (4)
                ' With no comma, InStr returns 0, which is not greater than lOpen. "B1.Y_spec(4)"
                ' then gives the key "B1.Y_spec" and the value "B1.Y_spec(*)".
                sCSS = VB.Left(sVar, lOpen - 1)
                sVar = sCSS & "(*)"
            End If

            ' only add each spec variable once
            If Not cCSSSpecVars.ContainsKey(sCSS) Then
                ' The first path seen for a key wins, and later indices of the same spec are
                ' dropped.
                cCSSSpecVars.Add(sCSS, sVar)
            End If

        Next

        ' Clears only the local copy of the reference; the caller's variable is not affected.
        oCSSVars = Nothing

    End Sub

End Class
