' Builds and renders the InsHome insurance page on top of INS_InsHome, which holds its event
' handlers. The constructor fills the shared string resource and file dependency data once.
' FrameworkInitialize then attaches that resource, builds the control tree and registers the
' dependencies. The tree sets the master page and hands two content regions to template builders.
' The first renders head markup and script that embed the encoded "menu" request value and today's
' date. The second creates seven server controls and renders them between blocks of static markup.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Namespace ASP
    Public Class insurance_inshome_aspx
        Inherits Global.INS_InsHome

        ''' <summary>
        ''' These are shared by all instances and set on the first construction, so later instances
        ''' reuse the same resource and dependency objects.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __stringResource As Object
        Private Shared __fileDependencies As Object

        <DebuggerNonUserCode()> _
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/Insurance/InsHome.aspx"
            If Not __initialized Then
                __stringResource = Me.ReadStringResource()
                ' New String(7) makes eight slots, indexes 0 to 7, one per path below, so adding a
                ' file means raising the bound.
                Dim dependencies As String() = New String(7) {}
                dependencies(0) = "~/Insurance/InsHome.aspx"
                dependencies(1) = "~/Insurance/InsHome.master"
                dependencies(2) = "~/Insurance/InsHome.master.vb"
                dependencies(3) = "~/UIComponents/Alerts.ascx"
                dependencies(4) = "~/UIComponents/Alerts.ascx.vb"
                dependencies(5) = "~/UIComponents/ToolBar.ascx"
                dependencies(6) = "~/UIComponents/ToolBar.ascx.vb"
                dependencies(7) = "~/Insurance/InsHome.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
        End Sub

        ''' <summary>
        ''' False means handlers are not bound by method name; Page_Load in INS_InsHome is attached
        ''' through its Handles clause instead.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlContent1(ByVal __ctrl As Control)
            ' This region has no server controls of its own, so all of its output comes from
            ' __RenderContent1.
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent1))
        End Sub

        Private Sub __RenderContent1(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Static chunks come from the shared string resource as offset and length pairs laid
            ' end to end: 0+1158 gives the next offset 1158, 1158+1310 gives 2468, and so on up to
            ' 33367+53589 = 86956, where __RenderContent2 continues. Changing one length shifts
            ' every later offset.
            Me.WriteUTF8ResourceString(__w, 0, 1158, True)
            ' The "menu" value is looked up across the request collections and encoded for a
            ' JavaScript string literal; the quote marks around it come from the neighbouring
            ' static text, as in var val = '...'.
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("menu")))
            Me.WriteUTF8ResourceString(__w, 1158, 1310, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("menu")))
            ' The script tests and assigns the value in separate places, so each spot gets its own
            ' encoded copy.
            __w.Write("' != """") {" & vbCrLf & "                   $(""#DivTopMenu a"").removeClass(""SelectedMenu"");" & vbCrLf & "                   var val = '")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("menu")))
            __w.Write("'" & vbCrLf & "                    " & vbCrLf & "                    if ('")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("menu")))
            Me.WriteUTF8ResourceString(__w, 2468, 520, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("menu")))
            Me.WriteUTF8ResourceString(__w, 2988, 22545, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("menu")))
            __w.Write("' != """") {" & vbCrLf & "            " & vbCrLf & "                " & vbCrLf & "               // $(""#DivTopMenu a"").removeClass(""SelectedMenu"");" & vbCrLf & "                if ('")
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("menu")))
            Me.WriteUTF8ResourceString(__w, 25533, 490, True)
            __w.Write(HttpUtility.JavaScriptStringEncode(Request("menu")))
            Me.WriteUTF8ResourceString(__w, 26023, 7344, True)
            ' Today's server-local date is written in two formats: a display form with the month
            ' name, which depends on the current culture, and a numeric dd-MM-yyyy form inside a
            ' script line that starts with //.
            __w.Write(DateTime.Today.ToString("dd MMM yyyy"))
            __w.Write("');" & vbCrLf & vbCrLf & "            //$('#txtSelectedDate').val('")
            __w.Write(DateTime.Today.ToString("dd-MM-yyyy"))
            Me.WriteUTF8ResourceString(__w, 33367, 53589, True)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function __BuildControlhidden_button() As Button
            Dim button As New Button()
            ' Each builder stores the new control in the page field of the same name before
            ' configuring it, so code such as Page_Load can reach it.
            hidden_button = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "hidden_button"
            button.Text = ""
            ' Static client ID mode keeps the rendered id equal to ID, so client scripts can
            ' select #hidden_button and similar ids without naming-container prefixes.
            button.ClientIDMode = ClientIDMode.Static
            Return button
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlhdn_banner() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hdn_banner = hidden
            hidden.TemplateControl = Me
            hidden.ID = "hdn_banner"
            ' The type attribute is set explicitly through IAttributeAccessor; the same pattern
            ' repeats for every hidden field below.
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ClientIDMode = ClientIDMode.Static
            Return hidden
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlhdn_value() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hdn_value = hidden
            hidden.TemplateControl = Me
            hidden.ID = "hdn_value"
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ClientIDMode = ClientIDMode.Static
            Return hidden
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlhdn_url() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hdn_url = hidden
            hidden.TemplateControl = Me
            hidden.ID = "hdn_url"
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ClientIDMode = ClientIDMode.Static
            Return hidden
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlhdnPeriodRange() As HtmlInputHidden
            Dim hidden As New HtmlInputHidden()
            hdnPeriodRange = hidden
            hidden.TemplateControl = Me
            hidden.ID = "hdnPeriodRange"
            CType(hidden, IAttributeAccessor).SetAttribute("type", "hidden")
            hidden.ClientIDMode = ClientIDMode.Static
            Return hidden
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControlbtn_addnewrequest() As Button
            Dim button As New Button()
            btn_addnewrequest = button
            button.TemplateControl = Me
            button.ApplyStyleSheetSkin(Me)
            button.ID = "btn_addnewrequest"
            button.Text = "Add New Request"
            ' The class attribute goes through IAttributeAccessor as a raw attribute rather than
            ' through CssClass.
            CType(button, IAttributeAccessor).SetAttribute("class", "NewButton")
            button.ClientIDMode = ClientIDMode.Static
            Return button
        End Function

        <DebuggerNonUserCode()> _
        Private Function __BuildControllitData() As HtmlGenericControl
            Dim div As New HtmlGenericControl("div")
            litData = div
            div.TemplateControl = Me
            div.ID = "litData"
            div.ClientIDMode = ClientIDMode.Static
            Dim parser As IParserAccessor = div
            ' The div's only parsed child is a whitespace literal.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf & "        "))
            Return div
        End Function

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlContent2(ByVal __ctrl As Control)
            Dim hiddenButton As Button = __BuildControlhidden_button()
            Dim bannerField, valueField, urlField, periodRangeField As HtmlInputHidden
            Dim addRequestButton As Button
            Dim dataDiv As HtmlGenericControl
            ' Children are added in a fixed order: button, four hidden fields, add-request button,
            ' data div. __RenderContent2 writes them by position 0 to 6, so reordering these calls
            ' moves controls within the markup.
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(hiddenButton)
            bannerField = __BuildControlhdn_banner()
            parser.AddParsedSubObject(bannerField)
            valueField = __BuildControlhdn_value()
            parser.AddParsedSubObject(valueField)
            urlField = __BuildControlhdn_url()
            parser.AddParsedSubObject(urlField)
            periodRangeField = __BuildControlhdnPeriodRange()
            parser.AddParsedSubObject(periodRangeField)
            addRequestButton = __BuildControlbtn_addnewrequest()
            parser.AddParsedSubObject(addRequestButton)
            dataDiv = __BuildControllitData()
            parser.AddParsedSubObject(dataDiv)
            __ctrl.SetRenderMethodDelegate(New RenderMethod(AddressOf __RenderContent2))
        End Sub

        Private Sub __RenderContent2(ByVal __w As HtmlTextWriter, ByVal parameterContainer As Control)
            ' The resource read continues at 86956, where __RenderContent1 stopped; after the date
            ' it resumes at 86956+1199 = 88155, and the last chunk ends at 88155+4490 = 92645.
            Me.WriteUTF8ResourceString(__w, 86956, 1199, True)
            ' A third format of the same server-local day, dd/MM/yyyy.
            __w.Write(DateTime.Today.ToString("dd/MM/yyyy"))
            Me.WriteUTF8ResourceString(__w, 88155, 4490, True)
            ' Controls(0) is hidden_button and Controls(6) is litData, matching the order in
            ' __BuildControlContent2; whitespace literals between them keep the markup layout.
            parameterContainer.Controls(0).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
            parameterContainer.Controls(1).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
            parameterContainer.Controls(2).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
            parameterContainer.Controls(3).RenderControl(__w)
            __w.Write(vbCrLf & "         ")
            parameterContainer.Controls(4).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
            parameterContainer.Controls(5).RenderControl(__w)
            __w.Write(vbCrLf & "        ")
            parameterContainer.Controls(6).RenderControl(__w)
            ' This writes a closing div tag and a hidden iframe with id framerequest as plain text
            ' rather than as a server control.
            __w.Write(vbCrLf & "    </div>" & vbCrLf & "    <iframe id=""framerequest"" width=""700"" height=""500"" style=""display: none;""></iframe>" & vbCrLf)
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub __BuildControlTree(ByVal __ctrl As insurance_inshome_aspx)
            ' The master page is set while the tree is built, before the master is applied in the
            ' page lifecycle.
            __ctrl.MasterPageFile = "~/Insurance/InsHome.master"
            ' With event validation off, posted values are not checked against what was rendered.
            __ctrl.EnableEventValidation = False
            Me.InitializeCulture()
            ' The names MasterHead and DoctorContentPlaceHolder must match placeholder IDs in the
            ' master; the templates run when the master instantiates those placeholders.
            Me.AddContentTemplate("MasterHead", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent1)))
            Me.AddContentTemplate("DoctorContentPlaceHolder", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf __BuildControlContent2)))
            Dim parser As IParserAccessor = __ctrl
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The resource pointer has to be in place before any render method calls
            ' WriteUTF8ResourceString, which reads its offsets from it.
            Me.SetStringResourcePointer(__stringResource, 0)
            __BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return 976087046
        End Function

        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' This only forwards to the base Page handler.
            MyBase.ProcessRequest(context)
        End Sub
    End Class
End Namespace
