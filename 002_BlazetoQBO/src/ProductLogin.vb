Imports APIHelper.CheckinModule
Imports APIHelper.CheckinClass
Imports ACSIEncryption

Public Class ProductLogin
    Friend Sub LoadProductLogin()
        Me.Text = Application.ProductName & " Login"
        btnLogin.Enabled = False

    End Sub

    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Dim password As String = ""
        Dim isProductiuon As Boolean = True
        Dim easyPassword As String
        Dim tripleDes As New Simple3Des("76")
        Try
            Me.Text = My.Application.Info.Title & " Login"
            ' The encrypted form is what gets sent and later stored, so the plain text is never
            ' saved.
            easyPassword = tripleDes.EncryptData(txtPassword.Text)

            password = easyPassword
            Try
                Dim response As ACSILoginResponse

                response = ACSIProductLogin(txtUserName.Text.Trim, password, "76", isProductiuon, AppMethodHelper.isTestWebAPI, "https://www.vendor.example")

                ' A nonzero code leaves the dialog open for a retry and shows the code and
                ' message.
                If response.Code = 0 Then
                    My.Settings.ACSIUserName = txtUserName.Text.Trim
                    My.Settings.ACSIEncryptedPassword = password

                    My.Settings.Save()
                    Me.DialogResult = DialogResult.OK
                    Me.Close()
                Else
                    MessageBox.Show("Login failed: " & vbLf & vbLf &
                                                    "Code: " & response.Code.ToString & vbLf & vbLf &
                                                    "Message: " & response.Message, "Login Failed", MessageBoxButtons.OK)
                End If


            Catch ex As Exception
                MessageBox.Show("Login failed: " & vbLf & vbLf & ex.Message)
                password = ""
            End Try
        Catch ex As Exception
            MessageBox.Show("Password encryption failed: " & vbLf & vbLf & ex.Message)
            password = ""
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub txtUserName_TextChanged(sender As Object, e As EventArgs) Handles txtUserName.TextChanged, txtPassword.TextChanged
        ' Spaces alone in the user name do not count, but a password made only of spaces does.
        If String.IsNullOrEmpty(txtUserName.Text.Trim()) Or String.IsNullOrEmpty(txtPassword.Text) Then
            btnLogin.Enabled = False

        Else
            btnLogin.Enabled = True
        End If
    End Sub
End Class
