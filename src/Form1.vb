''' <summary>
''' Clicking Button1 hands control to Module1.Main on the form's UI thread.
''' </summary>
Public Class Form1
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Module1.Main()
    End Sub
End Class
