''' <summary>
''' Asks where the new step goes: Button is 0 to insert before [Step], 1 after it, 2 to cancel.
''' </summary>
Friend Class frmAddStep
    Inherits Form

    Private ReadOnly lblPrompt As New Label With {.Dock = DockStyle.Top, .Height = 32, .TextAlign = ContentAlignment.MiddleCenter}
    Private ReadOnly cmdOption() As Button = {New Button With {.Text = "Before", .Tag = 0}, New Button With {.Text = "After", .Tag = 1}, New Button With {.Text = "Cancel", .Tag = 2}}

    Public Button As Integer = 2
    Private mStep As Integer

    Public Property [Step]() As Integer
        Get
            [Step] = mStep
        End Get
        Set(ByVal Value As Integer)
            mStep = Value
            lblPrompt.Text = "Insert the new step before or after step " & Value & "?"
        End Set
    End Property

    Public Sub New()
        MyBase.New()
        Dim pnlButtons As New FlowLayoutPanel With {.Dock = DockStyle.Fill}
        For Each cmd As Button In cmdOption
            AddHandler cmd.Click, AddressOf cmdOption_Click
            pnlButtons.Controls.Add(cmd)
        Next
        Controls.AddRange({pnlButtons, lblPrompt})
        Text = "Add Step"
        Size = New Size(280, 110)
        CancelButton = cmdOption(2)
    End Sub

    Private Sub cmdOption_Click(ByVal sender As Object, ByVal e As EventArgs)
        Button = CInt(CType(sender, Control).Tag)
        DialogResult = DialogResult.OK
    End Sub

End Class
