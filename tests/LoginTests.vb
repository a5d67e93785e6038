''' <summary>
''' Tests the sign-in end to end against a PostgreSQL database over ODBC, with a tester/secret user
''' seeded by the constructor. Run drives each modal dialog, Login wraps Run around CallObject, and
''' Fill types credentials and clicks OK. Each test checks the returned tag, the dialog message or
''' the last login log line.
''' </summary>
Public Class LoginTests
    Const CONSTR As String = "Driver={PostgreSQL Unicode};Server=localhost;Database=adlogin;Uid=postgres;Pwd=postgres"
    Const TAG As String = "<CONN>adlogin</CONN><CTYPE>System.Data.Odbc</CTYPE><CSTR>" & CONSTR & "</CSTR>"

    Public Sub New()
        ' With on conflict do nothing, each test instance can seed the user again without failing.
        GetItem("System.Data.Odbc", CONSTR, "insert into aduser values (?, ?) on conflict do nothing", "tester", "secret")
    End Sub

    ' Runs show while a Timer hands the open dialog to act, then cancels it.
    Private Function Run(ByVal show As Func(Of Object), ByVal act As Action(Of ADLogin)) As Object
        Dim bDone As Boolean = False
        Dim oTimer As New Timer With {.Interval = 300}
        ' The first tick runs act on the open form. The next tick clicks its cancel button, so a
        ' dialog left open after a failed sign-in still closes and show returns.
        AddHandler oTimer.Tick, Sub() If bDone Then Application.OpenForms(0).CancelButton.PerformClick() Else bDone = True : act(Application.OpenForms(0))
        oTimer.Start()
        Run = show()
        oTimer.Stop()
    End Function

    Private Function Login(ByVal sTag As String, ByVal act As Action(Of ADLogin)) As String
        Return Run(Function() New MAINCLASS().CallObject(sTag), act)
    End Function

    ' Signs in as tester and gives the dialog's message.
    Private Function Fill(ByVal f As ADLogin, ByVal sPwd As String, Optional ByVal bSave As Boolean = False) As String
        f.txtUserId.Text = "tester"
        f.txtPassword.Text = sPwd
        f.chkSavePwd.Checked = bSave
        f.btnOK.PerformClick()
        Return f.lblMsg.Text
    End Function

    <Fact>
    Public Sub AddMyValuesAdds()
        Assert.Equal(5.0, New MAINCLASS().AddMyValues(2, 3))
    End Sub

    <Theory>
    <InlineData(TAG, Nothing)>
    <InlineData("<CONN>adlogin</CONN><CTYPE>System.Data.Odbc</CTYPE>", CONSTR)>
    Public Sub RightPasswordSignsInAndHandsBackTheConnection(ByVal sTag As String, ByVal sHostConStr As String)
        ' Both rows expect the full TAG back, so the second row, whose tag has no CSTR, must take
        ' its connection string from Set_constring.
        MAINCLASS.Set_constring = sHostConStr
        Dim sResult = Login(sTag, Sub(f) Fill(f, "secret"))
        MAINCLASS.Set_constring = Nothing
        Assert.Equal(TAG & "<UID>tester</UID><RESULT>1</RESULT>", sResult)
        Assert.EndsWith(" tester OK", IO.File.ReadAllLines(CurDir() & "\logs\login.log").Last)
    End Sub

    <Theory>
    <InlineData("wrong", "adlogin", "Invalid user id or password")>
    <InlineData("secret", "nosuchdb", "nosuchdb")>
    Public Sub FailedSignInShowsWhyAndCancelGivesResult0(ByVal sPwd As String, ByVal sDb As String, ByVal sWhy As String)
        Dim sMsg As String = ""
        ' Replace rewrites only Database=adlogin. With nosuchdb, for example, the query fails and
        ' the message must contain nosuchdb; the later cancel then gives RESULT 0.
        Assert.EndsWith("<RESULT>0</RESULT>", Login(TAG.Replace("=adlogin", "=" & sDb), Sub(f) sMsg = Fill(f, sPwd)))
        Assert.Contains(sWhy, sMsg)
        Assert.EndsWith(" tester failed", IO.File.ReadAllLines(CurDir() & "\logs\login.log").Last)
    End Sub

    <Fact>
    Public Sub SavedPasswordFillsTheNextDialogOnlyWithLoginSavepwd1()
        Dim sSaved As String = "", sUnsaved As String = ""
        GetItem("System.Data.Odbc", CONSTR, "update adsetup set login_savepwd = ?", 1)
        Login(TAG, Sub(f) Fill(f, "secret", True))
        Login(TAG, Sub(f) sSaved = f.txtPassword.Text)
        ' With the setting at 0, the next dialog's password box must start empty.
        GetItem("System.Data.Odbc", CONSTR, "update adsetup set login_savepwd = ?", 0)
        Login(TAG, Sub(f) sUnsaved = f.txtPassword.Text)
        Assert.Equal("secret", sSaved)
        Assert.Equal("", sUnsaved)
    End Sub

    <Fact>
    Public Sub CallFormReturnsTheDialogUnshown()
        Dim oForm As ADLogin = New MAINCLASS().CallForm(TAG)
        Assert.False(oForm.Visible)
        ' Fill's OK click sets DialogResult.OK before the cancel tick comes.
        Assert.Equal(DialogResult.OK, Run(Function() oForm.ShowDialog(), Sub(f) Fill(f, "secret")))
    End Sub
End Class
