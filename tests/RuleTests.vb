Imports Cylaza.Sysatro.CAS.Core

''' <summary>The rules that the prints rest on.</summary>
Public Class RuleTests

    ''' <summary>
    ''' Each row gives a receipt serial, the expected end of the "Received From" line, and then the
    ''' exact lines expected before "Patient ID". Row 9005, paid in cash alone, expects no
    ''' instrument lines at all.
    ''' </summary>
    <Theory>
    <InlineData(9001, "Payment Mode Cheque", "Cheque No CHQ7781 Cheque Date 01/11/2026", "Bank Federal Bank Account No. 50100200300", "Cheque Issued Bank Canara Bank")>
    <InlineData(9002, "Payment Mode Card", "Card No CARD4455 Card Date 06/11/2026", "Bank Account No.", "Card Issued Bank Axis Bank")>
    <InlineData(9003, "Payment Mode DD", "DD No DD30303 DD Date 04/11/2026", "Bank South Indian Bank Account No.", "DD Issued Bank Indian Bank")>
    <InlineData(9004, "Payment Mode Transfer", "Ref No UTR555666 Date 07/11/2026", "Bank ICICI Bank Account No. 60700800900", "Depositing Bank Union Bank")>
    <InlineData(9005, "Payment Mode Cash")>
    <InlineData(9008, "Payment Mode Cash ,Card", "Card No CARD9090 Card Date 12/11/2026", "Bank Account No.", "Card Issued Bank HDFC Bank")>
    <InlineData(9006, "Payment Mode Cash ,Cheque", "Cheque No CHQ1212 Cheque Date 09/11/2026", "Bank Federal Bank Account No. 70100", "Cheque Issued Bank Bank of Baroda")>
    Public Sub CashReceiptShowsThePaymentModeAndItsInstrument(ByVal rpcslno As Integer, ByVal mode As String, ByVal ParamArray instrument As String())
        ' RemoveEmptyEntries drops blank lines, so the instrument lines compare as consecutive
        ' lines.
        Dim lines As String() = PrintText("Page=PrintReceipt&rpcslno=" & rpcslno & "&mhCode=T1&WithBill=N").Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        ' FindIndex gives -1 when no line matches, and lines(-1) then throws, failing the test.
        Dim receivedFrom As Integer = Array.FindIndex(lines, Function(line) line.StartsWith("Received From"))
        Assert.EndsWith(" " & mode, lines(receivedFrom))
        ' TakeWhile stops at the first "Patient ID" line. Assert.Equal compares the sequences
        ' element by element, so order and count both matter.
        Assert.Equal(instrument, lines.Skip(receivedFrom + 1).TakeWhile(Function(line) Not line.StartsWith("Patient ID")))
    End Sub

    ''' <summary>
    ''' Amounts are split on the Indian scale: crore = 10,000,000 and lakh = 100,000. For example,
    ''' 123456789 is 12 crore, 34 lakh, 56 thousand and 789. 10203040 is 1 crore, 2 lakh, 3 thousand
    ''' and 40, expected exactly as "One Crores Two Lakh…". Zero leaves only "Only".
    ''' </summary>
    <Theory>
    <InlineData(123456789L, "Twelve Crores Thirty Four Lakhs Fifty Six Thousand Seven Hundred Eighty Nine Only")>
    <InlineData(10203040L, "One Crores Two Lakh Three Thousand Forty Only")>
    <InlineData(2500000L, "Twenty Five Lakh Only")>
    <InlineData(99999L, "Ninety Nine Thousand Nine Hundred Ninety Nine Only")>
    <InlineData(1001L, "One Thousand One Only")>
    <InlineData(310L, "Three Hundred Ten Only")>
    <InlineData(45L, "Forty Five Only")>
    <InlineData(0L, "Only")>
    Public Sub AmountInWords(ByVal amount As Long, ByVal words As String)
        ' Collapse folds runs of spaces to one, so only the words and their order are compared.
        Assert.Equal(words, Collapse(New Insurance_CashReceiptPrint().GetInWords(amount)))
    End Sub

    <Fact>
    Public Sub PrintTableDefinitionKeepsFieldsInOrderWithTheirTitlesStylesAndVisibility()
        ' The definition sits inside an HTML comment after its placeholder, as templates carry it.
        Dim tables As PrintTableList = New GenFunction().GetPrintTable(
            "<div>[Item List]</div><!--" &
            "<PrintTable Name=""Item List"" TableStyle=""width:100%;"" HeaderRowStyle=""color:red;"" ItemDefaultCellStyle=""padding:2px;"">" &
            "<Field Id=""Sl#"" Title=""No."" ItemStyle=""text-align:center;"" />" &
            "<Field Id=""Bill No"" Title=""Bill"" Visible=""false"" />" &
            "<Field Id=""Amount"" Title=""Amt"" Visible=""true"" HeaderStyle=""text-align:right;"" FooterStyle=""font-weight:bold;"" />" &
            "</PrintTable>-->")
        Dim table As PrintTable = tables.GetPrintTable("[Item List]")
        Assert.Equal("width:100%;", table.TableStyle)
        Assert.Equal("color:red;", table.HeaderRowStyle)
        Assert.Equal("padding:2px;", table.ItemDefaultCellStyle)
        ' Every field is kept in order, the invisible one too.
        Assert.Equal({"Sl#", "Bill No", "Amount"}, table.Fields.Select(Function(f) f.Id))
        ' "Sl#" has no Visible attribute and so counts as visible, while "false" hides "Bill No".
        Assert.Equal({"No.", "Amt"}, table.Fields.Where(Function(f) f.Visible).Select(Function(f) f.Title))
        Assert.Equal("text-align:center;", table.Fields(0).ItemStyle)
        Assert.Equal("text-align:right;", table.Fields(2).HeaderStyle)
        Assert.Equal("font-weight:bold;", table.Fields(2).FooterStyle)
        ' A name with no matching table gives Nothing.
        Assert.Null(tables.GetPrintTable("[Bill List]"))
    End Sub

End Class
