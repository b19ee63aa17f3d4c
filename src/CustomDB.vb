''' <summary>
''' A Yes/No question box whose ShowDialog returns DialogResult.Yes or DialogResult.No.
''' </summary>
Friend Class CustomDB
    Inherits Form

    Public Sub New(ByVal Title As String, ByVal Message As String)
        MyBase.New()
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 32, .FlowDirection = FlowDirection.RightToLeft}
        Dim cmdNo As New Button With {.Text = "No", .DialogResult = DialogResult.No}
        Dim cmdYes As New Button With {.Text = "Yes", .DialogResult = DialogResult.Yes}
        pnlButtons.Controls.AddRange({cmdNo, cmdYes})
        Controls.AddRange({New Label With {.Text = Message, .Dock = DockStyle.Fill, .Padding = New Padding(8)}, pnlButtons})
        Text = Title
        Size = New Size(360, 180)
        StartPosition = FormStartPosition.CenterScreen
        AcceptButton = cmdYes
        CancelButton = cmdNo
        HelpButton = True
        MaximizeBox = False
        MinimizeBox = False
    End Sub

End Class
