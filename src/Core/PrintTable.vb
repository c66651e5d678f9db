Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>The tables that a print template defines, each by the name of its placeholder.</summary>
    Public Class PrintTableList
        Inherits List(Of PrintTable)

        ''' <summary>
        ''' The name includes the brackets of the template placeholder, so "[Item List]" finds the
        ''' table named "Item List". Returns the first match, or Nothing when none matches.
        ''' </summary>
        Public Function GetPrintTable(ByVal name As String) As PrintTable
            Return Me.FirstOrDefault(Function(t) "[" & t.Name & "]" = name)
        End Function
    End Class

    ''' <summary>
    ''' One &lt;PrintTable&gt; element. Each style is the attribute's raw text, or Nothing where the
    ''' element omits it.
    ''' </summary>
    Public Class PrintTable
        Public Property Name As String
        Public Property TableStyle As String
        Public Property HeaderRowStyle As String
        Public Property HeaderDefaultCellStyle As String
        Public Property ItemRowStyle As String
        Public Property ItemDefaultCellStyle As String
        Public Property FooterRowStyle As String
        Public Property FooterDefaultCellStyle As String
        ''' <summary>
        ''' Holds every field in element order, including invisible ones.
        ''' </summary>
        Public Property Fields As New List(Of PrintField)
    End Class

    Public Class PrintField
        Public Property Id As String
        Public Property Title As String
        Public Property Visible As Boolean
        Public Property HeaderStyle As String
        Public Property ItemStyle As String
        Public Property FooterStyle As String
    End Class

End Namespace
