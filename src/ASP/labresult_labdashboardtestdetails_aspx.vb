' Builds the control tree for the lab dashboard test details page and supplies the page plumbing
' that its base class, LabResult_LabDashboardTestDetails, relies on. FrameworkInitialize first
' points the page at a shared string resource. __BuildControlTree then assembles the document: a
' head with a title and stylesheet links, and a form holding a print button and the Rpttest
' repeater. The repeater's header comes from a slice of the string resource, __DataBind__control11
' fills each item row from the bound data row, and the footer emits the closing table tag. The
' shared static state is set up once, by the first instance constructed.
Imports System.Globalization
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class labresult_labdashboardtestdetails_aspx
        Inherits Global.LabResult_LabDashboardTestDetails
        Implements System.Web.SessionState.IRequiresSessionState

        ''' <summary>
        ''' Set by the first constructor call, so the resource read and the dependency list run once
        ''' and later instances reuse the shared values.
        ''' </summary>
        Private Shared __initialized As Boolean
        ''' <summary>
        ''' Handle to the page's string resource; FrameworkInitialize must install it before any
        ''' resource-based literal is created.
        ''' </summary>
        Private Shared __stringResource As Object
        ''' <summary>
        ''' Wrapped form of the markup and code-behind paths; FrameworkInitialize registers it with
        ''' each instance.
        ''' </summary>
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()>
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/LabResult/LabDashboardTestDetails.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' Two entries, the markup file and its code-behind, so that both are tracked as
                ' dependencies of the page.
                Dim dependencies(1) As String
                dependencies(0) = "~/LabResult/LabDashboardTestDetails.aspx"
                dependencies(1) = "~/LabResult/LabDashboardTestDetails.aspx.vb"
                __fileDependencies = GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            ' Runs for every instance, outside the one-time block; ASP.NET reads this value in
            ' seconds.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False turns off the wiring of Page_ methods by name; Page_Load in the
        ''' code-behind still runs because it is attached with Handles Me.Load.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control3() As HtmlTitle
            ' Empty title element; no title text is set here.
            Dim pageTitle As New HtmlTitle()
            Return pageTitle
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control4() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/EMRStyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control5() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/EMRPatientRecord.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control6() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../css/NSStyle.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control7() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../CSS/LabResult.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control8() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "../jqueryui/css/cupertino/jquery-ui-1.10.0.custom.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            ' Unlike the four links above, this one sets only rel and writes no type attribute.
            Return link
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control2() As HtmlHead
            Dim head As New HtmlHead("head")
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(__BuildControl__control3())
            parser.AddParsedSubObject(__BuildControl__control4())
            parser.AddParsedSubObject(__BuildControl__control5())
            parser.AddParsedSubObject(__BuildControl__control6())
            parser.AddParsedSubObject(__BuildControl__control7())
            parser.AddParsedSubObject(__BuildControl__control8())
            ' Adds the resource slice at offset 0 with length 1997 after the links; the header
            ' template reads the slice starting at 1997, so the two slices are contiguous and
            ' shifting one offset means shifting the other.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(0, 1997, True))
            Return head
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control9(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            ' The header content is read from the string resource rather than held in a literal
            ' string, and it is rendered once above the rows.
            parser.AddParsedSubObject(Me.CreateResourceBasedLiteralControl(1997, 947, True))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControl__control11() As DataBoundLiteralControl
            ' 8 static strings interleave with 7 bound values (static 0, bound 0, static 1, …
            ' bound 6, static 7), which produces one table row of seven cells.
            Dim literal As New DataBoundLiteralControl(8, 7)
            literal.TemplateControl = Me
            literal.SetStaticString(0, vbCrLf & "            <tr>" & vbCrLf & "                <td >" & vbCrLf & "                    ")
            literal.SetStaticString(1, vbCrLf & "                </td>" & vbCrLf & "                <td>" & vbCrLf & "                    ")
            literal.SetStaticString(2, vbCrLf & "                </td>" & vbCrLf & "                <td >" & vbCrLf & "                    ")
            literal.SetStaticString(3, vbCrLf & "                </td>" & vbCrLf & "                <td>" & vbCrLf & "                    ")
            literal.SetStaticString(4, vbCrLf & "                </td>" & vbCrLf & "                <td >" & vbCrLf & "                    ")
            literal.SetStaticString(5, vbCrLf & "                </td>" & vbCrLf & "                <td>" & vbCrLf & "                    ")
            literal.SetStaticString(6, vbCrLf & "                </td>" & vbCrLf & "                <td >" & vbCrLf & "                    ")
            literal.SetStaticString(7, vbCrLf & "                </td>" & vbCrLf & "            </tr>" & vbCrLf & "        ")
            ' The bound slots stay empty until DataBinding fires, which happens when LoadGrid
            ' calls Rpttest.DataBind.
            AddHandler literal.DataBinding, AddressOf __DataBind__control11
            Return literal
        End Function

        ''' <summary>
        ''' Fills the seven cells of one row from the RepeaterItem that contains the literal;
        ''' DataItem is a row of the table that LoadGrid binds, so every column named here,
        ''' including the DelayTime column that LoadGrid adds, has to exist in that table.
        ''' </summary>
        Public Sub __DataBind__control11(ByVal sender As Object, ByVal e As EventArgs)
            Dim target As DataBoundLiteralControl = CType(sender, DataBoundLiteralControl)
            Dim Container As RepeaterItem = CType(target.BindingContainer, RepeaterItem)
            ' ItemIndex is zero-based, so the first row shows 1 and the second shows 2.
            target.SetDataBoundString(0, Convert.ToString(Container.ItemIndex + 1, CultureInfo.CurrentCulture))
            target.SetDataBoundString(1, Convert.ToString(Container.DataItem("BM_NO"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(2, Convert.ToString(Container.DataItem("PT_NO"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(3, Convert.ToString(Container.DataItem("PTC_PTNAME"), CultureInfo.CurrentCulture))
            target.SetDataBoundString(4, Convert.ToString(Container.DataItem("PDC_DESC"), CultureInfo.CurrentCulture))
            ' The format gives a leading space, a 12-hour clock and an AM/PM designator from the
            ' current culture; for example, 14:05 renders as " 02:05 PM".
            target.SetDataBoundString(5, Convert.ToString(DataBinder.Eval(Container.DataItem, "ACCPTDATE", " {0:hh:mm tt}"), CultureInfo.CurrentCulture))
            ' Holds the text that LoadGrid builds, such as "1 hr 30 m".
            target.SetDataBoundString(6, Convert.ToString(Container.DataItem("DelayTime"), CultureInfo.CurrentCulture))
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control10(ByVal __ctrl As Control)
            ' A new literal is built for each item, because each row holds its own bound strings.
            Dim literal As DataBoundLiteralControl = __BuildControl__control11()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(literal)
        End Sub

        <DebuggerNonUserCode()>
        Private Sub __BuildControl__control12(ByVal __ctrl As Control)
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "            </table>" & vbCrLf & "        "))
        End Sub

        <DebuggerNonUserCode()>
        Private Function __BuildControlRpttest() As Repeater
            Dim repeater As New Repeater()
            ' Stores the repeater in the page's Rpttest field so that LoadGrid can set its data
            ' source and bind it.
            Rpttest = repeater
            ' The templates are instantiated when the repeater binds: the header once, the item
            ' once per data row, and the footer once.
            repeater.HeaderTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control9))
            repeater.ItemTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control10))
            repeater.FooterTemplate = New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControl__control12))
            repeater.ID = "Rpttest"
            Return repeater
        End Function

        <DebuggerNonUserCode()>
        Private Function __BuildControlform1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            ' The print button is plain HTML carrying the id btnPrint, not a server control.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    <div style=""float: right; margin: 1%;"">" & vbCrLf & "        <div class=""NewButton"" id=""btnPrint"">" & vbCrLf & "            <img src=""../img/print.png"" alt="""" width=""16"" />" & vbCrLf & "            Print" & vbCrLf & "        </div>" & vbCrLf & "    </div>" & vbCrLf & "    "))
            parser.AddParsedSubObject(__BuildControlRpttest())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "    "))
            Return form
        End Function

        <DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As labresult_labdashboardtestdetails_aspx)
            ' Runs before any control is added, so formatting that depends on the culture, such as
            ' the row bindings' use of CurrentCulture, sees its result.
            InitializeCulture()
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html PUBLIC ""-//W3C//DTD XHTML 1.0 Transitional//EN"" ""http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd"">" & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf))
            parser.AddParsedSubObject(__BuildControl__control2())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    "))
            parser.AddParsedSubObject(__BuildControlform1())
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf))
        End Sub

        <DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' This has to come before __BuildControlTree, whose head and header literals read from
            ' this resource.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            ' Attaches the shared markup and code-behind dependencies to this instance after the
            ' tree exists.
            AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so request values such as the Type value that LoadGrid
            ' reads are checked when they are accessed.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 396222713
        End Function

        <DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
