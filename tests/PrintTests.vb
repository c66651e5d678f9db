''' <summary>The prints that a user asks the page for, read from the PDFs that the site answers.</summary>
Public Class PrintTests

    <Fact>
    Public Sub CashReceiptWithBillsListsTheBillsAndTheirTotals()
        ' WithBill=Y adds the bill table. Its totals are 1000.00 + 44.00 = 1044.00 and 100000.00 +
        ' 23456.00 = 123456.00.
        Dim text As String = PrintText("Page=PrintReceipt&rpcslno=9001&mhCode=T1&WithBill=Y")
        Assert.Contains("Test General Hospital", text)
        Assert.Contains("RC/T/9001", text)
        Assert.Contains("New India Assurance", text)
        Assert.Contains("Rahul Nair", text)
        ' A row reads: serial, description, bill number, date, patient id, name, then its two
        ' amounts.
        Assert.Contains("1 Ip Final Bill IPB/101 28/10/2026 TP1 RAHUL NAIR 1000.00 100000.00", text)
        Assert.Contains("2 Op Consultation OPB/202 30/10/2026 TP2 MEERA DAS 44.00 23456.00", text)
        Assert.Contains("Total 1044.00 123456.00", text)
        Assert.Contains("One Lakh Twenty Three Thousand Four Hundred Fifty Six Only", text)
    End Sub

    <Fact>
    Public Sub CashReceiptWithoutBillsHasNoBillTable()
        ' WithBill=N must leave out the table, its heading and its placeholder.
        Dim text As String = PrintText("Page=PrintReceipt&rpcslno=9001&mhCode=T1&WithBill=N")
        Assert.Contains("RC/T/9001", text)
        Assert.Contains("123456.00", text)
        Assert.DoesNotContain("IPB/101", text)
        Assert.DoesNotContain("Bill Details", text)
        ' The placeholder has to be replaced even when no table takes its place.
        Assert.DoesNotContain("[Item List]", text)
    End Sub

    <Fact>
    Public Sub ReceiptDetailListsTheBillsAndTheirTotals()
        ' With no Page parameter, the page answers the receipt detail print.
        Dim text As String = PrintText("rpcslno=9001&mhCode=T1")
        Assert.Contains("RECEIPT DETAIL", text)
        Assert.Contains("NEW INDIA ASSURANCE", text)
        Assert.Contains("TP1 Rahul Nair", text)
        Assert.Contains("1 Ip Final Bill IPB/101 28/10/2026 TP1 RAHUL NAIR 1000.00 100000.00", text)
        Assert.Contains("2 Op Consultation OPB/202 30/10/2026 TP2 MEERA DAS 44.00 23456.00", text)
        Assert.Contains("Total 1044.00 123456.00", text)
        ' The amount is grouped the Indian way, 1,23,456.00, not 123,456.00.
        Assert.Contains("Total: 1,23,456.00", text)
        Assert.Contains("One Lakh Twenty Three Thousand Four Hundred Fifty Six Only", text)
    End Sub

    <Fact>
    Public Sub RefundListsEachRefundWithItsModeAndTheNetRefund()
        Dim text As String = PrintText("Page=PrintRefund&rpcslno=9007&mhCode=T1")
        Assert.Contains("REFUND VOUCHER", text)
        Assert.Contains("RC/T/9007", text)
        ' The vbLf on both sides makes each refund a whole line of its own after Collapse.
        Assert.Contains(vbLf & "1 Cash 20/11/2026 1500.00" & vbLf, text)
        Assert.Contains(vbLf & "2 Cheque/Federal Bank RCHQ8899 21/11/2026 3250.00" & vbLf, text)
        ' 1500.00 + 3250.00 = 4750.00.
        Assert.Contains("Net Refund 4750.00", text)
        Assert.Contains("Four Thousand Seven Hundred Fifty Only", text)
        Assert.Contains("Refunded by: Latha Varma", text)
    End Sub

    <Fact>
    Public Sub ReceiptThatDoesNotExistAnswersNoPdf()
        Dim contentType As String = Nothing
        ' Uses Request, because PrintText would fail its own check that the answer is a PDF.
        Dim body As Byte() = Request("rpcslno=9099&mhCode=T1", contentType)
        Assert.StartsWith("text/html", contentType)
        ' "%PDF" is the signature at the start of every PDF file.
        Assert.DoesNotContain("%PDF", Text.Encoding.ASCII.GetString(body))
    End Sub

End Class
