' Replacement for the maker's Renbenex.Data library, which can't be had: reads MariaDB through MySqlConnector.
Imports MySqlConnector

Namespace Data
    Public Module mData
        Public inOraConn As MySqlConnectionStringBuilder

        Public Class DataUtils
            Public Shared Function ExecuteDataReader(sql As String, behavior As CommandBehavior, name As String, flag As Boolean, ParamArray pairs() As Object) As DataTableReader
                Using c As New MySqlConnection(inOraConn.ConnectionString), cmd As New MySqlCommand(sql, c)
                    For i = 0 To pairs.Length - 1 Step 2
                        If pairs(i) <> "" Then cmd.Parameters.AddWithValue(pairs(i), pairs(i + 1))
                    Next
                    c.Open()
                    Dim t As New DataTable
                    t.Load(cmd.ExecuteReader(behavior))
                    Return t.CreateDataReader
                End Using
            End Function
        End Class
    End Module
End Namespace
