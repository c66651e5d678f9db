Imports Cylaza.Sysatro.CAS.Core

Namespace Cylaza.Sysatro.CAS.Domain

    Public Class HospitalBLL

        ''' <summary>
        ''' Builds one DTO per hospital row, in mh_code order.
        ''' </summary>
        Public Function Retrieve(ByVal criteria As Criteria) As List(Of HospitalDto)
            Dim hospitals As New List(Of HospitalDto)
            For Each row As DataRow In GetDataTable("SELECT mhn_decimal FROM hospital ORDER BY mh_code").Rows
                ' A NULL mhn_decimal makes CInt throw, since DBNull does not convert to Integer.
                hospitals.Add(New HospitalDto With {.HospitalDecimal = CInt(row("mhn_decimal"))})
            Next
            Return hospitals
        End Function

    End Class

End Namespace
