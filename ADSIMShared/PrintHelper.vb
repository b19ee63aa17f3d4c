Imports System.Drawing.Printing

''' <summary>
''' Prints a window as it is shown on screen.
''' </summary>
Public Class PrintHelper

    ''' <summary>
    ''' Copies the window from the screen into a bitmap and sends it to the default printer, scaled to the page.
    ''' </summary>
    Public Shared Sub PrintWindow(ByVal hWnd As Integer)
        Dim oWindow As Control = Control.FromHandle(New IntPtr(hWnd))
        Using oPicture As New Bitmap(oWindow.Width, oWindow.Height), oDocument As New PrintDocument
            Using oGraphics As Graphics = Graphics.FromImage(oPicture)
                oGraphics.CopyFromScreen(oWindow.PointToScreen(Point.Empty), Point.Empty, oPicture.Size)
            End Using
            AddHandler oDocument.PrintPage,
                Sub(sender As Object, e As PrintPageEventArgs)
                    Dim dScale As Double = Math.Min(1, Math.Min(e.MarginBounds.Width / oPicture.Width, e.MarginBounds.Height / oPicture.Height))
                    e.Graphics.DrawImage(oPicture, e.MarginBounds.Left, e.MarginBounds.Top, CInt(oPicture.Width * dScale), CInt(oPicture.Height * dScale))
                End Sub
            oDocument.Print()
        End Using
    End Sub

End Class
