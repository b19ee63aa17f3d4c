Option Strict Off

Imports System.Reflection

''' <summary>
''' A copy of a sample flowsheet with the control shown on its organizer block, as the example
''' joins them. Dialogs the control raises are answered from Dialogs; what the host prints is kept
''' in Output. Disposing closes without storing and fails on a dialog nobody expected.
''' </summary>
Friend Class Session
    Implements IDisposable

    Public ReadOnly FilePath As String
    Public App As Host.Application
    Public Block As Object
    Public Organizer As SELROLOR.CycleOrganizer
    Public Window As Form
    Private ReadOnly mOutput As New IO.StringWriter
    Private ReadOnly mConsole As IO.TextWriter = Console.Out

    Public Sub New(ByVal Sample As String, Optional ByVal Edit As Func(Of String, String) = Nothing, Optional ByVal BlockPath As String = "CO")
        FilePath = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".flowsheet")
        Dim sText As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Sample))
        IO.File.WriteAllText(FilePath, If(Edit Is Nothing, sText, Edit(sText)))
        Console.SetOut(mOutput)
        Dialogs.Start()
        Show(BlockPath)
    End Sub

    ''' <summary>Opens the file and shows the control on the block, as the example does.</summary>
    Public Sub Show(Optional ByVal BlockPath As String = "CO")
        App = Host.Application.Open(FilePath)
        Block = App.Simulation.Flowsheet.Resolve(BlockPath)
        Organizer = New SELROLOR.CycleOrganizer With {.Dock = DockStyle.Fill}
        Window = New Form With {.Size = New Drawing.Size(520, 460)}
        Window.Controls.Add(Organizer)
        Window.Show()
        Organizer.ControlContext = Block
        Pump()
    End Sub

    ''' <summary>Closes as the example does: the control's store prompt, then the file is saved.</summary>
    Public Sub Close()
        If Organizer.ControlContext IsNot Nothing Then Organizer.ControlContext = Nothing
        App.Save()
        Window.Dispose()
    End Sub

    ''' <summary>The control's cycle data.</summary>
    Public ReadOnly Property Data() As SELROLOR.CycleData
        Get
            Return GetType(SELROLOR.CycleOrganizer).GetField("COData", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Organizer)
        End Get
    End Property

    ''' <summary>What the host printed: messages and help requests.</summary>
    Public ReadOnly Property Output() As String
        Get
            Return mOutput.ToString()
        End Get
    End Property

    Public ReadOnly Property Flowsheet() As Object
        Get
            Return App.Simulation.Flowsheet
        End Get
    End Property

    ''' <summary>The text of task Name in the flowsheet, Nothing when there is none.</summary>
    Public Function TaskText(ByVal Name As String) As String
        For Each oTask As Object In Flowsheet.Tasks
            If oTask.Name = Name Then Return oTask.Text
        Next
        Return Nothing
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim sUnexpected As String
        Try
            If Not Window.IsDisposed Then
                Dialogs.Answer("No")
                Close()
            End If
        Finally
            sUnexpected = String.Join(vbNewLine, Dialogs.Unexpected)
            Dialogs.Stop()
            Console.SetOut(mConsole)
            IO.File.Delete(FilePath)
        End Try
        Assert.True(sUnexpected = "", "Unexpected dialogs: " & sUnexpected)
    End Sub

End Class

''' <summary>
''' Acts as the user: keys, focus changes, clicks and double-clicks through the controls' own
''' event raisers.
''' </summary>
Friend Module User

    Public Sub Raise(ByVal Target As Object, ByVal Name As String, ByVal Args As EventArgs)
        Dim oType As Type = Target.GetType()
        Dim oMethod As MethodInfo = Nothing
        Do While oMethod Is Nothing
            oMethod = oType.GetMethod("On" & Name, BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.DeclaredOnly)
            oType = oType.BaseType
        Loop
        oMethod.Invoke(Target, {Args})
        Pump()
    End Sub

    ''' <summary>Clicks a check box or label, as the mouse does.</summary>
    Public Sub Click(ByVal Target As Control)
        Raise(Target, "Click", EventArgs.Empty)
    End Sub

    ''' <summary>Types Text into the box and presses Enter.</summary>
    Public Sub Enter(ByVal Box As Control, ByVal Text As String)
        Box.Text = Text
        Raise(Box, "KeyPress", New KeyPressEventArgs(ChrW(Keys.Return)))
    End Sub

    Public Sub Escape(ByVal Box As Control)
        Raise(Box, "KeyPress", New KeyPressEventArgs(ChrW(Keys.Escape)))
    End Sub

    Public Sub Pump()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>Types Text into a grid cell and commits it.</summary>
    Public Sub TypeCell(ByVal Grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String)
        Dim dgv As DataGridView = Grid.Inner
        dgv.CurrentCell = dgv(Col, Row)
        dgv.BeginEdit(True)
        dgv.EditingControl.Text = Text
        dgv.EndEdit()
        Pump()
    End Sub

    ''' <summary>Picks the item Text from a grid cell's list.</summary>
    Public Sub PickCell(ByVal Grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal Row As Integer, ByVal Col As Integer, ByVal Text As String)
        Dim dgv As DataGridView = Grid.Inner
        dgv.CurrentCell = dgv(Col, Row)
        dgv.BeginEdit(True)
        Dim oList As ComboBox = dgv.EditingControl
        oList.DroppedDown = True
        oList.SelectedIndex = oList.FindStringExact(Text)
        oList.DroppedDown = False
        If Not Grid.IsDisposed AndAlso dgv.IsCurrentCellInEditMode Then dgv.EndEdit()
        Pump()
    End Sub

    ''' <summary>Presses and releases a mouse button (1 left, 2 right) on the grid at a cell.</summary>
    Public Sub ClickCell(ByVal Grid As Infragistics.Win.UltraWinGrid.UltraGrid, ByVal Row As Integer, ByVal Col As Integer, Optional ByVal Button As Integer = 1, Optional ByVal Twice As Boolean = False)
        Dim dgv As DataGridView = Grid.Inner
        Dim oCell As Drawing.Rectangle = dgv.GetCellDisplayRectangle(Col, Row, False)
        Dim lPoint As New IntPtr(((oCell.Y + oCell.Height \ 2) << 16) Or (oCell.X + oCell.Width \ 2))
        Dim oWndProc As MethodInfo = GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance)
        Dim iDown As Integer = If(Button = 1, &H201, &H204)
        For Each iMessage As Integer In If(Twice, {iDown, iDown + 1, iDown + 2, iDown + 1}, {iDown, iDown + 1})
            oWndProc.Invoke(dgv, {Message.Create(dgv.Handle, iMessage, New IntPtr(If(iMessage = iDown + 1, 0, Button)), lPoint)})
        Next
        Pump()
    End Sub

    ''' <summary>
    ''' Clicks the menu item that opens the variable list, picks Paths there and returns what the
    ''' list offered.
    ''' </summary>
    Public Function AddVariables(ByVal Menu As ToolStripItem, ParamArray Paths() As String) As List(Of String)
        Dim oOffered As List(Of String) = Nothing
        Dialogs.Answer(Sub(f)
                           Dim oList As SELROLOR.frmList = f
                           oOffered = oList.lstMain.Items.Cast(Of String).ToList()
                           For Each sPath As String In Paths
                               oList.lstMain.SelectedItems.Add(sPath)
                           Next
                           oList.cmdOK.PerformClick()
                       End Sub)
        Menu.PerformClick()
        Return oOffered
    End Function

End Module

''' <summary>
''' Answers modal dialogs in turn: a button text (e.g. "Yes", "No", "OK") or an action on the
''' form. Every dialog's text is kept in Seen; a dialog nobody answered is closed with its last
''' button and noted in Unexpected.
''' </summary>
Friend Module Dialogs

    Private ReadOnly mAnswers As New Queue(Of Object)
    Public ReadOnly Seen As New List(Of String)
    Public ReadOnly Unexpected As New List(Of String)
    Private WithEvents mPoll As Timer
    Private ReadOnly mDone As New HashSet(Of Form)

    ''' <summary>Starts answering on this thread; answers given before are kept.</summary>
    Public Sub Start()
        mPoll = New Timer With {.Interval = 50}
        mPoll.Start()
    End Sub

    Public Sub [Stop]()
        mPoll.Dispose()
        mAnswers.Clear()
        Seen.Clear()
        Unexpected.Clear()
        mDone.Clear()
    End Sub

    Public Sub Answer(ParamArray Answers() As Object)
        For Each oAnswer As Object In Answers
            mAnswers.Enqueue(oAnswer)
        Next
    End Sub

    Public Sub Answer(ByVal Action As Action(Of Form))
        mAnswers.Enqueue(Action)
    End Sub

    ''' <summary>True when a dialog containing Text was shown.</summary>
    Public Function Shown(ByVal Text As String) As Boolean
        Return Seen.Exists(Function(s) s.Contains(Text))
    End Function

    Private Sub mPoll_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles mPoll.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If oForm.Modal And oForm.Visible And Not mDone.Contains(oForm) Then
                mDone.Add(oForm)
                Dim fText As FieldInfo = oForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                Dim sText As String = oForm.Text & ": " & If(fText Is Nothing, String.Join(" ", oForm.Controls.Cast(Of Control).Select(Function(c) c.Text)), CStr(fText.GetValue(oForm)))
                Seen.Add(sText)
                Try
                    If mAnswers.Count = 0 Then
                        Unexpected.Add(sText)
                        Click(oForm, Nothing)
                    ElseIf TypeOf mAnswers.Peek() Is String Then
                        Click(oForm, mAnswers.Dequeue())
                    Else
                        CType(mAnswers.Dequeue(), Action(Of Form))(oForm)
                    End If
                Catch ex As Exception
                    Unexpected.Add(ex.ToString())
                    oForm.Close()
                End Try
            End If
        Next
    End Sub

    ''' <summary>Clicks the button of that text anywhere on the form, or its last button.</summary>
    Public Sub Click(ByVal oForm As Form, ByVal sButton As String)
        Dim oButtons As New List(Of Button)
        Dim oStack As New Stack(Of Control)(oForm.Controls.Cast(Of Control))
        Do While oStack.Count > 0
            Dim oControl As Control = oStack.Pop()
            If TypeOf oControl Is Button Then oButtons.Add(oControl)
            For Each oChild As Control In oControl.Controls
                oStack.Push(oChild)
            Next
        Loop
        Dim oButton As Button = oButtons.Find(Function(b) b.Text.Replace("&", "") = sButton)
        If oButton Is Nothing Then oButton = oButtons.Last()
        oButton.PerformClick()
    End Sub

End Module
