Imports Cylaza.Sysatro.CAS.Core
Imports Cylaza.Sysatro.CAS.Domain
Imports Cylaza.Sysatro.PdfGenerator
Imports System.Reflection
Imports System.Math
Imports System.IO
Imports System.Data
Imports System.Web.HttpContext
Imports System.Text
Imports System.Web.UI.WebControls

Partial Public Class Insurance_CashReceiptPrint
    Inherits System.Web.UI.Page
    ''' <summary>
    ''' Number of decimal places for every amount printed on this page. Page_Load sets it from the
    ''' hospital record before any print method runs. Each FormatNumber call converts it with
    ''' CType(decimalCount, Integer), so a stored value of 2 prints 1500 as "1500.00".
    ''' </summary>
    Dim decimalCount As Decimal

    ''' <summary>
    ''' Reads the hospital's decimal setting, then picks one of three printers from the "Page"
    ''' request value. Each printer reads an HTML template from disk and fills its bracketed
    ''' placeholders from receipt data. It then writes the result to the response as an inline PDF.
    ''' The decimal setting has to be loaded first because all three printers format amounts with
    ''' decimalCount.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim hos As New HospitalDto
        Dim hosp As HospitalBLL = New Cylaza.Sysatro.CAS.Domain.HospitalBLL
        Dim objcrite As New Criteria

        ' Retrieves hospital records with a new, unfilled Criteria and keeps only the first
        ' element. Only its HospitalDecimal value is used on this page.
        hos = hosp.Retrieve(objcrite)(0)

        decimalCount = CType(hos.HospitalDecimal, Decimal)

        ' Request(...) searches the query string, form, cookies and server variables in turn.
        ' "PrintReceipt" also passes WithBill, which decides whether the bill table is drawn.
        ' "PrintRefund" prints the refund slip. Any other value, including a missing one, prints
        ' the detailed receipt. The rpcslno and mhCode values go unchanged to the data layer
        ' calls.
        If Request("Page") = "PrintReceipt" Then
            PrintBill(Request("rpcslno"), Request("mhCode"), Request("WithBill"))
        ElseIf Request("Page") = "PrintRefund" Then
            PrintRefundAdvance(Request("rpcslno"), Request("mhCode"))
        Else
            PrintBillDetail(Request("rpcslno"), Request("mhCode"))
        End If

    End Sub

    ''' <summary>
    ''' Builds the cash receipt from the CashReceipt.html template. The header row comes from
    ''' PrintCashReceipt; the optional bill table comes from GetReceiptDetails. Placeholders are
    ''' filled with String.Replace, which is ordinal and case-sensitive, so every token below must
    ''' match the template text exactly. When PrintCashReceipt returns no rows, nothing is written
    ''' and no PDF is produced. Any exception is logged and then rethrown to the caller.
    ''' </summary>
    Private Sub PrintBill(ByVal rpcslno As String, ByVal mhCode As String, ByVal WithBill As String)
        Dim dt As New DataTable
        Dim dt1 As DataTable
        Dim totamt As String = ""
        Dim genFunction As New GenFunction
        Dim insurance As New InsuranceBLL
        Dim str As New StringBuilder
        Dim totcharges As Double = 0.0
        Dim ReceiptMode As String = ""

        str.Append("")

        Try

            spTitle.InnerText = ""
            ' The template lives in the Html folder under the application root. A missing file
            ' makes OpenText throw, which the Catch below logs and rethrows.
            Dim path1 As String = Server.MapPath("~") + "\Html\"

            Dim fl As New FileInfo(path1 + "CashReceipt.html")

            Dim sr As StreamReader = fl.OpenText()
            ' The template is HTML-decoded after reading, so markup stored as entities in the file
            ' becomes real tags before any placeholder is replaced.
            totamt = Server.HtmlDecode(sr.ReadToEnd())
            sr.Close()

            ' Hospital details are merged into the template before any receipt field, using the
            ' mhCode from the request.
            genFunction.HospitalInformation(totamt, mhCode)

            dt = insurance.PrintCashReceipt(rpcslno, mhCode)

            Dim objprinttbllist As PrintTableList = New PrintTableList
            Dim objtbl As PrintTable = New PrintTable
            ' The table layout (styles, titles, visible fields) is parsed from the template text
            ' as it was loaded. This happens before the WithBill = "N" step below strips the
            ' "[Item List]" token, so objtbl is available whichever way the flag is set.
            objprinttbllist = genFunction.GetPrintTable(totamt)
            objtbl = objprinttbllist.GetPrintTable("[Item List]")
            dt1 = New DataTable

            dt1 = insurance.GetReceiptDetails(rpcslno, mhCode)

            ' With WithBill = "N", the item-list slot is emptied at once. The later table branch
            ' needs WithBill = "Y", so for any other value the slot is emptied near the end
            ' instead.
            If WithBill = "N" Then
                totamt = totamt.Replace("[Item List]", String.Empty)
            End If

            ' The template turns on upper case by carrying the HTML comment <!--[Uppercase=Y]-->.
            ' In this method the flag affects only patient name, sex and address, not the receipt
            ' mode or customer.
            Dim isUpperCaseEnable As Boolean = False
            If totamt.Contains("<!--[Uppercase=Y]-->") Then
                isUpperCaseEnable = True
            End If


            Dim PatientPANNumber As String = ""

            If dt.Rows.Count > 0 Then
                ' The receipt number is kept in session state as "receiptnos" so later requests in
                ' the same session can read it.
                Session("receiptnos") = dt.Rows(0)("RC_NO").ToString()
                totamt = totamt.Replace("[rcno]", dt.Rows(0)("RC_NO").ToString())
                totamt = totamt.Replace("[rcdate]", dt.Rows(0)("RCD_DATE").ToString())

                With dt.Rows(0)
                    ' The ElseIf order decides which payment mode is printed; only the first match
                    ' applies. Example: cash 0, cheque 2000, card 500 takes the "Cheque" branch,
                    ' and the card amount never shows in the mode text. Cash 300, cheque 0, card
                    ' 200 fails both cheque tests and prints "Cash ,Card". Every branch fills the
                    ' same eleven tokens, so a template can show one layout for all modes.
                    If .Item("RCN_CASH") <> 0 And .Item("RCN_CHK") <> 0 Then
                        If .Item("RCN_CHK") <> 0 Then

                            ReceiptMode = "Cash ,Cheque"
                            totamt = totamt.Replace("[Type]", ReceiptMode)
                            totamt = totamt.Replace("[No]", "Cheque No")
                            totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                            totamt = totamt.Replace("[Date]", "Cheque Date")
                            totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                            totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                            totamt = totamt.Replace("[Bank]", dt.Rows(0)("hosbank").ToString())
                            totamt = totamt.Replace("[depbank lbl]", "Cheque Issued Bank")
                            totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                            totamt = totamt.Replace("[Banklbl]", "Bank")
                            totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                        End If
                    ' Cheque without cash: cheque number and date come from RCC_CHQDDNO and
                    ' rcd_chqdddate. [Bank] gets the hospital bank (hosbank), and [depbank] gets
                    ' the issuing bank rcc_bank.
                    ElseIf .Item("RCN_CHK") <> 0 Then
                        ReceiptMode = "Cheque"
                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "Cheque No")
                        totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                        totamt = totamt.Replace("[Date]", "Cheque Date")
                        totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                        totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                        totamt = totamt.Replace("[Bank]", dt.Rows(0)("hosbank").ToString())
                        totamt = totamt.Replace("[depbank lbl]", "Cheque Issued Bank")
                        totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                        totamt = totamt.Replace("[Banklbl]", "Bank")
                        totamt = totamt.Replace("[AccountNolbl]", "Account No.")
                    ' Card branches reuse the cheque/DD number and date columns for the card
                    ' number and date. [Bank] is emptied because no hospital bank is shown for
                    ' card payments, while rcc_bank appears as the card issuing bank.
                    ElseIf .Item("RCN_CASH") <> 0 And .Item("RCN_CARD") <> 0 Then
                        If .Item("RCN_CARD") <> 0 Then
                            ReceiptMode = "Cash ,Card"
                            totamt = totamt.Replace("[Type]", ReceiptMode)
                            totamt = totamt.Replace("[No]", "Card No")
                            totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                            totamt = totamt.Replace("[Date]", "Card Date")
                            totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                            totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                            totamt = totamt.Replace("[Bank]", String.Empty)
                            totamt = totamt.Replace("[depbank lbl]", "Card Issued Bank")
                            totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                            totamt = totamt.Replace("[Banklbl]", "Bank")
                            totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                        End If
                    ElseIf .Item("RCN_CARD") <> 0 Then
                        ReceiptMode = "Card"
                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "Card No")
                        totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                        totamt = totamt.Replace("[Date]", "Card Date")
                        totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                        totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                        totamt = totamt.Replace("[Bank]", String.Empty)
                        totamt = totamt.Replace("[depbank lbl]", "Card Issued Bank")
                        totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                        totamt = totamt.Replace("[Banklbl]", "Bank")
                        totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                    ' DD branches fill the same columns as cheque payments; only the labels change
                    ' to "DD No", "DD Date" and "DD Issued Bank".
                    ElseIf .Item("RCN_CASH") <> 0 And .Item("RCN_DD") <> 0 Then
                        If .Item("RCN_DD") <> 0 Then
                            ReceiptMode = "Cash ,DD"
                            totamt = totamt.Replace("[Type]", ReceiptMode)
                            totamt = totamt.Replace("[No]", "DD No")
                            totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                            totamt = totamt.Replace("[Date]", "DD Date")
                            totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                            totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                            totamt = totamt.Replace("[Bank]", dt.Rows(0)("hosbank").ToString())
                            totamt = totamt.Replace("[depbank lbl]", "DD Issued Bank")
                            totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                            totamt = totamt.Replace("[Banklbl]", "Bank")
                            totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                        End If
                    ElseIf .Item("RCN_DD") <> 0 Then
                        ReceiptMode = "DD"
                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "DD No")
                        totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                        totamt = totamt.Replace("[Date]", "DD Date")
                        totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                        totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                        totamt = totamt.Replace("[Bank]", dt.Rows(0)("hosbank").ToString())
                        totamt = totamt.Replace("[depbank lbl]", "DD Issued Bank")
                        totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                        totamt = totamt.Replace("[Banklbl]", "Bank")
                        totamt = totamt.Replace("[AccountNolbl]", "Account No.")
                    ' Transfer branches read their own reference number, date and bank
                    ' (rcc_neftrefno, rcd_neftdate, rcc_neftbank). The bank roles are swapped
                    ' compared with cheques: [Bank] holds the payer's transfer bank, and [depbank]
                    ' holds the hospital bank under the label "Depositing Bank".
                    ElseIf .Item("RCN_CASH") <> 0 And .Item("RCN_NEFT") <> 0 Then
                        If .Item("RCN_NEFT") <> 0 Then
                            ReceiptMode = "Cash ,Transfer"
                            totamt = totamt.Replace("[Type]", ReceiptMode)
                            totamt = totamt.Replace("[No]", "Ref No")
                            totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("rcc_neftrefno").ToString())
                            totamt = totamt.Replace("[Date]", "Date")
                            totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_neftdate").ToString())
                            totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                            totamt = totamt.Replace("[Bank]", dt.Rows(0)("rcc_neftbank").ToString())
                            totamt = totamt.Replace("[depbank lbl]", "Depositing Bank")
                            totamt = totamt.Replace("[depbank]", dt.Rows(0)("hosbank").ToString())
                            totamt = totamt.Replace("[Banklbl]", "Bank")
                            totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                        End If
                    ElseIf .Item("RCN_NEFT") <> 0 Then
                        ReceiptMode = "Transfer"
                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "Ref No")
                        totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("rcc_neftrefno").ToString())
                        totamt = totamt.Replace("[Date]", "Date")
                        totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_neftdate").ToString())
                        totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                        totamt = totamt.Replace("[Bank]", dt.Rows(0)("rcc_neftbank").ToString())
                        totamt = totamt.Replace("[depbank lbl]", "Depositing Bank")
                        totamt = totamt.Replace("[depbank]", dt.Rows(0)("hosbank").ToString())
                        totamt = totamt.Replace("[Banklbl]", "Bank")
                        totamt = totamt.Replace("[AccountNolbl]", "Account No.")
                    ' Cash alone needs no instrument details, so every number, date, bank and
                    ' label token is replaced with an empty string. This keeps the raw bracket
                    ' text off the printed receipt.
                    ElseIf .Item("RCN_CASH") <> 0 Then
                        ReceiptMode = "Cash"
                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "")
                        totamt = totamt.Replace("[TypeNo]", "")
                        totamt = totamt.Replace("[Date]", "")
                        totamt = totamt.Replace("[TDATE]", "")
                        totamt = totamt.Replace("[AccountNolbl]", "")
                        totamt = totamt.Replace("[Banklbl]", "")
                        totamt = totamt.Replace("[AccountNo]", "")
                        totamt = totamt.Replace("[Bank]", "")
                        totamt = totamt.Replace("[depbank lbl]", "")
                        totamt = totamt.Replace("[depbank]", "")
                    Else
                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "")
                        totamt = totamt.Replace("[TypeNo]", "")
                        totamt = totamt.Replace("[Date]", "")
                        totamt = totamt.Replace("[TDATE]", "")
                        totamt = totamt.Replace("[AccountNolbl]", "")
                        totamt = totamt.Replace("[Banklbl]", "")
                        totamt = totamt.Replace("[AccountNo]", "")
                        totamt = totamt.Replace("[Bank]", "")
                        totamt = totamt.Replace("[depbank lbl]", "")
                        totamt = totamt.Replace("[depbank]", "")
                    End If
                End With

                ' The remark lower-cases the customer name. Example: customer "ABC TRADERS" on a
                ' receipt dated in RCD_DATE gives "Receipt Collection with abc traders on "
                ' followed by that date's text.
                totamt = totamt.Replace("[Remarks]", "Receipt Collection with " + dt.Rows(0)("cuc_name").ToString().ToLower() + " on " + dt.Rows(0)("RCD_DATE").ToString())
                ' This method fills the lower-case token "[customer]". Replace is case-sensitive,
                ' so a template using "[Customer]" would keep the token. vbProperCase turns "ABC
                ' TRADERS" into "Abc Traders".
                totamt = totamt.Replace("[customer]", StrConv(dt.Rows(0)("cuc_name").ToString(), vbProperCase))
                If Not IsDBNull(dt.Rows(0)("RCC_PTNO")) Then
                    totamt = totamt.Replace("[Patient ID]", dt.Rows(0)("RCC_PTNO").ToString())
                Else
                    totamt = totamt.Replace("[Patient ID]", String.Empty)
                End If

                ' A missing patient name (DBNull) blanks the slot. Otherwise the name is
                ' upper-cased when the template flag is set, or proper-cased when it is not.
                If Not IsDBNull(dt.Rows(0)("PtFullName")) Then
                    If isUpperCaseEnable Then
                        totamt = totamt.Replace("[PatientName]", StrConv(dt.Rows(0)("PtFullName").ToString(), vbUpperCase))
                    Else
                        totamt = totamt.Replace("[PatientName]", StrConv(dt.Rows(0)("PtFullName").ToString(), vbProperCase))
                    End If
                Else
                    totamt = totamt.Replace("[PatientName]", String.Empty)
                End If

                ' Age and sex are combined into one "[Age]" value. PTC_SEX "F" or "M" maps to
                ' Female/Male, any other non-null code gives "Other", and a null sex leaves it
                ' empty.
                Dim age As String = ""
                If Not IsDBNull(dt.Rows(0)("PtAge")) Then
                    age = dt.Rows(0)("PtAge")
                End If
                Dim sex As String = ""
                If Not IsDBNull(dt.Rows(0)("PTC_SEX")) Then
                    If dt.Rows(0)("PTC_SEX") = "F" Then
                        sex = "Female"
                    ElseIf dt.Rows(0)("PTC_SEX") = "M" Then
                        sex = "Male"
                    Else
                        sex = "Other"
                    End If

                End If

                If isUpperCaseEnable Then
                    sex = StrConv(sex, vbUpperCase)

                End If

                ' Examples: age "34" and sex "Male" give "34/Male"; a null age gives just "Male";
                ' if both are null the slot becomes "". With the upper-case flag set, the first
                ' example becomes "34/MALE".
                age = IIf(age <> "", age & "/" & sex, sex)

                totamt = totamt.Replace("[Age]", age)
                Dim addr As String = ""
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD1")) Then
                    addr = dt.Rows(0)("PTC_LOADD1")
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD2")) Then
                    addr = IIf(addr <> "", addr + "," & dt.Rows(0)("PTC_LOADD2"), dt.Rows(0)("PTC_LOADD2"))
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD3")) Then
                    addr = IIf(addr <> "", addr + "," & dt.Rows(0)("PTC_LOADD3"), dt.Rows(0)("PTC_LOADD3"))
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD4")) Then
                    addr = IIf(addr <> "", addr + "," & dt.Rows(0)("PTC_LOADD4"), dt.Rows(0)("PTC_LOADD4"))
                End If
                If isUpperCaseEnable Then
                    addr = StrConv(addr, vbUpperCase)
                End If

                If addr <> "" Then
                    totamt = totamt.Replace("[Address]", addr)
                Else
                    totamt = totamt.Replace("[Address]", String.Empty)
                End If

                ' The mobile number goes through vbProperCase, which leaves digits unchanged; a
                ' null number blanks the slot.
                If Not IsDBNull(dt.Rows(0)("PTC_MOBILE")) Then
                    totamt = totamt.Replace("[Mobile]", StrConv(dt.Rows(0)("PTC_MOBILE").ToString(), vbProperCase))
                Else
                    totamt = totamt.Replace("[Mobile]", String.Empty)
                End If

                ' The PAN lookup by PT_NO runs only when the template contains the "[PANCARD]"
                ' marker. The value then fills the "[PAN]" token. Without the marker, "[PAN]" is
                ' simply cleared and no lookup call is made.
                If totamt.IndexOf("[PANCARD]") <> -1 Then
                    Dim objpnt As RegistrationBLL = New Cylaza.Sysatro.CAS.Domain.RegistrationBLL()
                    PatientPANNumber = objpnt.GetPANCardDetails(dt.Rows(0)("PT_NO").ToString())
                    totamt = totamt.Replace("[PAN]", PatientPANNumber)
                Else
                    totamt = totamt.Replace("[PAN]", String.Empty)
                End If
                ' The receipt total is the sum of the five payment-mode columns of the first row.
                ' DataRow column names are matched case-insensitively, so "rcn_neft" reads
                ' RCN_NEFT. Example: cash 1000 plus card 500, others 0, gives 1500.
                totcharges = dt.Rows(0)("rcn_neft") + dt.Rows(0)("RCN_CARD") + dt.Rows(0)("RCN_CASH") + dt.Rows(0)("RCN_CHK") + dt.Rows(0)("RCN_DD")
                ' The last FormatNumber argument, TriState.False, turns off digit grouping. With
                ' decimalCount 2, a total of 12345.5 prints as "12345.50" for both "[total]" and
                ' "[Amt]".
                totamt = totamt.Replace("[total]", FormatNumber(totcharges, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False))
                totamt = totamt.Replace("[Amt]", FormatNumber(totcharges, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False))
                ' A null TDS prints as zero formatted to the same number of decimals, for example
                ' "0.00".
                If Not IsDBNull(dt.Rows(0)("RCN_TDS")) Then
                    totamt = totamt.Replace("[TDS]", FormatNumber(dt.Rows(0)("RCN_TDS"), CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False))
                Else
                    totamt = totamt.Replace("[TDS]", FormatNumber(0, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False))
                End If

                ' The bill table is drawn only for WithBill = "Y" and at least one detail row. Its
                ' layout comes from objtbl: table, row and cell styles, and the ordered Fields
                ' list.
                If WithBill = "Y" AndAlso dt1 IsNot Nothing Then
                    If dt1.Rows.Count > 0 Then
                        str.AppendLine("<table id='tblproList'  cellspacing='0' cellpadding='0' style='" & objtbl.TableStyle & "'>")
                        str.AppendLine("<thead>")
                        str.AppendLine("      <tr style='" & objtbl.HeaderRowStyle & "' >")
                        ' Header cells are written only for visible fields, in list order. Each
                        ' cell's style is the field's own HeaderStyle followed by the table's
                        ' default header cell style.
                        For Each field As PrintField In objtbl.Fields
                            If field.Visible = True Then
                                str.AppendLine("        <th style='" & field.HeaderStyle & objtbl.HeaderDefaultCellStyle & "'>" & field.Title & "</th>")
                            End If
                        Next
                        str.AppendLine("</tr>")
                        str.AppendLine("</thead>")
                        str.AppendLine("<tbody>")
                        Dim cnt1 As Integer = 0
                        Dim tdisc As Double = 0.0
                        Dim tds As Double = 0.0
                        Dim tamt As Double = 0.0
                        ' One table row per detail row. cnt1 supplies the serial number starting
                        ' at 1, and the running sums are kept for the footer row.
                        For c As Integer = 0 To dt1.Rows.Count - 1

                            str.AppendLine("      <tr  style='" & objtbl.ItemRowStyle & "'>")
                            cnt1 = cnt1 + 1

                            ' Null discount, TDS and amount values count as 0. Example: rows with
                            ' amounts 1000 and null and discounts 50 and 25 give tamt 1000 and
                            ' tdisc 75.
                            tdisc = tdisc + IIf(Not IsDBNull(dt1.Rows(c)("RDN_DISCOUNT")), dt1.Rows(c)("RDN_DISCOUNT"), 0)
                            tds = tds + IIf(Not IsDBNull(dt1.Rows(c)("RSN_TDS")), dt1.Rows(c)("RSN_TDS"), 0)
                            tamt = tamt + IIf(Not IsDBNull(dt1.Rows(c)("RCN_AMOUNT")), dt1.Rows(c)("RCN_AMOUNT"), 0)

                            For Each field As PrintField In objtbl.Fields
                                If field.Visible = True Then
                                    ' Cells are chosen by field Id. A visible field whose Id
                                    ' matches none of these cases writes no body cell, so adding a
                                    ' column to the template also needs a Case here to keep body
                                    ' columns aligned with the header.
                                    Select Case field.Id
                                        Case "Sl#"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & cnt1 & "</td>")
                                        Case "Bill Details"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & StrConv(dt1.Rows(c)("BILLDESC").ToString, vbProperCase) & "</td>")
                                        Case "Bill No"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & dt1.Rows(c)("BILLNO").ToString & "</td>")
                                        Case "Bill Date"
                                            ' A null bill date prints as an empty cell; otherwise
                                            ' GenFunction formats it as dd/MM/yyyy.
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & If(IsDBNull(dt1.Rows(c)("bILlDATE")), "", New GenFunction().GetDateString(dt1.Rows(c)("bILlDATE"), "dd/MM/yyyy")) & "</td>")
                                        Case "Patient No"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & dt1.Rows(c)("Pt_No").ToString & "</td>")
                                        Case "Patient Name"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & dt1.Rows(c)("Ptc_Ptname").ToString & "</td>")
                                        Case "Discount"
                                            ' Discount and amount cells are formatted from the
                                            ' column's text form with the hospital's decimal count
                                            ' and no grouping.
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & FormatNumber(dt1.Rows(c)("RDN_DISCOUNT").ToString, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")
                                        Case "Amount"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & FormatNumber(dt1.Rows(c)("RCN_AMOUNT").ToString, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")
                                    End Select
                                End If
                            Next

                            str.AppendLine("</tr>")
                        Next
                        str.AppendLine("</tbody>")

                        ' The footer row follows </tbody>. It puts the word "Total" under the Bill
                        ' Date column and the summed discount and amount under their columns.
                        ' Every other visible field gets an empty cell, so the footer has as many
                        ' cells as the header.
                        str.AppendLine("      <tr  style='" & objtbl.FooterRowStyle & "'>")
                        For Each field As PrintField In objtbl.Fields
                            If field.Visible = True Then
                                Select Case field.Id
                                    Case "Bill Date"
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'>Total</td>")
                                    Case "Discount"
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'>" & FormatNumber(tdisc, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")
                                    Case "Amount"
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'>" & FormatNumber(tamt, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")
                                    Case Else
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'></td>")

                                End Select
                            End If

                        Next

                        str.AppendLine("      </tr>")
                        str.AppendLine("</table>")
                        ' The finished table replaces the placeholder. The unconditional Replace
                        ' after this block then clears the token whenever no table was drawn
                        ' (WithBill not "Y", or no detail rows).
                        totamt = totamt.Replace("[Item List]", str.ToString)

                    End If
                End If
                totamt = totamt.Replace("[Item List]", String.Empty)

                totamt = totamt.Replace("[user]", dt.Rows(0)("USC_NAME").ToString())
                ' The print time uses the invariant culture with a 12-hour clock and AM/PM, so its
                ' format does not depend on the server's regional settings.
                totamt = totamt.Replace("[PrintDate]", DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture))
                totamt = totamt.Replace("[counter]", dt.Rows(0)("CNC_DESC").ToString())
                Dim amountInWords As String
                ' CType from Double to Long rounds to the nearest whole number, with ties going to
                ' the even number. So 1500.75 is spelled as 1501 and 1500.50 as 1500, while
                ' "[total]" still shows the decimals.
                amountInWords = GetInWords(CType(totcharges, Long))
                totamt = totamt.Replace("[rupees]", amountInWords)

                ' The fully filled HTML string is handed to the PDF generator. Any placeholder
                ' still left in the template reaches the PDF as plain text.
                Dim pdfGen As PDFGenerator = New PDFGenerator
                pdfGen.SourceHtmlString = totamt

                ' The file name carries the print time at seconds precision in 24-hour form, for
                ' example RES_05_03_24_14_07_09.pdf.
                Dim pdfFileName As String = "RES_" + DateTime.Now.ToString("dd_MM_yy_HH_mm_ss") + ".pdf"
                Response.ContentType = "application/pdf"
                ' "inline" asks the browser to show the PDF in place rather than download it.
                Response.AddHeader("content-disposition", "inline;filename=" + pdfFileName)

                Response.Write(pdfGen.GeneratePdfDocument(True))
                ' A non-empty ErrorString after generation is logged together with the complete
                ' HTML, so the exact input that failed can be seen in the log.
                If pdfGen.ErrorString <> "" Then

                    genFunction.AddToLogFile("PrintBill ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Html Content: " + totamt, Nothing, "", "")
                End If
                pdfGen.DebugMode = False
                ' These scripts run in the parent window: they show the main page container and
                ' hide the loading indicator once the PDF has been written.
                genFunction.RunScript(Me, "window.parent.$('#DivMainPage').css('display','');", True)
                genFunction.RunScript(Me, "window.parent.$('#divPageLoad').css('display','none');", True)
            End If

        Catch ex As Exception
            ' The exception is logged with the method name and raw request URL. Throw then
            ' rethrows it with its original stack trace, so the caller still sees the failure.
            genFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Current.Request.RawUrl, ex, "", "")
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Prints the detailed receipt from CashReceiptDetl.htm. The data and most steps match
    ''' PrintBill, with these differences: the print table is read only when a receipt row exists;
    ''' the receipt mode text also follows the upper-case flag; the customer token is "[Customer]";
    ''' the bill table is always drawn when detail rows exist; and "[total]"/"[Amt]" use the default
    ''' digit grouping.
    ''' </summary>
    Private Sub PrintBillDetail(ByVal rpcslno As String, ByVal mhCode As String)
        Dim dt As New DataTable
        Dim dt1 As DataTable
        Dim totamt As String = ""
        Dim genFunction As New GenFunction
        Dim reg As RegistrationBLL
        Dim insurance As New InsuranceBLL
        Dim str As New StringBuilder
        Dim totcharges As Double = 0.0
        Dim PANno As String
        Dim ReceiptMode As String = ""

        str.Append("")
        Try
            spTitle.InnerText = ""

            dt1 = New DataTable

            PANno = ""
            reg = New RegistrationBLL
            Dim path1 As String = Server.MapPath("~") + "\Html\"

            Dim fl As New FileInfo(path1 + "CashReceiptDetl.htm")

            Dim sr As StreamReader = fl.OpenText()
            totamt = Server.HtmlDecode(sr.ReadToEnd())

            sr.Close()

            genFunction.HospitalInformation(totamt, mhCode)

            ' When no receipt row comes back, the whole fill-and-print block is skipped and the
            ' response stays empty.
            dt = insurance.PrintCashReceipt(rpcslno, mhCode)
            If dt.Rows.Count > 0 Then
                Session("receiptnos") = dt.Rows(0)("RC_NO").ToString()
                totamt = totamt.Replace("[rcno]", dt.Rows(0)("RC_NO").ToString())
                totamt = totamt.Replace("[rcdate]", dt.Rows(0)("RCD_DATE").ToString())

                Dim objprinttbllist As PrintTableList = New PrintTableList
                Dim objtbl As PrintTable = New PrintTable
                ' The layout for the item list is parsed from the decoded template here, inside
                ' the row check, so a missing receipt skips the parse as well.
                objprinttbllist = genFunction.GetPrintTable(totamt)
                objtbl = objprinttbllist.GetPrintTable("[Item List]")

                dt1 = insurance.GetReceiptDetails(rpcslno, mhCode)
                Dim isUpperCaseEnable As Boolean = False
                If totamt.Contains("<!--[Uppercase=Y]-->") Then
                    isUpperCaseEnable = True
                End If
                ' The same first-match order as in PrintBill decides the mode, with each label
                ' upper-cased when the template flag is set (for example "CASH ,CARD"). There is
                ' no final Else here, so when all five amounts are zero no branch fills the mode
                ' tokens and they stay as written in the template.
                With dt.Rows(0)

                    If .Item("RCN_CASH") <> 0 And .Item("RCN_CHK") <> 0 Then
                        If .Item("RCN_CHK") <> 0 Then
                            ReceiptMode = "Cash ,Cheque"
                            If isUpperCaseEnable Then
                                ReceiptMode = StrConv(ReceiptMode, vbUpperCase)
                            End If

                            totamt = totamt.Replace("[Type]", ReceiptMode)
                            totamt = totamt.Replace("[No]", "Cheque No")
                            totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                            totamt = totamt.Replace("[Date]", "Cheque Date")
                            totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                            totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                            totamt = totamt.Replace("[Bank]", dt.Rows(0)("hosbank").ToString())
                            totamt = totamt.Replace("[depbank lbl]", "Cheque Issued Bank")
                            totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                            totamt = totamt.Replace("[Banklbl]", "Bank")
                            totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                        End If
                    ElseIf .Item("RCN_CHK") <> 0 Then
                        ReceiptMode = "Cheque"
                        If isUpperCaseEnable Then
                            ReceiptMode = StrConv(ReceiptMode, vbUpperCase)
                        End If

                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "Cheque No")
                        totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                        totamt = totamt.Replace("[Date]", "Cheque Date")
                        totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                        totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                        totamt = totamt.Replace("[Bank]", dt.Rows(0)("hosbank").ToString())
                        totamt = totamt.Replace("[depbank lbl]", "Cheque Issued Bank")
                        totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                        totamt = totamt.Replace("[Banklbl]", "Bank")
                        totamt = totamt.Replace("[AccountNolbl]", "Account No.")


                    ElseIf .Item("RCN_CASH") <> 0 And .Item("RCN_CARD") <> 0 Then

                        If .Item("RCN_CARD") <> 0 Then
                            ReceiptMode = "Cash ,Card"

                            If isUpperCaseEnable Then
                                ReceiptMode = StrConv(ReceiptMode, vbUpperCase)
                            End If

                            totamt = totamt.Replace("[Type]", ReceiptMode)
                            totamt = totamt.Replace("[No]", "Card No")
                            totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                            totamt = totamt.Replace("[Date]", "Card Date")
                            totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                            totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                            totamt = totamt.Replace("[Bank]", String.Empty)
                            totamt = totamt.Replace("[depbank lbl]", "Card Issued Bank")
                            totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                            totamt = totamt.Replace("[Banklbl]", "Bank")
                            totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                        End If
                    ElseIf .Item("RCN_CARD") <> 0 Then
                        ReceiptMode = "Card"

                        If isUpperCaseEnable Then
                            ReceiptMode = StrConv(ReceiptMode, vbUpperCase)
                        End If

                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "Card No")
                        totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                        totamt = totamt.Replace("[Date]", "Card Date")
                        totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                        totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                        totamt = totamt.Replace("[Bank]", String.Empty)
                        totamt = totamt.Replace("[depbank lbl]", "Card Issued Bank")
                        totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                        totamt = totamt.Replace("[Banklbl]", "Bank")
                        totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                    ElseIf .Item("RCN_CASH") <> 0 And .Item("RCN_DD") <> 0 Then
                        If .Item("RCN_DD") <> 0 Then
                            ReceiptMode = "Cash ,DD"

                            If isUpperCaseEnable Then
                                ReceiptMode = StrConv(ReceiptMode, vbUpperCase)
                            End If

                            totamt = totamt.Replace("[Type]", ReceiptMode)
                            totamt = totamt.Replace("[No]", "DD No")
                            totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                            totamt = totamt.Replace("[Date]", "DD Date")
                            totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                            totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                            totamt = totamt.Replace("[Bank]", dt.Rows(0)("hosbank").ToString())
                            totamt = totamt.Replace("[depbank lbl]", "DD Issued Bank")
                            totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                            totamt = totamt.Replace("[Banklbl]", "Bank")
                            totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                        End If
                    ElseIf .Item("RCN_DD") <> 0 Then
                        ReceiptMode = "DD"
                        If isUpperCaseEnable Then
                            ReceiptMode = StrConv(ReceiptMode, vbUpperCase)
                        End If

                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "DD No")
                        totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("RCC_CHQDDNO").ToString())
                        totamt = totamt.Replace("[Date]", "DD Date")
                        totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_chqdddate").ToString())
                        totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                        totamt = totamt.Replace("[Bank]", dt.Rows(0)("hosbank").ToString())
                        totamt = totamt.Replace("[depbank lbl]", "DD Issued Bank")
                        totamt = totamt.Replace("[depbank]", dt.Rows(0)("rcc_bank").ToString())
                        totamt = totamt.Replace("[Banklbl]", "Bank")
                        totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                    ElseIf .Item("RCN_CASH") <> 0 And .Item("RCN_NEFT") <> 0 Then
                        If .Item("RCN_NEFT") <> 0 Then
                            ReceiptMode = "Cash ,Transfer"
                            If isUpperCaseEnable Then
                                ReceiptMode = StrConv(ReceiptMode, vbUpperCase)
                            End If

                            totamt = totamt.Replace("[Type]", ReceiptMode)
                            totamt = totamt.Replace("[No]", "Ref No")
                            totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("rcc_neftrefno").ToString())
                            totamt = totamt.Replace("[Date]", "Date")
                            totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_neftdate").ToString())
                            totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                            totamt = totamt.Replace("[Bank]", dt.Rows(0)("rcc_neftbank").ToString())
                            totamt = totamt.Replace("[depbank lbl]", "Depositing Bank")
                            totamt = totamt.Replace("[depbank]", dt.Rows(0)("hosbank").ToString())
                            totamt = totamt.Replace("[Banklbl]", "Bank")
                            totamt = totamt.Replace("[AccountNolbl]", "Account No.")

                        End If
                    ElseIf .Item("RCN_NEFT") <> 0 Then
                        ReceiptMode = "Transfer"
                        If isUpperCaseEnable Then
                            ReceiptMode = StrConv(ReceiptMode, vbUpperCase)
                        End If

                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "Ref No")
                        totamt = totamt.Replace("[TypeNo]", dt.Rows(0)("rcc_neftrefno").ToString())
                        totamt = totamt.Replace("[Date]", "Date")
                        totamt = totamt.Replace("[TDATE]", dt.Rows(0)("rcd_neftdate").ToString())
                        totamt = totamt.Replace("[AccountNo]", dt.Rows(0)("rcc_accno").ToString())
                        totamt = totamt.Replace("[Bank]", dt.Rows(0)("rcc_neftbank").ToString())
                        totamt = totamt.Replace("[depbank lbl]", "Depositing Bank")
                        totamt = totamt.Replace("[depbank]", dt.Rows(0)("hosbank").ToString())
                        totamt = totamt.Replace("[Banklbl]", "Bank")
                        totamt = totamt.Replace("[AccountNolbl]", "Account No.")
                    ElseIf .Item("RCN_CASH") <> 0 Then
                        ReceiptMode = "Cash"
                        If isUpperCaseEnable Then
                            ReceiptMode = StrConv(ReceiptMode, vbUpperCase)
                        End If

                        totamt = totamt.Replace("[Type]", ReceiptMode)
                        totamt = totamt.Replace("[No]", "")
                        totamt = totamt.Replace("[TypeNo]", "")
                        totamt = totamt.Replace("[Date]", "")
                        totamt = totamt.Replace("[TDATE]", "")
                        totamt = totamt.Replace("[AccountNolbl]", "")
                        totamt = totamt.Replace("[Banklbl]", "")
                        totamt = totamt.Replace("[AccountNo]", "")
                        totamt = totamt.Replace("[Bank]", "")
                        totamt = totamt.Replace("[depbank lbl]", "")
                        totamt = totamt.Replace("[depbank]", "")
                    End If
                End With

                ' The remark is built the same way as in PrintBill and lower-cases the customer
                ' name.
                totamt = totamt.Replace("[Remarks]", "Receipt Collection with " + dt.Rows(0)("cuc_name").ToString().ToLower() + " on " + dt.Rows(0)("RCD_DATE").ToString())
                ' A non-null customer name is always upper-cased here, whatever the template's
                ' upper-case flag says. A null name is converted to an empty string, so
                ' "[Customer]" is blanked.
                If Not IsDBNull(dt.Rows(0)("cuc_name")) Then
                    totamt = totamt.Replace("[Customer]", StrConv(dt.Rows(0)("cuc_name").ToString(), vbUpperCase))
                Else
                    totamt = totamt.Replace("[Customer]", StrConv(dt.Rows(0)("cuc_name").ToString(), vbProperCase))
                End If

                If Not IsDBNull(dt.Rows(0)("RCC_PTNO")) Then
                    totamt = totamt.Replace("[Patient ID]", dt.Rows(0)("RCC_PTNO").ToString())
                Else
                    totamt = totamt.Replace("[Patient ID]", String.Empty)
                End If

                If Not IsDBNull(dt.Rows(0)("PtFullName")) Then
                    If isUpperCaseEnable Then
                        totamt = totamt.Replace("[PatientName]", StrConv(dt.Rows(0)("PtFullName").ToString(), vbUpperCase))
                    Else
                        totamt = totamt.Replace("[PatientName]", StrConv(dt.Rows(0)("PtFullName").ToString(), vbProperCase))
                    End If
                Else
                    totamt = totamt.Replace("[PatientName]", String.Empty)

                End If

                Dim age As String = ""
                If Not IsDBNull(dt.Rows(0)("PtAge")) Then
                    age = dt.Rows(0)("PtAge")
                End If
                Dim sex As String = ""
                If Not IsDBNull(dt.Rows(0)("PTC_SEX")) Then
                    If dt.Rows(0)("PTC_SEX") = "F" Then
                        sex = "Female"
                    ElseIf dt.Rows(0)("PTC_SEX") = "M" Then
                        sex = "Male"
                    Else
                        sex = "Other"
                    End If

                End If

                If isUpperCaseEnable Then
                    sex = StrConv(sex, vbUpperCase)
                End If

                age = IIf(age <> "", age & "/" & sex, sex)

                totamt = totamt.Replace("[Age]", age)
                Dim addr As String = ""
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD1")) Then
                    addr = dt.Rows(0)("PTC_LOADD1")
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD2")) Then
                    addr = IIf(addr <> "", addr + "," & dt.Rows(0)("PTC_LOADD2"), dt.Rows(0)("PTC_LOADD2"))
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD3")) Then
                    addr = IIf(addr <> "", addr + "," & dt.Rows(0)("PTC_LOADD3"), dt.Rows(0)("PTC_LOADD3"))
                End If
                If Not IsDBNull(dt.Rows(0)("PTC_LOADD4")) Then
                    addr = IIf(addr <> "", addr + "," & dt.Rows(0)("PTC_LOADD4"), dt.Rows(0)("PTC_LOADD4"))
                End If
                If isUpperCaseEnable Then
                    addr = StrConv(addr, vbUpperCase)
                End If

                If addr <> "" Then
                    totamt = totamt.Replace("[Address]", addr)
                Else
                    totamt = totamt.Replace("[Address]", String.Empty)
                End If

                If Not IsDBNull(dt.Rows(0)("PTC_MOBILE")) Then
                    totamt = totamt.Replace("[Mobile]", StrConv(dt.Rows(0)("PTC_MOBILE").ToString(), vbProperCase))
                Else
                    totamt = totamt.Replace("[Mobile]", String.Empty)
                End If

                ' This lookup uses the RegistrationBLL instance created at the start of the
                ' method, and runs only when "[PANCARD]" appears in the template.
                If totamt.IndexOf("[PANCARD]") <> -1 Then
                    PANno = reg.GetPANCardDetails(dt.Rows(0)("PT_NO").ToString())
                    totamt = totamt.Replace("[PAN]", PANno)
                Else
                    totamt = totamt.Replace("[PAN]", String.Empty)
                End If
                totcharges = dt.Rows(0)("rcn_neft") + dt.Rows(0)("RCN_CARD") + dt.Rows(0)("RCN_CASH") + dt.Rows(0)("RCN_CHK") + dt.Rows(0)("RCN_DD")
                ' Unlike PrintBill, the grouping argument is TriState.UseDefault, so grouping
                ' follows the server's regional settings. Under a culture that groups thousands,
                ' 12345.5 with two decimals prints as "12,345.50". Row and footer cells below
                ' still pass TriState.False and print without grouping.
                totamt = totamt.Replace("[total]", FormatNumber(totcharges, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))
                totamt = totamt.Replace("[Amt]", FormatNumber(totcharges, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.UseDefault))


                ' No WithBill check applies here: the table is drawn whenever GetReceiptDetails
                ' returns rows, and the token is cleared otherwise.
                If dt1 IsNot Nothing Then
                    If dt1.Rows.Count > 0 Then
                        str.AppendLine("<table id='tblproList'  cellspacing='0' cellpadding='0' style='" & objtbl.TableStyle & "'>")
                        str.AppendLine("<thead>")
                        str.AppendLine("      <tr style='" & objtbl.HeaderRowStyle & "' >")
                        For Each field As PrintField In objtbl.Fields
                            If field.Visible = True Then
                                str.AppendLine("        <th style='" & field.HeaderStyle & objtbl.HeaderDefaultCellStyle & "'>" & field.Title & "</th>")
                            End If
                        Next
                        str.AppendLine("</tr>")
                        str.AppendLine("</thead>")
                        str.AppendLine("<tbody>")
                        Dim cnt1 As Integer = 0
                        Dim tdisc As Double = 0.0
                        Dim tds As Double = 0.0
                        Dim tamt As Double = 0.0
                        For c As Integer = 0 To dt1.Rows.Count - 1

                            str.AppendLine("      <tr  style='" & objtbl.ItemRowStyle & "'>")
                            cnt1 = cnt1 + 1

                            tdisc = tdisc + IIf(Not IsDBNull(dt1.Rows(c)("RDN_DISCOUNT")), dt1.Rows(c)("RDN_DISCOUNT"), 0)
                            tds = tds + IIf(Not IsDBNull(dt1.Rows(c)("RSN_TDS")), dt1.Rows(c)("RSN_TDS"), 0)
                            tamt = tamt + IIf(Not IsDBNull(dt1.Rows(c)("RCN_AMOUNT")), dt1.Rows(c)("RCN_AMOUNT"), 0)

                            For Each field As PrintField In objtbl.Fields
                                If field.Visible = True Then
                                    Select Case field.Id
                                        Case "Sl#"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & cnt1 & "</td>")
                                        Case "Bill Details"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & StrConv(dt1.Rows(c)("BILLDESC").ToString, vbProperCase) & "</td>")
                                        Case "Bill No"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & dt1.Rows(c)("BILLNO").ToString & "</td>")
                                        Case "Bill Date"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & If(IsDBNull(dt1.Rows(c)("bILlDATE")), "", New GenFunction().GetDateString(dt1.Rows(c)("bILlDATE"), "dd/MM/yyyy")) & "</td>")
                                        Case "Patient No"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & dt1.Rows(c)("Pt_No").ToString & "</td>")
                                        Case "Patient Name"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & dt1.Rows(c)("Ptc_Ptname").ToString & "</td>")
                                        Case "Discount"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & FormatNumber(dt1.Rows(c)("RDN_DISCOUNT").ToString, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")
                                        Case "Amount"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & FormatNumber(dt1.Rows(c)("RCN_AMOUNT").ToString, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")
                                    End Select
                                End If
                            Next

                            str.AppendLine("</tr>")
                        Next
                        str.AppendLine("</tbody>")

                        str.AppendLine("      <tr  style='" & objtbl.FooterRowStyle & "'>")
                        For Each field As PrintField In objtbl.Fields
                            If field.Visible = True Then
                                Select Case field.Id
                                    Case "Bill Date"
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'>Total</td>")
                                    Case "Discount"
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'>" & FormatNumber(tdisc, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")
                                    Case "Amount"
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'>" & FormatNumber(tamt, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")
                                    Case Else
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'></td>")

                                End Select
                            End If

                        Next

                        str.AppendLine("      </tr>")
                        str.AppendLine("</table>")
                        totamt = totamt.Replace("[Item List]", str.ToString)

                    End If
                End If
                totamt = totamt.Replace("[Item List]", String.Empty)


                ' TDS is filled after the item list here. The order does not change the output,
                ' because "[TDS]" is not part of the generated table markup.
                If Not IsDBNull(dt.Rows(0)("RCN_TDS")) Then
                    totamt = totamt.Replace("[TDS]", FormatNumber(dt.Rows(0)("RCN_TDS"), CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False))
                Else
                    totamt = totamt.Replace("[TDS]", FormatNumber(0, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False))
                End If


                totamt = totamt.Replace("[user]", dt.Rows(0)("USC_NAME").ToString())
                totamt = totamt.Replace("[PrintDate]", DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture))
                totamt = totamt.Replace("[counter]", dt.Rows(0)("CNC_DESC").ToString())
                Dim amountInWords As String
                ' The amount in words uses the rounded Long value of the summed payment columns,
                ' as in PrintBill.
                amountInWords = GetInWords(CType(totcharges, Long))
                totamt = totamt.Replace("[rupees]", amountInWords)

                Dim pdfGen As PDFGenerator = New PDFGenerator
                pdfGen.SourceHtmlString = totamt

                Dim pdfFileName As String = "RES_" + DateTime.Now.ToString("dd_MM_yy_HH_mm_ss") + ".pdf"
                Response.ContentType = "application/pdf"
                Response.AddHeader("content-disposition", "inline;filename=" + pdfFileName)

                Response.Write(pdfGen.GeneratePdfDocument(True))
                If pdfGen.ErrorString <> "" Then

                    genFunction.AddToLogFile("PrintBill ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Html Content: " + totamt, Nothing, "", "")
                End If
                pdfGen.DebugMode = False
                genFunction.RunScript(Me, "window.parent.$('#DivMainPage').css('display','');", True)
                genFunction.RunScript(Me, "window.parent.$('#divPageLoad').css('display','none');", True)
            End If

        Catch ex As Exception
            genFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Current.Request.RawUrl, ex, "", "")
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Spells a whole number in words using crore/lakh grouping with the hdncurrency.Value text in
    ''' front. It works on the digit string: the length picks a block, and each block slices fixed
    ''' positions into two-digit groups plus a single hundreds digit. Example: 12345 gives
    ''' hdncurrency.Value &amp; "  Twelve Thousand Three Hundred Forty Five  Only ". Numbers of 12
    ''' or more digits send their leading digits to GetSubInWords and spell the last nine here.
    ''' </summary>
    Public Function GetInWords(ByVal num As Long) As String
        ' With On Error Resume Next, a runtime error skips the failing statement and execution
        ' continues. The function therefore always returns whatever text has been built so far
        ' instead of throwing.
        On Error Resume Next
        ' A new TextBox is used only as a holder for the digit text. Its Text is read by length
        ' and Mid slices, and it is rewritten when long numbers are trimmed.
        Dim objtexts As New TextBox
        Dim num3 As Long
        Dim sword As String = ""
        objtexts.Text = num.ToString()


        ' For 12 or more digits, everything except the last nine digits goes to GetSubInWords, and
        ' Text is cut to those last nine. Example: 123456789012 sends 123, giving "One Hundred
        ' Twenty Three Billions And ", and leaves "456789012" for the nine-digit block below.
        If Len(objtexts.Text) > 11 Then
            sword = GetSubInWords(CType(Mid(objtexts.Text, 1, Len(objtexts.Text) - 9), Long))
            objtexts.Text = Mid(objtexts.Text, Len(objtexts.Text) - 9 + 1, 9)

        End If
        ' Eleven digits are read as groups at positions 1-2 (Billion), 3-4 (Crores), 5-6 (Lakhs),
        ' 7-8 (Thousand), 9 (Hundred) and 10-11 (units). A group of zero adds nothing, so
        ' 10000000005 reads "Ten Billion Five".
        If Len(objtexts.Text) = 11 Then
            sword = sword & hdncurrency.Value & "  "
            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            ' A group of 20 or more is spelled as its tens word plus its units word. Example: 47
            ' gives GetTwenty(4) "Forty" and GetTens(7) "Seven". Groups from 1 to 19 use GetTens
            ' directly, so 15 gives "Fifteen".
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Billion "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Billion "
            End If

            num3 = CType(Mid(objtexts.Text, 3, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Crores "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Crores "
            End If
            num3 = CType(Mid(objtexts.Text, 5, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakhs "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakhs "
            End If
            num3 = CType(Mid(objtexts.Text, 7, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            ' The hundreds position is a single digit, so its value is at most 9 and it always
            ' takes the GetTens branch. Example: "6" gives "Six Hundred ".
            num3 = CType(Mid(objtexts.Text, 9, 1), Long)
            If (num3 >= 20) Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If

            num3 = CType(Mid(objtexts.Text, 10, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword + " Only "
        End If

        ' Ten digits put one digit in the Billion place, then two-digit groups at 2-3, 4-5 and
        ' 6-7, the hundreds digit at 8, and the units at 9-10.
        If Len(objtexts.Text) = 10 Then
            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            sword = sword & hdncurrency.Value & "  "
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Billion "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Billion "
            End If

            num3 = CType(Mid(objtexts.Text, 2, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Crores "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Crores "
            End If
            num3 = CType(Mid(objtexts.Text, 4, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakhs "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakhs "
            End If
            num3 = CType(Mid(objtexts.Text, 6, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 8, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If


            num3 = CType(Mid(objtexts.Text, 9, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If

            sword = sword & "  Only "
        End If

        ' Nine-digit block: Crores from positions 1-2, Lakhs 3-4, Thousand 5-6, Hundred 7, units
        ' 8-9. The trimmed tail of long numbers also lands here. Example: "456789012" gives "Forty
        ' Five Crores Sixty Seven Lakhs Eighty Nine Thousand Twelve". The zero hundreds digit adds
        ' nothing.
        If Len(objtexts.Text) = 9 Then
            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            sword = sword & hdncurrency.Value & "  "
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Crores "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Crores "
            End If

            num3 = CType(Mid(objtexts.Text, 3, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakhs "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakhs "
            End If
            num3 = CType(Mid(objtexts.Text, 5, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 7, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If

            num3 = CType(Mid(objtexts.Text, 8, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & "  Only "
        End If

        ' Eight digits put one digit in the crore place. The two-digit lakh group uses the
        ' singular "Lakh" here, while the nine-digit block uses "Lakhs".
        If Len(objtexts.Text) = 8 Then

            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            sword = sword & hdncurrency.Value & "  "
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Crores "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Crores "
            End If

            num3 = CType(Mid(objtexts.Text, 2, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakh "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakh "
            End If
            num3 = CType(Mid(objtexts.Text, 4, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 6, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If

            num3 = CType(Mid(objtexts.Text, 7, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Only "
        End If

        ' Seven-digit example: 1234567 gives "Twelve Lakh Thirty Four Thousand Five Hundred Sixty
        ' Seven" followed by " Only ".
        If Len(objtexts.Text) = 7 Then

            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            sword = sword & hdncurrency.Value & "  "
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakh "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakh "
            End If

            num3 = CType(Mid(objtexts.Text, 3, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If

            num3 = CType(Mid(objtexts.Text, 5, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If

            num3 = CType(Mid(objtexts.Text, 6, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Only "
        End If


        ' Six digits: one lakh digit, a thousand pair at 2-3, the hundreds digit at 4 and units at
        ' 5-6. Example: 250000 gives "Two Lakh Fifty Thousand".
        If Len(objtexts.Text) = 6 Then

            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            sword = sword & hdncurrency.Value & "  "
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakh "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakh "
            End If

            num3 = CType(Mid(objtexts.Text, 2, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 4, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 5, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & "  Only "
        End If


        ' Five digits: thousand pair at 1-2, hundreds digit at 3, units at 4-5. The units pair 45
        ' gives "Forty Five", while 05 converts to 5 and gives "Five".
        If Len(objtexts.Text) = 5 Then
            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            sword = sword & hdncurrency.Value & "  "
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 3, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 4, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If

            sword = sword & "  Only "
        End If

        ' Four digits: one thousand digit, one hundreds digit, units at 3-4. Example: 1500 gives
        ' "One Thousand Five Hundred"; the zero units pair adds nothing.
        If Len(objtexts.Text) = 4 Then
            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            sword = sword & hdncurrency.Value & "  "
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 2, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 3, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & "  Only "
        End If


        ' Three digits: hundreds digit plus the units pair. Example: 305 gives "Three Hundred
        ' Five".
        If Len(objtexts.Text) = 3 Then
            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            sword = sword & hdncurrency.Value & "  "
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 2, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Only "
        End If


        ' One or two digits are spelled as a single group. For 0 no word is added, so the result
        ' is just the currency text, spaces and "Only".
        If (Len(objtexts.Text) = 2 Or Len(objtexts.Text) = 1) Then

            sword = sword & hdncurrency.Value & "  "
            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & "  Only "
        End If
        ' An empty digit string gives an empty result instead of the currency text.
        If (Len(objtexts.Text) = 0) Then

            sword = ""
        End If
        Return sword
    End Function
    ''' <summary>
    ''' Words for 0 to 19, used for every group below 20 and for the units digit of larger groups.
    ''' Zero and any value outside 0 to 19 return "", which is how zero groups disappear from the
    ''' spelled text.
    ''' </summary>
    Public Function GetTens(ByVal num As Integer) As String
        On Error Resume Next
        Select Case num
            Case 0
                GetTens = ""
            Case 1
                GetTens = "One"
            Case 2
                GetTens = "Two"
            Case 3
                GetTens = "Three"
            Case 4
                GetTens = "Four"
            Case 5
                GetTens = "Five"
            Case 6
                GetTens = "Six"
            Case 7
                GetTens = "Seven"
            Case 8
                GetTens = "Eight"
            Case 9
                GetTens = "Nine"
            Case 10
                GetTens = "Ten"
            Case 11
                GetTens = "Eleven"
            Case 12
                GetTens = "Twelve"
            Case 13
                GetTens = "Thirteen"
            Case 14
                GetTens = "Fourteen"
            Case 15
                GetTens = "Fifteen"
            Case 16
                GetTens = "Sixteen"
            Case 17
                GetTens = "Seventeen"
            Case 18
                GetTens = "Eighteen"
            Case 19
                GetTens = "Nineteen"
            Case Else
                GetTens = ""
        End Select
    End Function
    ''' <summary>
    ''' Tens words indexed by the tens digit. The callers pass num3 \ 10 for a group of 20 or more,
    ''' so the argument is 2 to 9 and returns "Twenty" to "Ninety". Any other value returns "" or
    ''' "One" as listed.
    ''' </summary>
    Public Function GetTwenty(ByVal num As Integer) As String
        On Error Resume Next
        Select Case num
            Case 0
                GetTwenty = ""
            Case 1
                GetTwenty = "One"
            Case 2
                GetTwenty = "Twenty"
            Case 3
                GetTwenty = "Thirty"
            Case 4
                GetTwenty = "Forty"
            Case 5
                GetTwenty = "Fifty"
            Case 6
                GetTwenty = "Sixty"
            Case 7
                GetTwenty = "Seventy"
            Case 8
                GetTwenty = "Eighty"
            Case 9
                GetTwenty = "Ninety"
            Case Else
                GetTwenty = ""
        End Select
    End Function
    ''' <summary>
    ''' Spells the leading digits that GetInWords cut off numbers of 12 or more digits. It uses the
    ''' same position layout per length, but with no currency prefix, and every length block ends
    ''' with " Billions And " so the nine-digit tail can follow. Example: 123 gives "One Hundred
    ''' Twenty Three Billions And ".
    ''' </summary>
    Public Function GetSubInWords(ByVal num As Long) As String
        On Error Resume Next
        Dim objtexts As New TextBox
        Dim num3 As Long
        Dim sword As String = ""
        objtexts.Text = num.ToString()
        ' Eleven leading digits occur only for inputs of 20 digits, which is beyond the range of
        ' Long, so from GetInWords the shorter blocks below are the ones reached.
        If Len(objtexts.Text) = 11 Then
            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Billion "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Billion "
            End If
            num3 = CType(Mid(objtexts.Text, 3, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Crores "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Crores "
            End If
            num3 = CType(Mid(objtexts.Text, 5, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakhs "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakhs "
            End If
            num3 = CType(Mid(objtexts.Text, 7, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 9, 1), Long)
            If (num3 >= 20) Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 10, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If

            ' The joining suffix is added even when every group of this block is zero, so the
            ' caller's tail always follows " Billions And ".
            sword = sword & " Billions And "
        End If

        If Len(objtexts.Text) = 10 Then
            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Billion "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Billion "
            End If
            num3 = CType(Mid(objtexts.Text, 2, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Crores "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Crores "
            End If
            num3 = CType(Mid(objtexts.Text, 4, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakhs "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakhs "
            End If
            num3 = CType(Mid(objtexts.Text, 6, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 8, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If


            num3 = CType(Mid(objtexts.Text, 9, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Billions And "
        End If

        If Len(objtexts.Text) = 9 Then
            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Crores "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Crores "
            End If

            num3 = CType(Mid(objtexts.Text, 3, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakhs "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakhs "
            End If
            num3 = CType(Mid(objtexts.Text, 5, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 7, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 8, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Billions And "
        End If

        If Len(objtexts.Text) = 8 Then
            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Crores "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Crores "
            End If
            num3 = CType(Mid(objtexts.Text, 2, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakh "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakh "
            End If
            num3 = CType(Mid(objtexts.Text, 4, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 6, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 7, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Billions And "
        End If

        If Len(objtexts.Text) = 7 Then
            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakh "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakh "
            End If

            num3 = CType(Mid(objtexts.Text, 3, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If

            num3 = CType(Mid(objtexts.Text, 5, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 6, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Billions And "
        End If

        If Len(objtexts.Text) = 6 Then
            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Lakh "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Lakh "
            End If
            num3 = CType(Mid(objtexts.Text, 2, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If

            num3 = CType(Mid(objtexts.Text, 4, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If

            num3 = CType(Mid(objtexts.Text, 5, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Billions And "
        End If

        If Len(objtexts.Text) = 5 Then
            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 3, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 4, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If

            sword = sword & " Billions And "
        End If

        If Len(objtexts.Text) = 4 Then
            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Thousand "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Thousand "
            End If
            num3 = CType(Mid(objtexts.Text, 2, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 3, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Billions And "
        End If

        If Len(objtexts.Text) = 3 Then
            num3 = CType(Mid(objtexts.Text, 1, 1), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
                sword = sword & " Hundred "
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
                sword = sword & " Hundred "
            End If
            num3 = CType(Mid(objtexts.Text, 2, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Billions And "
        End If

        ' One or two leading digits, as for a 12- or 13-digit input. Example: 12 gives "Twelve
        ' Billions And ".
        If (Len(objtexts.Text) = 2 Or Len(objtexts.Text) = 1) Then
            num3 = CType(Mid(objtexts.Text, 1, 2), Long)
            If num3 >= 20 Then
                sword = sword & GetTwenty(CType(num3 \ 10, Integer))
                sword = sword & " " & GetTens(CType(num3 Mod 10, Integer))
            ElseIf num3 > 0 Then
                sword = sword & GetTens(CType(num3, Integer))
            End If
            sword = sword & " Billions And "
        End If
        If (Len(objtexts.Text) = 0) Then

            sword = ""
        End If
        Return sword
    End Function

    ''' <summary>
    ''' Prints a refund slip from CreditRefund.html. Header fields come from the first row returned
    ''' by PrintCashReceipt. The item table then has one line per returned row, each showing the
    ''' refund mode, reference, date and amount. The footer and the amount in words use the total of
    ''' all refund mode amounts over every row. Unlike the receipt printers, there is no upper-case
    ''' handling.
    ''' </summary>
    Private Sub PrintRefundAdvance(ByVal rpcslno As String, ByVal mhCode As String)
        Dim dt As New DataTable
        Dim totamt As String = ""
        Dim genFunction As New GenFunction
        Dim reg As RegistrationBLL
        Dim insurance As New InsuranceBLL
        Dim str As New StringBuilder

        str.Append("")
        Try
            spTitle.InnerText = ""

            Dim path1 As String = Server.MapPath("~") + "\Html\"

            ' A missing template makes OpenText throw, which is logged and rethrown by the Catch
            ' at the end.
            Dim fl As New FileInfo(path1 + "CreditRefund.html")

            Dim sr As StreamReader = fl.OpenText()
            totamt = Server.HtmlDecode(sr.ReadToEnd())

            sr.Close()

            genFunction.HospitalInformation(totamt, mhCode)

            dt = insurance.PrintCashReceipt(rpcslno, mhCode)

            Dim objprinttbllist As PrintTableList = New PrintTableList
            Dim objtbl As PrintTable = New PrintTable
            objprinttbllist = genFunction.GetPrintTable(totamt)
            objtbl = objprinttbllist.GetPrintTable("[Item List]")

            Dim PanNumber As String = ""
            reg = New RegistrationBLL
            Dim totalAdvancereceived As Double = 0.0
            ' Without rows nothing is filled or written. With rows, the first row gives the
            ' receipt number, customer, patient and refund header values.
            If dt.Rows.Count > 0 Then
                Dim refundamount As Double = 0.0
                Session("receiptnos") = dt.Rows(0)("RC_NO").ToString()
                totamt = totamt.Replace("[rcno]", dt.Rows(0)("RC_NO").ToString())
                totamt = totamt.Replace("[rcdate]", dt.Rows(0)("RCD_DATE").ToString())

                With dt.Rows(0)
                    ' Both branches apply proper case; for a null name the text is empty, so
                    ' "[Customer]" is blanked.
                    If Not IsDBNull(dt.Rows(0)("cuc_name")) Then
                        totamt = totamt.Replace("[Customer]", StrConv(dt.Rows(0)("cuc_name").ToString(), vbProperCase))
                    Else
                        totamt = totamt.Replace("[Customer]", StrConv(dt.Rows(0)("cuc_name").ToString(), vbProperCase))

                    End If
                    If Not IsDBNull(dt.Rows(0)("RCC_PTNO")) Then

                        totamt = totamt.Replace("[Patient ID]", dt.Rows(0)("RCC_PTNO").ToString())
                    Else
                        totamt = totamt.Replace("[Patient ID]", String.Empty)
                    End If

                    If Not IsDBNull(dt.Rows(0)("PtFullName")) Then
                        totamt = totamt.Replace("[PatientName]", StrConv(dt.Rows(0)("PtFullName").ToString(), vbProperCase))
                    Else
                        totamt = totamt.Replace("[PatientName]", String.Empty)

                    End If

                    ' Age and sex combine as in the receipt printers. Example: "34" and "F" give
                    ' "34/Female". Case is not changed here.
                    Dim age As String = ""
                    If Not IsDBNull(dt.Rows(0)("PtAge")) Then
                        age = dt.Rows(0)("PtAge")
                    End If
                    Dim sex As String = ""
                    If Not IsDBNull(dt.Rows(0)("PTC_SEX")) Then
                        If dt.Rows(0)("PTC_SEX") = "F" Then
                            sex = "Female"
                        ElseIf dt.Rows(0)("PTC_SEX") = "M" Then
                            sex = "Male"
                        Else
                            sex = "Other"
                        End If
                    End If
                    age = IIf(age <> "", age & "/" & sex, sex)

                    totamt = totamt.Replace("[Age]", age)

                    ' Address lines are joined with commas, skipping nulls, and printed without
                    ' case conversion.
                    Dim addr As String = ""
                    If Not IsDBNull(dt.Rows(0)("PTC_LOADD1")) Then
                        addr = dt.Rows(0)("PTC_LOADD1")
                    End If
                    If Not IsDBNull(dt.Rows(0)("PTC_LOADD2")) Then
                        addr = IIf(addr <> "", addr + "," & dt.Rows(0)("PTC_LOADD2"), dt.Rows(0)("PTC_LOADD2"))
                    End If
                    If Not IsDBNull(dt.Rows(0)("PTC_LOADD3")) Then
                        addr = IIf(addr <> "", addr + "," & dt.Rows(0)("PTC_LOADD3"), dt.Rows(0)("PTC_LOADD3"))
                    End If
                    If Not IsDBNull(dt.Rows(0)("PTC_LOADD4")) Then
                        addr = IIf(addr <> "", addr + "," & dt.Rows(0)("PTC_LOADD4"), dt.Rows(0)("PTC_LOADD4"))
                    End If
                    If addr <> "" Then
                        totamt = totamt.Replace("[Address]", addr)
                    Else
                        totamt = totamt.Replace("[Address]", String.Empty)
                    End If
                    If Not IsDBNull(dt.Rows(0)("PTC_MOBILE")) Then
                        totamt = totamt.Replace("[Mobile]", StrConv(dt.Rows(0)("PTC_MOBILE").ToString(), vbProperCase))
                    Else
                        totamt = totamt.Replace("[Mobile]", String.Empty)
                    End If

                    ' The PAN lookup by PT_NO runs only when the template contains "[PANCARD]";
                    ' otherwise "[PAN]" is blanked.
                    If totamt.IndexOf("[PANCARD]") <> -1 Then
                        PanNumber = reg.GetPANCardDetails(dt.Rows(0)("PT_NO").ToString())
                        totamt = totamt.Replace("[PAN]", PanNumber)
                    Else
                        totamt = totamt.Replace("[PAN]", String.Empty)
                    End If

                    If Not IsDBNull(dt.Rows(0)("RCN_TDS")) Then
                        totamt = totamt.Replace("[TDS]", FormatNumber(dt.Rows(0)("RCN_TDS"), CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False))
                    Else
                        totamt = totamt.Replace("[TDS]", FormatNumber(0, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False))
                    End If
                    ' The refund date is formatted as dd/MM/yyyy through GenFunction; a null date
                    ' blanks the slot.
                    If Not IsDBNull(dt.Rows(0)("RFD_DATE")) Then

                        totamt = totamt.Replace("[rfdate]", New GenFunction().GetDateString(dt.Rows(0)("RFD_DATE"), "dd/MM/yyyy"))
                    Else
                        totamt = totamt.Replace("[rfdate]", String.Empty)
                    End If
                    ' "[hidepatient]" becomes "1" only when patientadvance is exactly "Y", and "0"
                    ' for any other value or null. The template can use this flag to switch
                    ' patient details on or off.
                    If Not IsDBNull(dt.Rows(0)("patientadvance")) Then
                        If dt.Rows(0)("patientadvance") = "Y" Then
                            totamt = totamt.Replace("[hidepatient]", "1")
                        Else
                            totamt = totamt.Replace("[hidepatient]", "0")
                        End If

                    Else
                        totamt = totamt.Replace("[hidepatient]", "0")
                    End If
                End With

                If dt IsNot Nothing Then
                    If dt.Rows.Count > 0 Then
                        str.AppendLine("<table id='tblproList'  cellspacing='0' cellpadding='0' style='" & objtbl.TableStyle & "'>")
                        str.AppendLine("<thead>")
                        str.AppendLine("      <tr style='" & objtbl.HeaderRowStyle & "' >")
                        For Each field As PrintField In objtbl.Fields
                            If field.Visible = True Then
                                str.AppendLine("        <th style='" & field.HeaderStyle & objtbl.HeaderDefaultCellStyle & "'>" & field.Title & "</th>")
                            End If
                        Next
                        str.AppendLine("</tr>")
                        str.AppendLine("</thead>")
                        str.AppendLine("<tbody>")
                        ' Each refund row's mode text and amount are built fresh, while
                        ' totalAdvancereceived keeps adding across all rows for the footer and the
                        ' words.
                        Dim cnt1 As Integer = 0
                        Dim refundbank As String = ""
                        For c As Integer = 0 To dt.Rows.Count - 1
                            Dim refundtype As String = ""
                            ' A null refund bank becomes "", and then no "/bank" suffix is added
                            ' to cheque, card or DD modes.
                            refundbank = IIf(Not IsDBNull(dt.Rows(c)("refhosbank")), dt.Rows(c)("refhosbank"), "")
                            str.AppendLine("      <tr  style='" & objtbl.ItemRowStyle & "'>")
                            cnt1 = cnt1 + 1
                            ' The four refund mode columns are summed with nulls as 0. Example:
                            ' row one cash 300, row two cheque 2000 gives a net refund of 2300.
                            totalAdvancereceived = totalAdvancereceived + IIf(Not IsDBNull(dt.Rows(c)("RFN_CASH")), dt.Rows(c)("RFN_CASH"), 0)
                            totalAdvancereceived = totalAdvancereceived + IIf(Not IsDBNull(dt.Rows(c)("RFN_CHK")), dt.Rows(c)("RFN_CHK"), 0)
                            totalAdvancereceived = totalAdvancereceived + IIf(Not IsDBNull(dt.Rows(c)("RFN_CARD")), dt.Rows(c)("RFN_CARD"), 0)
                            totalAdvancereceived = totalAdvancereceived + IIf(Not IsDBNull(dt.Rows(c)("RFN_DD")), dt.Rows(c)("RFN_DD"), 0)
                            ' Positive amounts are checked in the order cash, cheque, card, DD,
                            ' and the mode text grows with each one. Example: cash 300 and card
                            ' 200 with bank "XYZ Bank" gives "Cash,Card/XYZ Bank". Each later
                            ' positive mode overwrites refundamount, so that row shows 200. Val
                            ' reads the number from the value's text.
                            If Not IsDBNull(dt.Rows(c)("RFN_CASH")) Then
                                If Val(dt.Rows(c)("RFN_CASH")) > 0 Then
                                    refundtype = "Cash"
                                    refundamount = dt.Rows(c)("RFN_CASH")

                                End If
                            End If
                            If Not IsDBNull(dt.Rows(c)("RFN_CHK")) Then
                                If Val(dt.Rows(c)("RFN_CHK")) > 0 Then
                                    refundtype = IIf(refundtype <> "", refundtype + ",Cheque", "Cheque")
                                    If refundbank <> "" Then
                                        refundtype = IIf(refundtype <> "", refundtype + "/" + refundbank, refundtype)
                                    End If

                                    refundamount = dt.Rows(c)("RFN_CHK")

                                End If

                            End If

                            If Not IsDBNull(dt.Rows(c)("RFN_CARD")) Then
                                If Val(dt.Rows(c)("RFN_CARD")) > 0 Then
                                    refundtype = IIf(refundtype <> "", refundtype + ",Card", "Card")
                                    If refundbank <> "" Then
                                        refundtype = IIf(refundtype <> "", refundtype + "/" + refundbank, refundtype)
                                    End If
                                    refundamount = dt.Rows(c)("RFN_CARD")
                                End If
                            End If

                            If Not IsDBNull(dt.Rows(c)("RFN_DD")) Then
                                If Val(dt.Rows(c)("RFN_DD")) > 0 Then
                                    refundtype = IIf(refundtype <> "", refundtype + ",DD", "DD")
                                    If refundbank <> "" Then
                                        refundtype = IIf(refundtype <> "", refundtype + "/" + refundbank, refundtype)
                                    End If
                                    refundamount = dt.Rows(c)("RFN_DD")
                                End If
                            End If
                            ' Row cells are chosen by field Id. A null reference number or date
                            ' prints an empty cell.
                            For Each field As PrintField In objtbl.Fields
                                If field.Visible = True Then
                                    Select Case field.Id
                                        Case "Sl#"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & cnt1 & "</td>")
                                        Case "RefundMode"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & refundtype & "</td>")
                                        Case "RefNo"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & IIf(IsDBNull(dt.Rows(c)("RFC_CHQDDNO")), "", dt.Rows(c)("RFC_CHQDDNO")) & "</td>")
                                        Case "Date"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & If(IsDBNull(dt.Rows(c)("RFD_DATE")), "", New GenFunction().GetDateString(dt.Rows(c)("RFD_DATE"), "dd/MM/yyyy")) & "</td>")
                                        Case "Amount"
                                            str.AppendLine("<td style='" & field.ItemStyle & objtbl.ItemDefaultCellStyle & "'>" & FormatNumber(refundamount, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")

                                    End Select
                                End If
                            Next

                            str.AppendLine("</tr>")
                        Next
                        str.AppendLine("</tbody>")

                        ' The footer puts "Net Refund" under the Date column and the summed refund
                        ' under Amount. Every other visible field gets an empty cell so the footer
                        ' lines up with the header.
                        str.AppendLine("      <tr  style='" & objtbl.FooterRowStyle & "'>")
                        For Each field As PrintField In objtbl.Fields
                            If field.Visible = True Then
                                Select Case field.Id
                                    Case "Date"
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'>Net Refund</td>")
                                    Case "Amount"
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'>" & FormatNumber(totalAdvancereceived, CType(decimalCount, Integer), TriState.UseDefault, TriState.UseDefault, TriState.False) & "</td>")
                                    Case Else
                                        str.AppendLine("<td style='" & field.FooterStyle & objtbl.FooterDefaultCellStyle & "'></td>")

                                End Select
                            End If

                        Next
                        str.AppendLine("      </tr>")
                        str.AppendLine("</table>")
                        totamt = totamt.Replace("[Item List]", str.ToString)

                    End If
                End If
                ' The user shown is the refunding user from the refunduser column, not USC_NAME as
                ' on receipts.
                totamt = totamt.Replace("[user]", dt.Rows(0)("refunduser").ToString())
                totamt = totamt.Replace("[PrintDate]", DateTime.Now.ToString("dd/MM/yyyy hh:mm:ss tt", System.Globalization.CultureInfo.InvariantCulture))
                totamt = totamt.Replace("[counter]", dt.Rows(0)("CNC_DESC").ToString())
                Dim amountInWords As String
                ' The summed refund is rounded to a whole number by CType to Long before being
                ' spelled out, so 2300.40 reads as 2300.
                amountInWords = GetInWords(CType(totalAdvancereceived, Long))
                totamt = totamt.Replace("[rupees]", amountInWords)
                ' A non-null remark prints with a "Remarks:" prefix, and a null remark blanks the
                ' slot.
                If Not IsDBNull(dt.Rows(0)("RCF_REMARKS")) Then
                    totamt = totamt.Replace("[Remarks]", "Remarks:" + dt.Rows(0)("RCF_REMARKS").ToString())
                Else
                    totamt = totamt.Replace("[Remarks]", String.Empty)
                End If

                Dim pdfGen As PDFGenerator = New PDFGenerator
                pdfGen.SourceHtmlString = totamt

                Dim pdfFileName As String = "RES_" + DateTime.Now.ToString("dd_MM_yy_HH_mm_ss") + ".pdf"
                Response.ContentType = "application/pdf"
                Response.AddHeader("content-disposition", "inline;filename=" + pdfFileName)

                ' The PDF is written inline with a timestamped name, the same way as the receipt
                ' printers.
                Response.Write(pdfGen.GeneratePdfDocument(True))
                ' A generator error is logged together with the complete refund HTML, so the exact
                ' input that failed can be seen in the log.
                If pdfGen.ErrorString <> "" Then

                    genFunction.AddToLogFile("PrintBill ; Method Name : " & System.Reflection.MethodBase.GetCurrentMethod().Name & ", Html Content: " + totamt, Nothing, "", "")
                End If
                pdfGen.DebugMode = False
                ' These scripts show the parent window's main container and hide its loading
                ' indicator once the PDF has been written.
                genFunction.RunScript(Me, "window.parent.$('#DivMainPage').css('display','');", True)
                genFunction.RunScript(Me, "window.parent.$('#divPageLoad').css('display','none');", True)
            End If

        Catch ex As Exception
            ' The exception is logged with this method's name and the raw request URL, then
            ' rethrown unchanged.
            genFunction.AddToLogFile("Method : " & System.Reflection.MethodBase.GetCurrentMethod().Name & " , Exception: " & ex.Message & " Exception Path : " & Current.Request.RawUrl, ex, "", "")
            Throw
        End Try
    End Sub
End Class
