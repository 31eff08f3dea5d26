Namespace Cylaza.Mediware.CAS.Domain

    ''' <summary>Runs a query on the CRM database (connection string CRM), its values as parameters @p0, @p1, ...</summary>
    Friend Module DataAccess

        Function GetTable(ByVal sql As String, ByVal ParamArray values() As Object) As DataTable
            Dim dt As New DataTable
            Using con As New Npgsql.NpgsqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("CRM").ConnectionString),
                  cmd As New Npgsql.NpgsqlCommand(sql, con)
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("p" & i, values(i))
                Next
                Using da As New Npgsql.NpgsqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

    End Module

End Namespace
