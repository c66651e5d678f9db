Option Strict On
Option Explicit On

Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class insurance_cashreceiptprint_aspx
        Inherits Global.Insurance_CashReceiptPrint
        Implements System.Web.SessionState.IRequiresSessionState

        Private Shared __initialized As Boolean

        Private Shared __stringResource As Object

        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Insurance/CashReceiptPrint.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                Dim dependencies(1) As String
                dependencies(0) = "~/Insurance/CashReceiptPrint.aspx"
                dependencies(1) = "~/Insurance/CashReceiptPrint.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlTitle
            Dim title As New HtmlTitle()
            Return title
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/bluestyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/StyleReport.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/EMRPatientRecord.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "Stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/EMRStyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As HtmlLink
            Dim link As New HtmlLink()
            CType(link, IAttributeAccessor).SetAttribute("rel", "shortcut icon")
            link.Href = "../img/favicon.ico"
            Return link
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim title As HtmlTitle = Me.__BuildControl__control3()
            Dim blueStyleLink, reportStyleLink, patientRecordLink, emrStyleLink, iconLink As HtmlLink
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(title)
            blueStyleLink = Me.__BuildControl__control4()
            parser.AddParsedSubObject(blueStyleLink)
            reportStyleLink = Me.__BuildControl__control5()
            parser.AddParsedSubObject(reportStyleLink)
            patientRecordLink = Me.__BuildControl__control6()
            parser.AddParsedSubObject(patientRecordLink)
            emrStyleLink = Me.__BuildControl__control7()
            parser.AddParsedSubObject(emrStyleLink)
            iconLink = Me.__BuildControl__control8()
            parser.AddParsedSubObject(iconLink)
            head.SetRenderMethodDelegate(New RenderMethod(AddressOf Me.__Render__control2))
            Return head
        End Function

        Private Sub __Render__control2(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            parameterContainer.Controls(0).RenderControl(__w)
            parameterContainer.Controls(1).RenderControl(__w)
            parameterContainer.Controls(2).RenderControl(__w)
            parameterContainer.Controls(3).RenderControl(__w)
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write(vbCrLf & "   <script type=""text/javascript"" src=""../jqueryui/js/jquery-1.9.0.js""></script>" & vbCrLf & "    ")
            parameterContainer.Controls(5).RenderControl(__w)
            Me.WriteUTF8ResourceString(__w, 0, 554, True)
            __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Me.Request("Page")))
            __w.Write("';" & vbCrLf & "                      var TDSEdit='")
            __w.Write(System.Web.HttpUtility.JavaScriptStringEncode(Me.Request("TDSEdit")))
            __w.Write("';" & vbCrLf & "                    if (PageType == ""S"" && PageType != """") {" & vbCrLf & "                        window: location.href = ""AcknowledgedBatchProcessing.aspx?receiptno="" + '")
            __w.Write(Me.Session("receiptnos"))
            Me.WriteUTF8ResourceString(__w, 554, 741, True)
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlspTitle() As HtmlGenericControl
            Dim span As New HtmlGenericControl("span")
            Me.spTitle = span
            span.ID = "spTitle"
            Dim parser As IParserAccessor = span
            parser.AddParsedSubObject(New LiteralControl("Print Preview"))
            Return span
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlimgDotMatrix() As HtmlImage
            Dim image As New HtmlImage()
            Me.imgDotMatrix = image
            image.Src = "../Img/matrixprint.png"
            image.Alt = "Print"
            CType(image, IAttributeAccessor).SetAttribute("title", "Print Report")
            CType(image, IAttributeAccessor).SetAttribute("style", "border:none;cursor:pointer;display:none")
            image.ID = "imgDotMatrix"
            Return image
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhfopcslno() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            Me.hfopcslno = hidden
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ID = "hfopcslno"
            Return hidden
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhidPatientIDOPB() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            Me.hidPatientIDOPB = hidden
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ID = "hidPatientIDOPB"
            Return hidden
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlbtPrint() As HtmlInputButton
            Dim button As New HtmlInputButton()
            Me.btPrint = button
            button.ID = "btPrint"
            CType(button, IAttributeAccessor).SetAttribute("type", "button")
            button.Value = "button"
            CType(button, IAttributeAccessor).SetAttribute("style", "display: none;")
            Return button
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlPrintAreaDiv() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            Me.PrintAreaDiv = div
            div.ID = "PrintAreaDiv"
            CType(div, IAttributeAccessor).SetAttribute("style", " width:100%; display:block;")
            Dim parser As IParserAccessor = div
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            Return div
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlhdncurrency() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            Me.hdncurrency = hidden
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ID = "hdncurrency"
            Return hidden
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            Me.form1 = form
            form.ID = "form1"
            Dim titleSpan As HtmlGenericControl
            Dim dotMatrixImage As HtmlImage
            Dim opcSlNoField, patientIdField As HtmlInputHidden
            Dim printButton As HtmlInputButton
            Dim printArea As HtmlGenericControl
            Dim currencyField As HtmlInputHidden
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div class=""TitleDisplay"">"))
            titleSpan = Me.__BuildControlspTitle()
            parser.AddParsedSubObject(titleSpan)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1295, 403, True))
            dotMatrixImage = Me.__BuildControlimgDotMatrix()
            parser.AddParsedSubObject(dotMatrixImage)
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1698, 482, True))
            opcSlNoField = Me.__BuildControlhfopcslno()
            parser.AddParsedSubObject(opcSlNoField)
            parser.AddParsedSubObject(New LiteralControl("   " & vbCrLf & "                  "))
            patientIdField = Me.__BuildControlhidPatientIDOPB()
            parser.AddParsedSubObject(patientIdField)
            parser.AddParsedSubObject(New LiteralControl(" " & vbCrLf & "                 "))
            printButton = Me.__BuildControlbtPrint()
            parser.AddParsedSubObject(printButton)
            parser.AddParsedSubObject(New LiteralControl("                       " & vbCrLf & "            </div>" & vbCrLf & "            "))
            printArea = Me.__BuildControlPrintAreaDiv()
            parser.AddParsedSubObject(printArea)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            "))
            currencyField = Me.__BuildControlhdncurrency()
            parser.AddParsedSubObject(currencyField)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        </div>" & vbCrLf & "    "))
            Return form
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As insurance_cashreceiptprint_aspx)
            Me.InitializeCulture()
            Dim head As HtmlHead
            Dim form As HtmlForm
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            head = Me.__BuildControl__control2()
            parser.AddParsedSubObject(head)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "   "))
            form = Me.__BuildControlform1()
            parser.AddParsedSubObject(form)
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            Me.SetStringResourcePointer(__stringResource, 0)
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return -249945968
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
