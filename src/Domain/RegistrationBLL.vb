Imports Cylaza.Sysatro.CAS.Core
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Domain

    Public Class RegistrationBLL

        ''' <summary>The patient's PAN, "" where there is none.</summary>
        Public Function GetPANCardDetails(ByVal ptNo As String) As String
            ' ptNo is bound as text, and at most the first matching row is used.
            Dim dt As DataTable = GetDataTable("SELECT ptc_pan FROM patient WHERE pt_no = @ptno", New NpgsqlParameter("ptno", ptNo))
            ' Both a missing patient and a NULL ptc_pan give "".
            Return If(dt.Rows.Count = 0, "", dt.Rows(0)("ptc_pan").ToString())
        End Function

    End Class

End Namespace
