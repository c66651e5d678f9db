Imports System.Diagnostics
Imports System.IO
Imports System.Text

Namespace Cylaza.Sysatro.PdfGenerator

    ''' <summary>Turns an HTML page into a PDF with wkhtmltopdf.</summary>
    Public Class PDFGenerator
        Public Property SourceHtmlString As String
        Public Property ErrorString As String = ""
        Public Property DebugMode As Boolean

        ''' <summary>Makes the PDF of SourceHtmlString. With sendToResponse it writes the PDF as the whole
        ''' of the current response and returns ""; else it returns the path of the PDF file.
        ''' Where it fails, ErrorString says why.</summary>
        Public Function GeneratePdfDocument(ByVal sendToResponse As Boolean) As String
            Dim pdfPath As String = Path.GetTempFileName()
            Dim startInfo As New ProcessStartInfo("wkhtmltopdf", "--quiet --encoding utf-8 - """ & pdfPath & """") With {
                .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardError = True}
            Using wkhtmltopdf As Process = Process.Start(startInfo)
                Dim errors = wkhtmltopdf.StandardError.ReadToEndAsync()
                Using input As New StreamWriter(wkhtmltopdf.StandardInput.BaseStream, New UTF8Encoding(False))
                    input.Write(SourceHtmlString)
                End Using
                wkhtmltopdf.WaitForExit()
                If wkhtmltopdf.ExitCode <> 0 Then
                    ErrorString = "wkhtmltopdf exited with " & wkhtmltopdf.ExitCode & ": " & errors.Result
                    File.Delete(pdfPath)
                    Return ""
                End If
            End Using
            If Not sendToResponse Then Return pdfPath

            Dim response As HttpResponse = HttpContext.Current.Response
            response.BinaryWrite(File.ReadAllBytes(pdfPath))
            File.Delete(pdfPath)
            response.Flush()
            response.SuppressContent = True
            Return ""
        End Function
    End Class

End Namespace
