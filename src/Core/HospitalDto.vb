Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>
    ''' One hospital's row as HospitalBLL.Retrieve reads it.
    ''' </summary>
    Public Class HospitalDto
        ''' <summary>
        ''' Read from column mhn_decimal.
        ''' </summary>
        Public Property HospitalDecimal As Integer
    End Class

End Namespace
