Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>Conditions of a Retrieve; with none set it selects all the rows.</summary>
    Public Class Criteria
    End Class

End Namespace
