Imports System.Diagnostics
Imports System.IO
Imports System.Net

''' <summary>Asks the running site (SITE_URL, http://127.0.0.1:8080 unless set) for a print.</summary>
Module Site

    Public ReadOnly BaseUrl As String = If(Environment.GetEnvironmentVariable("SITE_URL"), "http://127.0.0.1:8080")

    ''' <summary>The body and content type that the page answers to the query.</summary>
    Public Function Request(ByVal query As String, ByRef contentType As String) As Byte()
        Using client As New WebClient
            Dim body As Byte() = client.DownloadData(BaseUrl & "/Insurance/CashReceiptPrint.aspx?" & query)
            contentType = client.ResponseHeaders("Content-Type")
            Return body
        End Using
    End Function

    ''' <summary>The text of the PDF that the page answers to the query, its lines' spaces collapsed.</summary>
    Public Function PrintText(ByVal query As String) As String
        Dim contentType As String = Nothing
        Dim pdf As Byte() = Request(query, contentType)
        Assert.Equal("application/pdf", contentType)
        Dim file As String = Path.GetTempFileName()
        IO.File.WriteAllBytes(file, pdf)
        Dim startInfo As New ProcessStartInfo("pdftotext", "-layout """ & file & """ -") With {
            .UseShellExecute = False, .RedirectStandardOutput = True}
        Using pdftotext As Process = Process.Start(startInfo)
            Dim text As String = pdftotext.StandardOutput.ReadToEnd()
            pdftotext.WaitForExit()
            IO.File.Delete(file)
            Return Collapse(text)
        End Using
    End Function

    Public Function Collapse(ByVal text As String) As String
        Return String.Join(vbLf, text.Split({vbLf}, StringSplitOptions.None).Select(
            Function(line) String.Join(" ", line.Split({" "c}, StringSplitOptions.RemoveEmptyEntries))))
    End Function

End Module
