Imports System.Globalization
Imports System.IO
Imports System.Text.RegularExpressions
Imports System.Xml.Linq
Imports Npgsql

Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>
    ''' Helpers shared by the print pages: template filling, template table definitions, date text,
    ''' logging and client scripts.
    ''' </summary>
    Public Class GenFunction

        ''' <summary>Fills the hospital's placeholders of a print template.</summary>
        Public Sub HospitalInformation(ByRef template As String, ByVal mhCode As String)
            ' The hospital is looked up by mh_code. When no row matches, Rows(0) throws and the
            ' template is left as it was.
            Dim dt As DataTable = GetDataTable("SELECT mhc_name, mhc_address, mhc_phone FROM hospital WHERE mh_code = @mhcode",
                                               New NpgsqlParameter("mhcode", mhCode))
            ' Replace swaps every occurrence of each placeholder. A NULL column becomes "" through
            ' DBNull.ToString.
            template = template.Replace("[HospitalName]", dt.Rows(0)("mhc_name").ToString()) _
                               .Replace("[HospitalAddress]", dt.Rows(0)("mhc_address").ToString()) _
                               .Replace("[HospitalPhone]", dt.Rows(0)("mhc_phone").ToString())
        End Sub

        ''' <summary>Reads the tables that a template defines in its own &lt;PrintTable&gt; elements.</summary>
        Public Function GetPrintTable(ByVal template As String) As PrintTableList
            Dim tables As New PrintTableList
            ' Singleline lets "." cross line breaks, and the lazy ".*?" stops at the first closing
            ' tag, so two tables give two matches. The raw text is searched, so definitions hidden
            ' inside HTML comments are found too.
            For Each m As Match In Regex.Matches(template, "<PrintTable\b.*?</PrintTable>", RegexOptions.Singleline)
                ' Each match must be well-formed XML on its own, or Parse throws.
                Dim x As XElement = XElement.Parse(m.Value)
                ' A missing attribute leaves its property Nothing.
                Dim table As New PrintTable With {.Name = x.@Name, .TableStyle = x.@TableStyle,
                    .HeaderRowStyle = x.@HeaderRowStyle, .HeaderDefaultCellStyle = x.@HeaderDefaultCellStyle,
                    .ItemRowStyle = x.@ItemRowStyle, .ItemDefaultCellStyle = x.@ItemDefaultCellStyle,
                    .FooterRowStyle = x.@FooterRowStyle, .FooterDefaultCellStyle = x.@FooterDefaultCellStyle}
                ' Only direct <Field> children are read, in document order. A missing Visible
                ' counts as "true", and CBool throws on text other than true or false.
                For Each f As XElement In x.<Field>
                    table.Fields.Add(New PrintField With {.Id = f.@Id, .Title = f.@Title,
                        .Visible = CBool(If(f.@Visible, "true")), .HeaderStyle = f.@HeaderStyle,
                        .ItemStyle = f.@ItemStyle, .FooterStyle = f.@FooterStyle})
                Next
                tables.Add(table)
            Next
            Return tables
        End Function

        ''' <summary>
        ''' The invariant culture keeps "/" literal, so "dd/MM/yyyy" gives 28/10/2026 whatever the
        ''' server's culture.
        ''' </summary>
        Public Function GetDateString(ByVal value As Object, ByVal format As String) As String
            Return CDate(value).ToString(format, CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Appends a line to the site's log, App_Data\ErrorLog.txt.</summary>
        Public Sub AddToLogFile(ByVal message As String, ByVal ex As Exception, ByVal userId As String, ByVal moduleName As String)
            ' CreateDirectory does nothing when App_Data already exists.
            Dim folder As String = Path.Combine(HttpRuntime.AppDomainAppPath, "App_Data")
            Directory.CreateDirectory(folder)
            ' Writes a 24-hour local timestamp and the message. When an exception is given, its
            ' ToString with the stack trace is added.
            File.AppendAllText(Path.Combine(folder, "ErrorLog.txt"),
                               DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & message & If(ex Is Nothing, "", " " & ex.ToString()) & Environment.NewLine)
        End Sub

        Public Sub RunScript(ByVal page As Page, ByVal script As String, ByVal addScriptTags As Boolean)
            ' A new Guid key on each call keeps a second script of the same page type from being
            ' dropped as a duplicate registration.
            page.ClientScript.RegisterStartupScript(page.GetType(), Guid.NewGuid().ToString(), script, addScriptTags)
        End Sub

    End Class

End Namespace
