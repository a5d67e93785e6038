Module XMLFunctions
    ' The text of <sTag>…</sTag> in sText, or "" where the tag is absent.
    Public Function GetTagValue(ByVal sText As String, ByVal sTag As String) As String
        Dim iStart As Integer = InStr(sText, "<" & sTag & ">")
        Dim iEnd As Integer = InStr(sText, "</" & sTag & ">")
        If iStart = 0 Or iEnd < iStart Then Return ""
        iStart += Len(sTag) + 2
        Return Mid(sText, iStart, iEnd - iStart)
    End Function
End Module
