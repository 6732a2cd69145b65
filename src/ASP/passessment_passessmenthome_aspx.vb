Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls

Namespace ASP

    ''' <summary>
    ''' Page class for ~/PAssessment/PAssessmentHome.aspx, layered on the code-behind
    ''' PatientAssessment_PAssessmentHome; it builds the controls for the master page's "head" and
    ''' "ContentPlaceHolder1" placeholders and writes their static markup from one shared string
    ''' resource.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()> _
    Public Class passessment_passessmenthome_aspx
        Inherits Global.PatientAssessment_PAssessmentHome

        ''' <summary>
        ''' Shared across all instances; the first constructor fills stringResource and
        ''' fileDependencies and then sets initialized so later requests reuse them.
        ''' </summary>
        Private Shared initialized As Boolean
        Private Shared stringResource As Object
        Private Shared fileDependencies As Object

        <DebuggerNonUserCode()> _
        Public Sub New()
            Me.AppRelativeVirtualPath = "~/PAssessment/PAssessmentHome.aspx"
            If Not initialized Then
                stringResource = Me.ReadStringResource()
                ' Eight entries (indexes 0 to 7): the page, its master, the two user controls and
                ' the code file of each; every instance registers them in FrameworkInitialize.
                Dim dependencies(7) As String
                dependencies(0) = "~/PAssessment/PAssessmentHome.aspx"
                dependencies(1) = "~/PAssessment/PAssessmentHome.master"
                dependencies(2) = "~/PAssessment/PAssessmentHome.master.vb"
                dependencies(3) = "~/UIComponents/Alerts.ascx"
                dependencies(4) = "~/UIComponents/Alerts.ascx.vb"
                dependencies(5) = "~/UIComponents/ToolBar.ascx"
                dependencies(6) = "~/UIComponents/ToolBar.ascx.vb"
                dependencies(7) = "~/PAssessment/PAssessmentHome.aspx.vb"
                fileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' Server.ScriptTimeout is measured in seconds and, unlike the shared fields, is set on
            ' every construction.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' False turns off name-based event wiring, so the code-behind's Page_Load runs only
        ''' through its Handles Me.Load clause.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <DebuggerNonUserCode()> _
        Private Sub BuildControlContent1(ByVal container As Control)
            ' No child controls are added here; the content is produced entirely by
            ' RenderContent1.
            container.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderContent1))
        End Sub

        Private Sub RenderContent1(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Writes resource characters 0 to 4710; the next span starts at 4711, so the spans are
            ' consecutive and script text around the dates comes from the resource.
            Me.WriteUTF8ResourceString(writer, 0, 4711, True)
            writer.Write(DateTime.Today.ToString("dd MMM yyyy"))
            ' Closes the script string literal holding the long date and opens the jQuery call
            ' that presets #txtSelectedDate with today's date in dd-MM-yyyy form.
            writer.Write("');" & vbCrLf & vbCrLf & "            $('#txtSelectedDate').val('")
            writer.Write(DateTime.Today.ToString("dd-MM-yyyy"))
            Me.WriteUTF8ResourceString(writer, 4711, 15388, True)
        End Sub

        <DebuggerNonUserCode()> _
        Private Function BuildControlTxtCancelRemark() As HtmlInputText
            Dim ctrl As New HtmlInputText()
            ' Storing the control in the txtCancelRemark field lets the code-behind toggle its
            ' Visible flag; MaxLength 250 caps the input length in the browser.
            txtCancelRemark = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "text")
            CType(ctrl, IAttributeAccessor).SetAttribute("class", "Mandatory")
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 70%; height: 43px;")
            ctrl.ID = "txtCancelRemark"
            ctrl.MaxLength = 250
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildControlCmbRemark() As HtmlSelect
            Dim ctrl As New HtmlSelect()
            ' Created with no options; Page_Load binds the cancel reasons into it when the remark
            ' parameter is "Y".
            cmbRemark = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("style", "width: 70%;")
            ctrl.ID = "cmbRemark"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Function BuildControlHidRemarkParam() As HtmlInputHidden
            Dim ctrl As New HtmlInputHidden()
            hidRemarkParam = ctrl
            ctrl.TemplateControl = Me
            CType(ctrl, IAttributeAccessor).SetAttribute("type", "hidden")
            ctrl.ID = "hidRemarkParam"
            Return ctrl
        End Function

        <DebuggerNonUserCode()> _
        Private Sub BuildControlContent2(ByVal container As Control)
            Dim remarkText As HtmlInputText = BuildControlTxtCancelRemark()
            Dim remarkSelect As HtmlSelect
            Dim remarkParam As HtmlInputHidden
            Dim parser As IParserAccessor = container
            ' The order of these three adds fixes the indexes RenderContent2 uses: 0 text box, 1
            ' select, 2 hidden field; reordering them would render the wrong control in each slot.
            parser.AddParsedSubObject(remarkText)
            remarkSelect = BuildControlCmbRemark()
            parser.AddParsedSubObject(remarkSelect)
            remarkParam = BuildControlHidRemarkParam()
            parser.AddParsedSubObject(remarkParam)
            container.SetRenderMethodDelegate(New RenderMethod(AddressOf RenderContent2))
        End Sub

        Private Sub RenderContent2(ByVal writer As HtmlTextWriter, ByVal parameterContainer As Control)
            ' Resource spans 20099+638=20737, 20737+305=21042 and 21042+810=21852 follow each
            ' other with controls between them; the text box and select are written back to back,
            ' since only one of them is visible.
            Me.WriteUTF8ResourceString(writer, 20099, 638, True)
            parameterContainer.Controls(0).RenderControl(writer)
            writer.Write(vbCrLf & "                        ")
            parameterContainer.Controls(1).RenderControl(writer)
            Me.WriteUTF8ResourceString(writer, 20737, 305, True)
            parameterContainer.Controls(2).RenderControl(writer)
            Me.WriteUTF8ResourceString(writer, 21042, 810, True)
            writer.Write(DateTime.Today.ToString("dd/MM/yyyy"))
            Me.WriteUTF8ResourceString(writer, 21852, 1207, True)
        End Sub

        <DebuggerNonUserCode()> _
        Private Sub BuildControlTree(ByVal page As passessment_passessmenthome_aspx)
            page.Title = ""
            page.MasterPageFile = "~/PAssessment/PAssessmentHome.master"
            ' The master page must be assigned before the content templates are added, because
            ' they fill placeholders defined by that master.
            InitializeCulture()
            AddContentTemplate("head", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContent1)))
            AddContentTemplate("ContentPlaceHolder1", New CompiledTemplateBuilder(New BuildTemplateMethod(AddressOf BuildControlContent2)))
            Dim parser As IParserAccessor = page
            ' These two literals are the line breaks outside the Content blocks and stay as direct
            ' children of the page.
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
            parser.AddParsedSubObject(New LiteralControl(vbCrLf))
        End Sub

        <DebuggerNonUserCode()> _
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' The string resource pointer is set before the tree is built so the render delegates
            ' can read their spans through WriteUTF8ResourceString.
            Me.SetStringResourcePointer(stringResource, 0)
            BuildControlTree(Me)
            AddWrappedFileDependencies(fileDependencies)
            ' Turns on request validation, so form and query values are checked when the page
            ' first reads them.
            Request.ValidateInput()
        End Sub

        <DebuggerNonUserCode()> _
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1131185025
        End Function

        <DebuggerNonUserCode()> _
        Public Overrides Sub ProcessRequest(ByVal context As HttpContext)
            MyBase.ProcessRequest(context)
        End Sub
    End Class

End Namespace
