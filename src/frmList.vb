''' <summary>
''' Lets the user pick one or more variables from lstMain.
''' </summary>
Friend Class frmList
    Inherits Form

    Friend WithEvents lstMain As New ListBox With {.Dock = DockStyle.Fill, .SelectionMode = SelectionMode.MultiExtended, .Sorted = True}
    Friend WithEvents cmdOK As New Button With {.Text = "OK", .Dock = DockStyle.Right}
    Friend WithEvents cmdCancel As New Button With {.Text = "Cancel", .Dock = DockStyle.Right}

    ''' <summary>True when the user closed the list with OK.</summary>
    Public SelectionMade As Boolean
    ''' <summary>The chosen paths joined by "|".</summary>
    Public SelectedVariables As String = ""

    Public Sub New()
        MyBase.New()
        Dim pnlButtons As New Panel With {.Dock = DockStyle.Bottom, .Height = 28}
        pnlButtons.Controls.AddRange({cmdOK, cmdCancel})
        Controls.AddRange({lstMain, pnlButtons})
        Text = "Select Variables"
        Size = New Size(360, 420)
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click, lstMain.DoubleClick
        SelectedVariables = String.Join("|", lstMain.SelectedItems.Cast(Of Object))
        SelectionMade = True
        DialogResult = DialogResult.OK
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdCancel.Click
        SelectionMade = False
        DialogResult = DialogResult.Cancel
    End Sub

End Class
