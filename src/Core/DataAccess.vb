Imports System.Configuration
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>Runs a query on the site's database (connection string "CAS" of web.config).</summary>
    Friend Module DataAccess

        Friend Function GetDataTable(ByVal sql As String, ByVal ParamArray parameters() As NpgsqlParameter) As DataTable
            Dim dt As New DataTable
            Using con As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("CAS").ConnectionString)
                Using cmd As New NpgsqlCommand(sql, con)
                    cmd.Parameters.AddRange(parameters)
                    con.Open()
                    Using reader As NpgsqlDataReader = cmd.ExecuteReader()
                        ' Load reads every row while the reader is open, so the returned table
                        ' stays usable after the connection closes.
                        dt.Load(reader)
                    End Using
                End Using
            End Using
            Return dt
        End Function

    End Module

End Namespace
