''' <summary>
''' Asks for the instrument's current password and the new one. OK turns both fields into numbers
''' (an empty field is 0) and closes with DialogResult.OK; Cancel closes with Cancel. The range of
''' the new password is checked by the caller.
''' </summary>
Public Class FPassword
    Public PasswordOld As Integer
    Public PasswordNew As Integer

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        PasswordOld = Val(txtPasswordOld.Text)
        PasswordNew = Val(txtPasswordNew.Text)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub
End Class
