Imports Npgsql

Namespace Global.DB.VelbeZa.DAT

    ''' <summary>
    ''' Each call reads the connection string named VelbeZa anew. The connection is never opened
    ''' here, because Fill opens a closed connection and closes it again when it is done.
    ''' </summary>
    Friend Class DBConn

        '讀取 Web.config 的連線字串, 以參數執行查詢
        Friend Shared Function GetDataTable(ByVal strSQL As String, ByVal ParamArray arrParams() As NpgsqlParameter) As DataTable
            Dim dtData As New DataTable
            Using objConn As New NpgsqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("VelbeZa").ConnectionString)
                Using objCmd As New NpgsqlCommand(strSQL, objConn)
                    objCmd.Parameters.AddRange(arrParams)
                    Using objAdapter As New NpgsqlDataAdapter(objCmd)
                        ' Fill adds the result's columns even when no row comes back, so an empty
                        ' table still carries the report's column names.
                        objAdapter.Fill(dtData)
                    End Using
                End Using
            End Using
            Return dtData
        End Function

    End Class

End Namespace
