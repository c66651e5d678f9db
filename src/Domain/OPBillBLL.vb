Namespace Cylaza.Sysatro.CAS.Domain

    ''' <summary>The OP bills; the receipt print creates one and calls nothing on it.</summary>
    Public Class OPBillBLL
    End Class

End Namespace
