''' <summary>
''' Centers the form on screen when it loads, and puts Label1's left edge back at 53 every time the
''' form is activated.
''' </summary>
Public Class Form23
    Private Sub Form23_Activated(sender As Object, e As EventArgs) Handles Me.Activated

        Label1.Left = 53

    End Sub

    Private Sub Form23_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.StartPosition = FormStartPosition.CenterScreen
    End Sub
End Class
