''' <summary>
''' The sign-in dialog that CallObject shows and CallForm returns.
''' </summary>
Public Class ADLogin
    Inherits Form

    ''' <summary>
    ''' The user id box starts from whatever the shared sUserId holds when the form is built.
    ''' </summary>
    Friend txtUserId As New TextBox With {.Left = 90, .Top = 10, .Width = 180, .Text = sUserId}
    Friend txtPassword As New TextBox With {.Left = 90, .Top = 40, .Width = 180, .PasswordChar = "*"c}
    ''' <summary>
    ''' The save box shows only when Slogin_savepwd is 1, the same switch that makes the constructor
    ''' reload saved values.
    ''' </summary>
    Friend chkSavePwd As New CheckBox With {.Left = 90, .Top = 70, .Width = 180, .Text = "Save password", .Visible = Slogin_savepwd = 1}
    Friend lblMsg As New Label With {.Left = 10, .Top = 100, .Width = 260}
    Friend WithEvents btnOK As New Button With {.Left = 90, .Top = 130, .Text = "OK"}
    Friend btnCancel As New Button With {.Left = 180, .Top = 130, .Text = "Cancel", .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Sign in"
        ClientSize = New Drawing.Size(290, 170)
        Controls.AddRange({New Label With {.Left = 10, .Top = 13, .Text = "User id"}, txtUserId,
                           New Label With {.Left = 10, .Top = 43, .Text = "Password"}, txtPassword, chkSavePwd, lblMsg, btnOK, btnCancel})
        ' Enter clicks OK, and Escape clicks Cancel, whose DialogResult closes the dialog.
        AcceptButton = btnOK
        CancelButton = btnCancel
        If Slogin_savepwd = 1 Then
            txtUserId.Text = GetSetting("MODADLOGIN", "Login", "UserId", sUserId)
            txtPassword.Text = GetSetting("MODADLOGIN", "Login", "Password", "")
        End If
    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        Dim oCount As Object = 1
        ' A password equal to sSuperUserpwd skips the query and counts as one match.
        If txtPassword.Text <> sSuperUserpwd Then
            oCount = GetItem(dsnCompType, dsnCompStr, "select count(*) from aduser where userid = ? and pwd = ?", txtUserId.Text, txtPassword.Text)
        End If
        ' Every attempt is logged before its outcome is acted on, including failed ones.
        WriteLoginLog(txtUserId.Text, oCount > 0)
        If oCount > 0 Then
            ' The success is recorded in module state shared with the rest of the sign-in.
            sUserId = txtUserId.Text
            sLoginOk = True
            If chkSavePwd.Checked Then
                SaveSetting("MODADLOGIN", "Login", "UserId", sUserId)
                SaveSetting("MODADLOGIN", "Login", "Password", txtPassword.Text)
            End If
            ' Setting DialogResult closes the modal dialog; after a failure it stays open for
            ' another try.
            DialogResult = DialogResult.OK
        Else
            lblMsg.Text = If(oCount Is Nothing, sErrMsg, "Invalid user id or password")
        End If
    End Sub
End Class
