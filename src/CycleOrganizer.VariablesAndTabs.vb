Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.IO
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Partial Public Class CycleOrganizer
  Inherits System.Windows.Forms.UserControl

#Region " Private Methods: Windows Control "

  ''' <summary>
  ''' Adding or removing a variable changes the cycle's structure, so every change marks the cycle
  ''' dirty as structural.
  ''' </summary>
  Private Sub HandleVariableMenuItem(ByVal strItem As String)

    '****************************************************
    ' Purpose: Generic handler for the Variable
    '          dropdown menus.
    '****************************************************
    Dim frmVars As frmList
    Dim vVars As Object
    Dim lIndex As Integer
    Dim bChanged As Boolean
    Dim oVar As Object
    Dim strList As String
    Dim oEnum As IEnumerator
    Dim lCount As Integer
    Dim lstRows As List(Of Integer)
    Dim oRow As UltraGridRow
    Dim oCell As UltraGridCell

    Select Case strItem

      Case "AddVariables"

        ' Add a manipulated variable to the list
        frmVars = New frmList

        With COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated

          If Not bIsCSS Then

            vVars = AMCurrentVars.SelectKeys("FIXED")
            For lIndex = LBound(vVars) To UBound(vVars)
              ' Only variables not already manipulated in this step are offered.
              If Not .Exists(vVars(lIndex)) Then frmVars.lstMain.Items.Add(vVars(lIndex))
            Next lIndex

            vVars = AMCurrentVars.SelectKeys("INITIAL")
            For lIndex = LBound(vVars) To UBound(vVars)
              If Not .Exists(vVars(lIndex)) Then frmVars.lstMain.Items.Add(vVars(lIndex))
            Next lIndex

          Else

            ' The dictionary keys are copied into an array so the same LBound/UBound loop works.
            ' An empty dictionary gives New Object(-1) {}, with UBound -1, so the loop adds
            ' nothing.
            vVars = New Object(cCSSSpecVars.Keys.Count - 1) {}
            oEnum = cCSSSpecVars.Keys.GetEnumerator
            lCount = 0
            Do While oEnum.MoveNext
              vVars(lCount) = oEnum.Current.ToString
              lCount = lCount + 1
            Loop

            For lIndex = LBound(vVars) To UBound(vVars)
              If Not .Exists(vVars(lIndex)) Then frmVars.lstMain.Items.Add(vVars(lIndex))
            Next lIndex

          End If

        End With

        frmVars.StartPosition = FormStartPosition.CenterScreen
        frmVars.ShowDialog()

        If frmVars.SelectionMade And frmVars.SelectedVariables <> "" Then

          bChanged = False
          vVars = Split(frmVars.SelectedVariables, "|")

          For lIndex = LBound(vVars) To UBound(vVars)

            With COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated

              If Not .Exists(vVars(lIndex)) Then

                ' The cycle is marked dirty as a structural change before the first new variable
                ' is added. A generated cycle task is deleted at that point.
                If Not bChanged Then CycleDirty(CurrentCycle, True)
                bChanged = True

                If Not bIsCSS Then

                  oVar = AMCurrentVars.Resolve(vVars(lIndex))
                  .Add(oVar.GetPath, oVar.Value("CurrentUnits"), oVar.Units("CurrentUnits"), oVar.Spec)
                  .Item(oVar.GetPath).BaseUOM = oVar.Units("BaseUnits")
                  .Item(oVar.GetPath).UOMMult = AMCurrentVars.GetUOMMultiplier(oVar.GetPath, oVar.Units("CurrentUnits"))
                  .Item(oVar.GetPath).UOMOffset = AMCurrentVars.GetUOMOffset(oVar.GetPath, oVar.Units("CurrentUnits"))

                Else

                  If oFlow.[Global].CSSModelSwitchOn.Value Then
                    ' Each "*" in the spec path becomes the step number, so step 3 resolves the
                    ' path with "3". With the switch off, step 1's variable is always used.
                    oVar = oFlow.Resolve(Replace(cCSSSpecVars(vVars(lIndex)), "*", CStr(CurrentStep)))
                  Else
                    oVar = oFlow.Resolve(Replace(cCSSSpecVars(vVars(lIndex)), "*", "1"))
                  End If

                  ' CSS variables are keyed by their spec name, while non-CSS variables are keyed
                  ' by their full path (GetPath).
                  .Add(vVars(lIndex), oVar.Value("CurrentUnits"), oVar.Units("CurrentUnits"), oVar.Spec)
                  .Item(vVars(lIndex)).BaseUOM = oVar.Units("BaseUnits")
                  .Item(vVars(lIndex)).UOMMult = GetUOMMultiplier(ControlContext, oVar.GetPath, oVar.Units("CurrentUnits"))
                  .Item(vVars(lIndex)).UOMOffset = GetUOMOffset(ControlContext, oVar.GetPath, oVar.Units("CurrentUnits"))

                End If

              End If

            End With

          Next lIndex

          oVar = Nothing

          If bChanged Then BuildManipulated(CurrentStep, CurrentCycle)
          ' The cycle is already dirty here, so this second call only re-commits the CSS values
          ' when the model is CSS.
          CycleDirty(CurrentCycle, True)

        End If

        frmVars.Close()
        frmVars = Nothing

      Case "DeleteVariables"

        ' Delete a manipulated variable
        With grdManip

          If .Selected.Rows.Count > 0 Or .Selected.Cells.Count > 0 Then

            strList = ""
            lstRows = New List(Of Integer)

            ' Selected whole rows take priority; selected cells are only used when no row is
            ' selected.
            If .Selected.Rows.Count > 0 Then

              For Each oRow In .Selected.Rows
                ' The grid row index is used directly as the Manipulated collection index. Row 0
                ' is never offered for deletion.
                If oRow.Index > 0 Then
                  lstRows.Insert(0, oRow.Index)
                  strList = strList & "    " & COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated.Item(oRow.Index).VarPath & vbCrLf
                End If
              Next oRow

            Else

              For Each oCell In .Selected.Cells
                ' Each row is listed once, however many of its cells are selected.
                If oCell.Row.Index > 0 And Not lstRows.Contains(oCell.Row.Index) Then
                  lstRows.Insert(0, oCell.Row.Index)
                  strList = strList & "    " & COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated.Item(oCell.Row.Index).VarPath & vbCrLf
                End If
              Next oCell

            End If

            ' When only row 0 was selected the list is empty, so the method leaves without asking.
            If String.IsNullOrEmpty(strList) Then Exit Sub

            If MsgBox("Do you wish to remove the following" & vbCrLf & "manipulated variables:" & vbCrLf & strList & "from step " & CStr(CurrentStep) & "?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2, "Delete Manipulated Variables") = MsgBoxResult.Yes Then

              CycleDirty(CurrentCycle, True)

              ' Inserting each index at the front reverses the selection order. If the rows arrive
              ' top to bottom, removal runs from the highest index down, so indices still waiting
              ' in the list keep pointing at the same variables.
              For Each lRow As Integer In lstRows
                COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated.Remove(lRow)
              Next lRow

              BuildManipulated(CurrentStep, CurrentCycle)
              ' As after adding, this call only re-commits CSS values, because the cycle was
              ' marked dirty before the removal.
              CycleDirty(CurrentCycle, True)

            End If

          End If

        End With

    End Select

  End Sub

  ''' <summary>
  ''' The menu item's Tag selects the action. Only "AddVariables" and "DeleteVariables" do anything.
  ''' </summary>
  Private Sub mnuVarItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAddVariables.Click, mnuDeleteVariables.Click, mnuAddVar.Click, mnuDeleteVar.Click

    '****************************************************
    ' Purpose: Handles all events from the variable
    '          drop down menus.
    '****************************************************
    Dim tsiItem As ToolStripMenuItem

    tsiItem = CType(sender, ToolStripMenuItem)

    HandleVariableMenuItem(CType(tsiItem.Tag, String))

  End Sub

  ''' <summary>
  ''' Copies the selected variables of the current step to cManipClipboard, keyed by path.
  ''' </summary>
  Private Sub mnuCopyVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuCopyVar.Click

    With COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated
      cManipClipboard.Clear()
      ' As for deleting, selected rows win over selected cells and row 0 holds the headers.
      If grdManip.Selected.Rows.Count > 0 Then
        For Each oRow As UltraGridRow In grdManip.Selected.Rows
          If oRow.Index > 0 Then cManipClipboard(.Item(oRow.Index).VarPath) = .Item(oRow.Index)
        Next oRow
      Else
        For Each oCell As UltraGridCell In grdManip.Selected.Cells
          If oCell.Row.Index > 0 Then cManipClipboard(.Item(oCell.Row.Index).VarPath) = .Item(oCell.Row.Index)
        Next oCell
      End If
    End With

  End Sub

  ''' <summary>
  ''' Adds a copy of each clipboard variable that the current step does not manipulate yet.
  ''' </summary>
  Private Sub mnuPasteVar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPasteVar.Click

    Dim bChanged As Boolean = False

    For Each oManip As ManipVar In cManipClipboard.Values
      With COData.Cycles(CurrentCycle).Steps(CurrentStep).Manipulated
        If Not .Exists(oManip.VarPath) Then
          If Not bChanged Then CycleDirty(CurrentCycle, True)
          bChanged = True
          .AddCopy(oManip)
        End If
      End With
    Next oManip

    If bChanged Then BuildManipulated(CurrentStep, CurrentCycle)

  End Sub

  Private Sub mnuPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPrintVar.Click, mnuInteractionsPrint.Click
    PrintView()
  End Sub

  Private Sub PrintView()

    '****************************************************
    ' Purpose: Tidies a print of the lot.
    '****************************************************

    Try

      ' Set the cursor to busy...
      Me.Cursor = Cursors.WaitCursor
      ' Switch on the progress animation...
      tmrProgress.Enabled = True
      ' Lets the wait cursor and the first animation frame paint before the print call runs.
      System.Windows.Forms.Application.DoEvents()

      ' Run the window printing
      ADSIMShared.PrintHelper.PrintWindow(Me.Handle.ToInt32)

      ' Finished print routine
      tmrProgress.Enabled = False
      ' Restores the steady light once the animation timer is stopped.
      stbMain_Status.Image = imgProgress.Images("LightOn")
      Me.Cursor = Cursors.Default
      System.Windows.Forms.Application.DoEvents()

    Catch ex As Exception

      ADSIMShared.General.DisplayError("PrintReport")

      tmrProgress.Enabled = False
      stbMain_Status.Image = imgProgress.Images("LightOn")
      Me.Cursor = Cursors.Default

    End Try

  End Sub

  Private Sub tmrProgress_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tmrProgress.Tick

    '********************************************************************************************
    ' Purpose: Allows navigation of the image list to create the flashing animation for the
    '          Run Progress Indicator (the traffic light icon on the right of the Status Bar).
    '*******************************************************************************************
    Static iIndex As Short

    ' Frames run 1 to 8 and then wrap, so image 0 is never shown. After frame 8 the counter
    ' reaches 9, and the next tick resets it to 1.
    If iIndex = 0 Or iIndex > 8 Then iIndex = 1
    stbMain_Status.Image = imgProgress.Images(CInt(iIndex))
    iIndex = CShort(iIndex + 1)

  End Sub

  Private Sub stbMain_Active_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles stbMain_Active.DoubleClick

    '********************************************************************************************
    ' Purpose: Handles a double-click of the cycle generation status label at the bottom right
    '          of the CO. This button doubles up as a Generate/Activate button.
    '
    ' The Tag of stbMain_Active is checked, because the double-click procedure
    ' was able to fire off the "active flashing cycle button"
    '*******************************************************************************************

    If stbMain_Active.Tag = "Active" Then

      ' Is the cycle in a generate state?
      ' Yes - Generate the cycle...
      If stbMain_Active.Text Like "generate*" Then
        ' Option Compare Text makes Like case-insensitive, so "Generate Cycle", set by CycleDirty,
        ' matches "generate*".
        tbrMain_ButtonMenuClick(MIGenerate, New EventArgs)

        ' Alternatively, is the cycle in an activate state?
        ' Yes - Activate the cycle..
      ElseIf stbMain_Active.Text Like "*active" Then
        ' Matches any text ending in "active", ignoring case.
        tbrMain_ButtonMenuClick(MIActivate, New EventArgs)

      End If

    End If

  End Sub

  Private Sub PrepareCycleTabs(ByVal NumCycles As Integer, ByVal ActiveCycle As Integer)

    Dim lIndex As Integer

    Try

      ' Initialisation has begun...
      bInitialise = False

      ' Sort out the number of tabs
      If tbsCycles.TabPages.Count > NumCycles Then

        ' Remove the extra ones
        For lIndex = tbsCycles.TabPages.Count - 1 To NumCycles Step -1

          ' Removing from the last page down keeps the lower indices valid while pages are
          ' removed.
          tbsCycles.TabPages.RemoveAt(lIndex)

        Next lIndex

      ElseIf tbsCycles.TabPages.Count < NumCycles Then

        ' Add some more
        For lIndex = tbsCycles.TabPages.Count + 1 To NumCycles

          tbsCycles.TabPages.Add("Cycle " & CStr(lIndex), "Cycle " & CStr(lIndex))

        Next lIndex

      End If

      ' Initialisation is completed...
      bInitialise = True

      ' Now make each tab have the right text...
      For lIndex = 1 To tbsCycles.TabPages.Count

        ' Tab pages are 0-based while Cycles is 1-based, so page lIndex - 1 shows cycle lIndex.
        tbsCycles.TabPages(lIndex - 1).ToolTipText = COData.Cycles.Item(lIndex).Description

      Next lIndex

      ' Work out current tab
      If ActiveCycle < COData.Cycles.Count Then
        ' Existing cycle
      Else
        ' Newly created cycle
        tbsCycles.SelectedIndex = COData.Cycles.Count - 1
      End If

      ' bCycleUpdate is True only for the duration of DisplayCycle.
      bCycleUpdate = True
      DisplayCycle(CurrentCycle, CurrentStep)
      bCycleUpdate = False

    Catch ex As Exception

      ADSIMShared.General.DisplayError("PrepareCycleTabs")

    End Try

  End Sub

  Private Sub PrepareStepTabs(ByVal ActiveCycle As Integer, ByVal ActiveStep As Integer)

    Dim lIndex As Integer

    Try

      ' LINE INSERTED AS PART OF CHANGE TO FIX DEFECT #658
      bInitialise = False

      ' Sort out the number of tabs
      If tbsSteps.TabPages.Count > COData.Cycles(ActiveCycle).Steps.Count Then

        ' Remove the extra ones
        For lIndex = tbsSteps.TabPages.Count - 1 To COData.Cycles(ActiveCycle).Steps.Count Step -1

          ' Pages are removed from the end so the earlier step tabs keep their positions.
          tbsSteps.TabPages.RemoveAt(lIndex)

        Next lIndex

      ElseIf tbsSteps.TabPages.Count < COData.Cycles(ActiveCycle).Steps.Count Then

        ' Add some more
        For lIndex = tbsSteps.TabPages.Count + 1 To COData.Cycles(ActiveCycle).Steps.Count

          tbsSteps.TabPages.Add("Step " & CStr(lIndex), "Step " & CStr(lIndex))

        Next lIndex

      End If

      ' LINE INSERTED AS PART OF CHANGE TO FIX DEFECT #658
      bInitialise = True

      ' Now make each TabPage have the right text...
      For lIndex = 1 To tbsSteps.TabPages.Count

        ' Step tabs follow the same mapping: page lIndex - 1 shows step lIndex.
        tbsSteps.TabPages(lIndex - 1).ToolTipText = COData.Cycles(ActiveCycle).Steps.Item(lIndex).Description

      Next lIndex

      ' Work out current tab
      If ActiveStep > COData.Cycles(CurrentCycle).Steps.Count Then tbsSteps.SelectedIndex = COData.Cycles(CurrentCycle).Steps.Count - 1

      ' bStepUpdate is True only for the duration of DisplayStep.
      bStepUpdate = True
      DisplayStep(CurrentStep, CurrentCycle)
      bStepUpdate = False

    Catch ex As Exception

      ADSIMShared.General.DisplayError("PrepareStepTabs")

    End Try

  End Sub

  ''' <summary>
  ''' The ByRef parameter has the same name as the lSigFig field, so the field changes only when it
  ''' is the argument passed in.
  ''' </summary>
  Private Sub GetSigFigValueFromRegistry(ByRef lSigFig As Integer)

    '***********************************************************************
    ' Purpose: Sets the number of significant figures to display values in
    ' Tables VB and DB
    '***********************************************************************

    Dim SigFigPreferenceKey As RegistryKey
    SigFigPreferenceKey = Registry.CurrentUser.OpenSubKey("Software\AspenTech\AMSystem\21.0\Settings\Preferences", False)
    If SigFigPreferenceKey IsNot Nothing Then
      lSigFig = CInt(SigFigPreferenceKey.GetValue("SigFig"))
      SigFigPreferenceKey.Close()
    Else
      ' -999999 marks that the preferences key is missing. A missing SigFig value under an
      ' existing key gives 0 instead, because CInt(Nothing) is 0.
      lSigFig = -999999
    End If

  End Sub

  ''' <summary>
  ''' Cycle numbers outside 1..Count are ignored. For CSS models the values are committed on every
  ''' call. Task deletion or storing happens only on the first call while the cycle is clean.
  ''' </summary>
  Private Sub CycleDirty(ByVal CycleNum As Integer, ByVal NewStructure As Boolean)

    Try

      ' Sanity...
      If CycleNum < 1 Or CycleNum > COData.Cycles.Count Then Exit Sub

      ' Is it a CSS model, then first store SS values...
      If bIsCSS Then COData.CommitCSS(CycleNum, oCSSInfo, ControlContext, cCSSSpecVars)

      ' If not already dirty...then...
      If Not COData.Cycles(CycleNum).bDirty Then

        COData.Cycles(CycleNum).bDirty = True
        ' A structural change to a generated cycle deletes its task and puts the status label back
        ' into its Generate state.
        If (NewStructure And COData.Cycles(CycleNum).TaskControls.Generated) Then

          ' The cycle has been marked as generated, but then changed in such a way
          ' to make the user have to regenerate. If so...
          stbMain_Status.Text = "Deleting Cycle " & CycleNum & " Task"
          tmrProgress.Enabled = True
          System.Windows.Forms.Application.DoEvents()
          ' The progress animation and DoEvents above let the status text show before the deletion
          ' runs.
          KillCycleTask(CycleNum)
          oApp.Msg(" ")
          oApp.Msg("Cyclic task has been deleted owing to structural changes.")
          oApp.Msg("Please re-generate the cyclic task.")
          tmrProgress.Enabled = False
          stbMain_Status.Image = imgProgress.Images("LightOn")
          stbMain_Status.Text = "Ready"
          System.Windows.Forms.Application.DoEvents()
          stbMain_Active.Image = imgProgress.Images("LeafBad")
          MIActivate.Text = "Activate Cycle"
          mnuActivate.Text = "Activate Cycle"
          stbMain_Active.Text = "Generate Cycle"
          ' Activation stays disabled until the cycle is generated again.
          MIActivate.Enabled = False
          mnuActivate.Enabled = False

        Else

          ' Save the cycle to the memory
          COData.StoreData(ControlContext)
          ' Lets the UI repaint after the cycle data is stored.
          System.Windows.Forms.Application.DoEvents()

        End If

      End If

    Catch ex As Exception

      ADSIMShared.General.DisplayError("CycleDirty")

    End Try

  End Sub

#End Region

End Class
