Module ADLogDetails
    ' Appends one line per sign-in attempt to logs\login.log under sStartupPath.
    Public Sub WriteLoginLog(ByVal sUser As String, ByVal bOk As Boolean)
        IO.File.AppendAllText(sStartupPath & "\logs\login.log", Format(Now, "yyyy-MM-dd HH:mm:ss") & " " & sUser & " " & If(bOk, "OK", "failed") & vbLf)
    End Sub
End Module
