' Stands in for the outside data helper quarimex.Core.Sql.MsSql (joaquinh.Core.Sql.MsSql in 005):
' runs a statement through System.Data.SqlClient and hands back its first result set, one
' Hashtable per row keyed by column name (without regard to case, as SQL Server matches names).
Public NotInheritable Class MsSql

    ''' <summary>Seconds a command may run; 0 waits without limit.</summary>
    Public Shared Property CommandTimeout As Integer = 30

    Public Shared Sub ExecuteQuery(ByVal sql As String, ByRef result As Hashtable(), ByVal connectionString As String)
        Dim rows As New List(Of Hashtable)
        Using cn As New SqlConnection(connectionString)
            cn.Open()
            Using cmd As New SqlCommand(sql, cn)
                cmd.CommandTimeout = CommandTimeout
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        Dim row As New Hashtable(StringComparer.OrdinalIgnoreCase)
                        For i As Integer = 0 To dr.FieldCount - 1
                            row(dr.GetName(i)) = dr.GetValue(i)
                        Next
                        rows.Add(row)
                    End While
                End Using
            End Using
        End Using
        result = rows.ToArray()
    End Sub

End Class
