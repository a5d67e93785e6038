''' <summary>
''' Runs one SQL query through the ADO.NET provider named by sType and returns the first column of
''' the first row. Each value becomes an unnamed parameter, bound in order. Any exception stores its
''' message in sErrMsg and returns Nothing, which callers test for.
''' </summary>
Module DBFunctions
    ' sSql's first value, with values as positional parameters; on failure sErrMsg and Nothing.
    Public Function GetItem(ByVal sType As String, ByVal sConStr As String, ByVal sSql As String, ByVal ParamArray values() As Object) As Object
        Try
            Using oConn As DbConnection = DbProviderFactories.GetFactory(sType).CreateConnection()
                oConn.ConnectionString = sConStr
                oConn.Open()
                Dim oCmd As DbCommand = oConn.CreateCommand()
                oCmd.CommandText = sSql
                For Each oValue In values
                    Dim oParam As DbParameter = oCmd.CreateParameter()
                    oParam.Value = oValue
                    oCmd.Parameters.Add(oParam)
                Next
                Return oCmd.ExecuteScalar()
            End Using
        Catch ex As Exception
            sErrMsg = ex.Message
            Return Nothing
        End Try
    End Function
End Module
