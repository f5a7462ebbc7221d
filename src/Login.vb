''' <summary>
''' A dialog that copies the user name and password into shared fields and closes, either when OK is
''' clicked or when Enter is pressed in the password box. Cancel closes without writing, so the
''' fields keep their earlier values.
''' </summary>
Public Class Login
    Public Shared user As String
    Public Shared passwort As String

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        user = tfUser.Text
        passwort = tfPasswort.Text
        Me.Close()
    End Sub

    Private Sub Login_Load(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub tfPasswort_KeyDown(sender As Object, e As KeyEventArgs) Handles tfPasswort.KeyDown
        If e.KeyValue = Keys.Enter Then
            user = tfUser.Text
            passwort = tfPasswort.Text
            Me.Close()
        End If
    End Sub
End Class
