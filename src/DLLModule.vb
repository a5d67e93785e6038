' The shared state of a sign-in, which MAINCLASS and ADLogin read and write.
Module DLLModule
    Public sErrMsg, sSuperUserpwd, sStartupPath, sComponentPath, mstrPass, sConnName, dsnCompType, dsnCompStr, sUserId As String
    Public sisCallObj, sLoginOk As Boolean
    Public Slogin_savepwd As Integer

    Public Sub Para2Var(ByVal s_objtag As Object)
        sConnName = GetTagValue(s_objtag, "CONN")
        dsnCompType = GetTagValue(s_objtag, "CTYPE")
        dsnCompStr = GetTagValue(s_objtag, "CSTR")
        sUserId = GetTagValue(s_objtag, "UID")
    End Sub

    ' Without a CSTR tag the host's MAINCLASS.Set_constring serves.
    Public Sub InitComp()
        If dsnCompStr = "" Then dsnCompStr = MAINCLASS.Set_constring
    End Sub
End Module
