''' <summary>
''' The host's part: passes the tag in the first argument to CallObject and prints the result.
''' </summary>
Module Program
    Sub Main(ByVal args() As String)
        Console.WriteLine(New MODADLOGIN.MAINCLASS().CallObject(args(0)))
    End Sub
End Module
