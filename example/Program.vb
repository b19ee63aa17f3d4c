Option Strict Off

''' <summary>
''' The host's part: shows the Cycle Organizer on a flowsheet's organizer block, or runs the
''' script call that generates one cycle's task without a window.
''' Usage: Example FLOWSHEET | Example --generate N FLOWSHEET
''' </summary>
Module Program

    <STAThread>
    Sub Main(ByVal Args As String())
        If Args.Length = 3 AndAlso Args(0) = "--generate" Then
            Dim oApp As Host.Application = Host.Application.Open(Args(2))
            Call New SELROLOR.CycleOrganizer().AutoGenerateTask(CInt(Args(1)), OrganizerBlock(oApp))
            oApp.Save()
        ElseIf Args.Length = 1 Then
            Dim oApp As Host.Application = Host.Application.Open(Args(0))
            Dim oOrganizer As New SELROLOR.CycleOrganizer With {.Dock = DockStyle.Fill}
            Dim frmMain As New Form With {.Text = "Cycle Organizer - " & Args(0), .Size = New Drawing.Size(520, 460)}
            frmMain.Controls.Add(oOrganizer)
            AddHandler frmMain.Shown, Sub() oOrganizer.ControlContext = OrganizerBlock(oApp)
            AddHandler frmMain.FormClosing,
                Sub()
                    oOrganizer.ControlContext = Nothing
                    oApp.Save()
                End Sub
            Application.Run(frmMain)
        Else
            Console.Error.WriteLine("usage: Example FLOWSHEET | Example --generate N FLOWSHEET")
            Environment.Exit(2)
        End If
    End Sub

    ''' <summary>The flowsheet's block of type Cycle_Organizer.</summary>
    Function OrganizerBlock(ByVal oApp As Host.Application) As Object
        For Each oBlock As Object In oApp.Simulation.Flowsheet.Blocks
            If oBlock.TypeName = "Cycle_Organizer" Then Return oBlock
        Next
        Throw New ArgumentException("The flowsheet has no Cycle_Organizer block.")
    End Function

End Module
