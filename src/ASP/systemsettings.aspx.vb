' Builds the whole server-side control tree for a settings form that collects an authentication
' method, Active Directory domain details and a read account, a FIPS choice, an emergency access
' password, and email and proxy settings. FrameworkInitialize starts a single top-down pass:
' __BuildControlTree adds five children in order (doctype literal, head, body-opening literal,
' form, closing literal), and each builder creates one control, stores it in the matching
' base-class field, sets properties, adds its children in render order and reports it to an
' optional trace helper. Shared state (the dependency list and the trace method) is set up once
' per type. Inline browser script in the head drives the sliding mailbox section, pop-up messages,
' password-check images and the single-use Next link. A Telerik ajax manager and ajax panel turn
' postbacks into partial page updates.
Imports System.Reflection
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP
<System.Runtime.CompilerServices.CompilerGlobalScope>
Public Class setup_systemsettings_aspx
    Inherits Global.setup_systemsettings
    Implements System.Web.SessionState.IRequiresSessionState

    ''' <summary>
    ''' Shared by every instance. The first constructor sets it to True after storing the dependency
    ''' list, so later instances skip that setup.
    ''' </summary>
    Private Shared __initialized As Boolean
    ''' <summary>
    ''' Holds the wrapped dependency object built once in the constructor. Each instance passes it
    ''' to AddWrappedFileDependencies in FrameworkInitialize.
    ''' </summary>
    Private Shared __fileDependencies As Object
    ''' <summary>
    ''' Evaluated once, when the type is initialized. It stays Nothing when the tracing helper
    ''' cannot be loaded, and then every __PageInspector_SetTraceData call does nothing.
    ''' </summary>
    Private Shared __PageInspector_SetTraceDataMethod As MethodInfo = __PageInspector_LoadHelper("SetTraceData")

    ''' <summary>
    ''' Runs for every request, because each request gets a new page instance. Only the first
    ''' instance builds the shared dependency list. The script timeout is set on every instance.
    ''' </summary>
    <DebuggerNonUserCode>
    Public Sub New()
        ' Fixes the page's own app-relative path. The framework uses it as the base for resolving
        ' this page's relative URLs and for locating the page.
        Me.AppRelativeVirtualPath = "~/setup/systemsettings.aspx"
        If Not __initialized Then
            ' In VB, (1) is the upper bound, so this array has two slots, indexes 0 and 1, one for
            ' the markup file and one for its code file.
            Dim dependencies(1) As String
            dependencies(0) = "~/setup/systemsettings.aspx"
            dependencies(1) = "~/setup/systemsettings.aspx.vb"
            ' Converts the two paths into the wrapped form that AddWrappedFileDependencies
            ' expects. It is kept in the shared field so later instances reuse it instead of
            ' rebuilding it.
            __fileDependencies = GetWrappedFileDependencies(dependencies)
            __initialized = True
        End If
        ' ScriptTimeout is in seconds: 30,000,000 / 86,400 ≈ 347 days, so in practice a request is
        ' not cut off. The framework honours this value only when debug compilation is off.
        Server.ScriptTimeout = 30000000
    End Sub

    ''' <summary>
    ''' Returning False means handlers named by convention, such as Page_Load, are not wired
    ''' automatically. Any page event handling must be attached explicitly, for example with Handles
    ''' clauses in the base class.
    ''' </summary>
    Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Builds the first child of the page, so the doctype and opening html tag are written before
    ''' anything else. The leading line breaks go out ahead of the doctype.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control2() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        ' The array is handed to the helper unchanged. When the helper is absent, this call has no
        ' effect on the control or on the output.
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 231, 68, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Looks up the tracing helper type by its assembly-qualified name. Passing False for
    ''' throwOnError makes a missing assembly or type return Nothing instead of throwing. Passing
    ''' False for ignoreCase requires an exact match.
    ''' </summary>
    Private Shared Function __PageInspector_LoadHelper(helperName As String) As MethodInfo
        Dim helperType As Type = Type.GetType("Microsoft.VisualStudio.Web.PageInspector.Runtime.WebForms.TraceHelpers, Microsoft.VisualStudio.Web.PageInspector.Tracing, Version=15.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a", False, False)
        If helperType IsNot Nothing Then
            ' GetMethod returns Nothing when the type has no public method with this name. The
            ' caller handles that the same way as a missing type.
            Return helperType.GetMethod(helperName)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Shared gateway for every builder's trace call, so whether tracing happens depends only on
    ''' the shared method field.
    ''' </summary>
    Private Sub __PageInspector_SetTraceData(parameters As Object())
        If __PageInspector_SetTraceDataMethod IsNot Nothing Then
            ' Invokes the helper as a static method (a Nothing target), with the array as its
            ' argument list. An exception thrown inside the helper comes back wrapped in a
            ' TargetInvocationException and escapes the builder that called this.
            __PageInspector_SetTraceDataMethod.Invoke(Nothing, parameters)
        End If
    End Sub

    ''' <summary>
    ''' Stylesheet link placed first inside the head.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control3() As HtmlLink
        Dim ctrl As New HtmlLink()
        ' The ~ prefix is resolved against the application root when the link renders, so it works
        ' wherever the application is mounted.
        ctrl.Href = "~/App_Themes/stylesheet-8000.css"
        ' HtmlLink exposes only Href as a property, so rel and type are written as raw attributes.
        CType(ctrl, IAttributeAccessor).SetAttribute("rel", "stylesheet")
        CType(ctrl, IAttributeAccessor).SetAttribute("type", "text/css")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 335, 81, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Script includes for jQuery and a shared library. These paths start with / and are not
    ''' resolved like ~ paths, so they assume the scripts sit under the site root. The inline
    ''' functions added later in the head call $, so jQuery must stay loaded on this page.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control4() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "<script src=""/App_JScript/jquery-1.12.4.min.js"" type=""text/javascript""></script>" & vbCrLf &
            "<script type=""text/javascript"" src=""/App_JScript/cs_library-8537.min.js""></script>" & vbCrLf &
            "   ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 416, 171, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Fixed text that becomes the only child of the title element built next.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control6() As LiteralControl
        Dim ctrl As New LiteralControl("Passwordstate")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 594, 13, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' A server-side title element inside the server head. Its text comes from the literal added as
    ''' its parsed child.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control5() As HtmlTitle
        Dim ctrl As New HtmlTitle()
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control6())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 587, 28, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Empty literal stored in litHead. It sits after the title and before the style/script block,
    ''' so markup the code-behind assigns to it lands at that point in the head.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControllitHead() As Literal
        Dim ctrl As New Literal()
        litHead = ctrl
        ctrl.ID = "litHead"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 617, 43, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Builds the inline stylesheet and script block that ends the head. The CSS classes are the
    ''' tdStyle and styleN names used by the table cells in the literals further down. The script
    ''' only defines functions, so nothing runs until a control or the ajax framework calls them.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control7() As LiteralControl
        ' pageLoad is called by the client ajax framework after the first load and again after
        ' every partial postback. Each call runs parent.goNav and refocuses WindowsSyncUserID, so
        ' the page expects a hosting frame whose parent defines goNav; if the call throws, the
        ' refocus never runs. DisableNextButton changes the link's class on its first click and
        ' then navigates to its href. A second click sees the disabled class and does nothing.
        Dim ctrl As New LiteralControl(vbCrLf & vbCrLf &
            "     <style type=""text/css"">" & vbCrLf &
            "        .tdStyle" & vbCrLf &
            "        {" & vbCrLf &
            "        " & vbTab & "height: 30px; " & vbCrLf &
            "        " & vbTab & "vertical-align: middle;" & vbCrLf &
            "        }" & vbCrLf &
            "        " & vbCrLf &
            "        .style1" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 100%;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style2" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 190px;" & vbCrLf &
            "            height: 25px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style3" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 10px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style7" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 10px;" & vbCrLf &
            "            height: 25px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style10" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 405px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style11" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 396px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style12" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 140px;" & vbCrLf &
            "            height: 25px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style13" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 177px;" & vbCrLf &
            "            height: 25px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style14" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 437px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style15" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 26px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style17" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 170px;" & vbCrLf &
            "            height: 25px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style16" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 170px;" & vbCrLf &
            "            height: 25px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        .style18" & vbCrLf &
            "        {" & vbCrLf &
            "            width: 190px;" & vbCrLf &
            "            height: 25px;" & vbCrLf &
            "            vertical-align: top;" & vbCrLf &
            "        }" & vbCrLf &
            "        </style>" & vbCrLf &
            "<script type=""text/javascript"">" & vbCrLf &
            vbCrLf &
            "    function pageLoad() {" & vbCrLf &
            "        parent.goNav('System Settings');" & vbCrLf &
            vbCrLf &
            "        var val = $('#WindowsSyncUserID').val();" & vbCrLf &
            "        $('#WindowsSyncUserID').val('');" & vbCrLf &
            "        $('#WindowsSyncUserID').val(val);" & vbCrLf &
            "        $('#WindowsSyncUserID').focus();" & vbCrLf &
            "    }" & vbCrLf &
            vbCrLf &
            "    function showHideAccountSettings() {" & vbCrLf &
            vbCrLf &
            "        var AnonymousValue;" & vbCrLf &
            "        var radio = document.getElementsByName(""UseMailboxtoSend"");" & vbCrLf &
            vbCrLf &
            "        for (var ii = 0; ii < radio.length; ii++) {" & vbCrLf &
            vbCrLf &
            "            if (radio[ii].checked)" & vbCrLf &
            vbCrLf &
            "                var boolAnonymousValue = radio[ii].value;" & vbCrLf &
            vbCrLf &
            "        }" & vbCrLf &
            vbCrLf &
            "        if (boolAnonymousValue == 'True') {" & vbCrLf &
            "            $(""div#MailboxSettings"").slideDown(""slow"");" & vbCrLf &
            "        }" & vbCrLf &
            "        else {" & vbCrLf &
            "            $(""div#MailboxSettings"").slideUp(""slow"");" & vbCrLf &
            "        }" & vbCrLf &
            "    }" & vbCrLf &
            vbCrLf &
            "    function DisableNextButton() {" & vbCrLf &
            vbCrLf &
            "        if (document.getElementById('NextButton').className != 'aspNetDisabled stLink2_Disabled') {" & vbCrLf &
            "            document.getElementById('NextButton').className = 'aspNetDisabled stLink2_Disabled';" & vbCrLf &
            "            document.getElementById('NextButton').innerHTML = ""Please Wait..."";" & vbCrLf &
            "            window.location.href = document.getElementById('NextButton').href;" & vbCrLf &
            "        }" & vbCrLf &
            "    }" & vbCrLf &
            vbCrLf &
            "      //Display the loading animation gif as we begin to check if the AD password matches" & vbCrLf &
            "    function ShowADCheckImage1() {" & vbCrLf &
            "        var buttonImageSrc = document.getElementById('CheckPasswordButton1').src;" & vbCrLf &
            "        document.getElementById('CheckPasswordButton1').src = '/images/red-heartbeat-16.gif';" & vbCrLf &
            "    }" & vbCrLf &
            vbCrLf &
            "    function ShowVerifyStatus1(message) {" & vbCrLf &
            "        displayPopupMessage(message);" & vbCrLf &
            vbCrLf &
            "        //Reset the image back" & vbCrLf &
            "        setTimeout(function () {" & vbCrLf &
            "            var buttonImageSrc = document.getElementById('CheckPasswordButton1').src;" & vbCrLf &
            vbCrLf &
            "            if (buttonImageSrc.indexOf(""red-heartbeat-16.png"") == -1)" & vbCrLf &
            "                document.getElementById('CheckPasswordButton1').src = '/images/red-heartbeat-16.png';" & vbCrLf &
            "        }, 4500);" & vbCrLf &
            "    }" & vbCrLf &
            vbCrLf &
            "    //Display the loading animation gif as we begin to check if the AD password matches" & vbCrLf &
            "    function ShowADCheckImage2() {" & vbCrLf &
            "        var buttonImageSrc = document.getElementById('CheckPasswordButton2').src;" & vbCrLf &
            "        document.getElementById('CheckPasswordButton2').src = '/images/red-heartbeat-16.gif';" & vbCrLf &
            "    }" & vbCrLf &
            vbCrLf &
            "    function ShowVerifyStatus2(message) {" & vbCrLf &
            "        displayPopupMessage(message);" & vbCrLf &
            vbCrLf &
            "        //Reset the image back" & vbCrLf &
            "        setTimeout(function () {" & vbCrLf &
            "            var buttonImageSrc = document.getElementById('CheckPasswordButton2').src;" & vbCrLf &
            vbCrLf &
            "            if (buttonImageSrc.indexOf(""red-heartbeat-16.png"") == -1)" & vbCrLf &
            "                document.getElementById('CheckPasswordButton2').src = '/images/red-heartbeat-16.png';" & vbCrLf &
            "        }, 4500);" & vbCrLf &
            "    }" & vbCrLf &
            vbCrLf &
            "    function displayPopupMessage(strMessage) {" & vbCrLf &
            vbCrLf &
            "        if (strMessage != '') {" & vbCrLf &
            "            $("".popupmessage"", document).html(strMessage);" & vbCrLf &
            "            showPopupMessage();  //Now display the message" & vbCrLf &
            "        }" & vbCrLf &
            "    }" & vbCrLf &
            vbCrLf &
            "    function showPopupMessage() {" & vbCrLf &
            "        $('.popupmessage').fadeIn('slow', function () {" & vbCrLf &
            "            $('.popupmessage').delay(3000).fadeOut('slow');" & vbCrLf &
            "        });" & vbCrLf &
            "    }" & vbCrLf &
            "</script>" & vbCrLf)
        ' The image helpers swap CheckPasswordButton1/2 to an animated image. ShowVerifyStatus1/2
        ' show a message and, 4500 ms later, restore the still image if it is not already set.
        ' displayPopupMessage ignores an empty string, otherwise writes the text as HTML into
        ' .popupmessage, fades it in, holds it 3000 ms and fades it out.
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 660, 4795, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Assembles the server head in fixed order: stylesheet link, script includes, title, litHead,
    ''' then the style/script block. The order of the AddParsedSubObject calls is the order the head
    ''' renders in.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlHead1() As HtmlHead
        Dim ctrl As New HtmlHead("head")
        ' Storing the control in Head1 lets the code-behind reach the head, for example to add
        ' header content at run time.
        Head1 = ctrl
        ctrl.ID = "Head1"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control3())
        parser.AddParsedSubObject(__BuildControl__control4())
        parser.AddParsedSubObject(__BuildControl__control5())
        parser.AddParsedSubObject(__BuildControllitHead())
        parser.AddParsedSubObject(__BuildControl__control7())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 299, 5163, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' The body tag is plain text rather than a server control, so its opening and closing tags
    ''' live in two literals placed on either side of the server form.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control8() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "<body class=""helpBody"">" & vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5462, 31, True})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control9() As LiteralControl
        ' Whitespace only; keeps the rendered markup indented before the script manager.
        Dim ctrl As New LiteralControl(vbCrLf & "     ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5525, 7, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The script manager must come before any control that needs it. It is therefore the first
    ''' real child of the form, ahead of the ajax manager and the ajax panel.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlRadScriptManager1() As Telerik.Web.UI.RadScriptManager
        Dim ctrl As New Telerik.Web.UI.RadScriptManager()
        RadScriptManager1 = ctrl
        ctrl.ID = "RadScriptManager1"
        ' The value is in seconds: 3600 s is one hour for a partial postback before the client
        ' gives up.
        ctrl.AsyncPostBackTimeout = 3600
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5532, 119, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control10() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5651, 6, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Target of the first ajax setting: the password-check button refreshes itself.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control14() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
        ctrl.ControlID = "CheckPasswordButton1"
        ' Inline mode makes the ajax update wrapper render as a span instead of a div, so the
        ' button keeps its place inside the table cell.
        ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return ctrl
    End Function

    ''' <summary>
    ''' Fills the updated-controls collection of the setting built by __BuildControl__control12.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Sub __BuildControl__control13(__ctrl As Telerik.Web.UI.AjaxUpdatedControlsCollection)
        __ctrl.Add(__BuildControl__control14())
    End Sub

    ''' <summary>
    ''' When CheckPasswordButton1 posts back, only that button is re-rendered. The fresh markup
    ''' reflects server state and so replaces the image swap ShowADCheckImage1 made on the client.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control12() As Telerik.Web.UI.AjaxSetting
        Dim ctrl As New Telerik.Web.UI.AjaxSetting()
        ctrl.AjaxControlID = "CheckPasswordButton1"
        __BuildControl__control13(ctrl.UpdatedControls)
        Return ctrl
    End Function

    ''' <summary>
    ''' Same refresh rule for CheckPasswordButton2: the button re-renders itself, inline, after its
    ''' own postback.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control17() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
        ctrl.ControlID = "CheckPasswordButton2"
        ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control16(__ctrl As Telerik.Web.UI.AjaxUpdatedControlsCollection)
        __ctrl.Add(__BuildControl__control17())
    End Sub

    ''' <summary>
    ''' Second setting: an ajax postback from CheckPasswordButton2 updates only
    ''' CheckPasswordButton2.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control15() As Telerik.Web.UI.AjaxSetting
        Dim ctrl As New Telerik.Web.UI.AjaxSetting()
        ctrl.AjaxControlID = "CheckPasswordButton2"
        __BuildControl__control16(ctrl.UpdatedControls)
        Return ctrl
    End Function

    ''' <summary>
    ''' The authentication radio list refreshes itself, so its new selection comes back in the
    ''' partial response.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control20() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
        ctrl.ControlID = "AuthenticationMedthod"
        ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return ctrl
    End Function

    ''' <summary>
    ''' Refreshed so the code-behind can change the NetBIOS box, for example its content or enabled
    ''' state, when the method changes.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control21() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
        ctrl.ControlID = "ADDomainNetBIOS"
        ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return ctrl
    End Function

    ''' <summary>
    ''' Refreshed alongside the NetBIOS box for the same authentication-method postback.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control22() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
        ctrl.ControlID = "ADDomainLDAP"
        ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return ctrl
    End Function

    ''' <summary>
    ''' Refreshed on the method change. After the partial update, pageLoad runs again and moves
    ''' focus back to this box.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control23() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
        ctrl.ControlID = "WindowsSyncUserID"
        ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return ctrl
    End Function

    ''' <summary>
    ''' Refreshed on the method change. Because this is a password-mode box, re-rendering writes no
    ''' value into the markup, so it comes back empty.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control24() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
        ctrl.ControlID = "WindowsSyncPassword"
        ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return ctrl
    End Function

    ''' <summary>
    ''' The check button also refreshes when the method changes, which resets any image the client
    ''' swapped onto it.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control25() As Telerik.Web.UI.AjaxUpdatedControl
        Dim ctrl As New Telerik.Web.UI.AjaxUpdatedControl()
        ctrl.ControlID = "CheckPasswordButton1"
        ctrl.UpdatePanelRenderMode = UpdatePanelRenderMode.Inline
        Return ctrl
    End Function

    ''' <summary>
    ''' Six controls refresh when the authentication method changes, in this order: the list itself,
    ''' NetBIOS name, LDAP query string, sync user ID, sync password and check button 1. The
    ''' LDAP/LDAPS list and every field below them are not included, so they keep their client-side
    ''' state.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Sub __BuildControl__control19(__ctrl As Telerik.Web.UI.AjaxUpdatedControlsCollection)
        __ctrl.Add(__BuildControl__control20())
        __ctrl.Add(__BuildControl__control21())
        __ctrl.Add(__BuildControl__control22())
        __ctrl.Add(__BuildControl__control23())
        __ctrl.Add(__BuildControl__control24())
        __ctrl.Add(__BuildControl__control25())
    End Sub

    ''' <summary>
    ''' Links AuthenticationMedthod, whose AutoPostBack is on, to the six controls above. Changing
    ''' the radio selection therefore produces a partial update instead of a full page reload.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control18() As Telerik.Web.UI.AjaxSetting
        Dim ctrl As New Telerik.Web.UI.AjaxSetting()
        ctrl.AjaxControlID = "AuthenticationMedthod"
        __BuildControl__control19(ctrl.UpdatedControls)
        Return ctrl
    End Function

    ''' <summary>
    ''' Registers the three settings in order: check button 1, check button 2, then the
    ''' authentication method.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Sub __BuildControl__control11(__ctrl As Telerik.Web.UI.AjaxSettingsCollection)
        __ctrl.Add(__BuildControl__control12())
        __ctrl.Add(__BuildControl__control15())
        __ctrl.Add(__BuildControl__control18())
    End Sub

    ''' <summary>
    ''' ApplyStyleSheetSkin runs before any property is set, so the explicit values assigned
    ''' afterwards override the theme's skin. Every skinned builder below follows the same order.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlRadAjaxManager1() As Telerik.Web.UI.RadAjaxManager
        Dim ctrl As New Telerik.Web.UI.RadAjaxManager()
        RadAjaxManager1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "RadAjaxManager1"
        ' The timeout is written as a raw string attribute rather than through a typed property.
        ' The one-hour limit set on the script manager uses the same number.
        CType(ctrl, IAttributeAccessor).SetAttribute("AsyncPostBackTimeout", "3600")
        ' Settings are attached while the tree is being built, so they exist before any postback
        ' event is raised.
        __BuildControl__control11(ctrl.AjaxSettings)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5657, 1613, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Opens outerPageContainer. It is closed by the literal that follows the main ajax panel, so
    ''' the panel sits entirely inside this div.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control26() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "     <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7270, 73, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' First child of the ajax panel. It opens the inner, padding and title divs and leaves the
    ''' title div open for the icon and heading text.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control27() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "            <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf &
            "                <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf &
            "         <div class=""title"">")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7467, 197, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Icon shown in the title bar. The ~ URL is resolved against the application root at render
    ''' time.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlImage1() As Image
        Dim ctrl As New Image()
        Image1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Image1"
        ctrl.ImageUrl = "~/images/black-system-settings-16.png"
        ctrl.ImageAlign = ImageAlign.Baseline
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7664, 111, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the title div opened by __BuildControl__control27 and writes the underline and the
    ''' instructions. The innerPageContainer and paddingContainer divs stay open until
    ''' __BuildControl__control77.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control28() As LiteralControl
        Dim ctrl As New LiteralControl("&nbsp;System Settings</div> " & vbCrLf &
            "    <div class=""line"" style=""width: 225px;""></div>  " & vbCrLf &
            "        <!-- Beginning of Content Area -->" & vbCrLf &
            "        " & vbCrLf &
            "       Please specify the appropriate System Settings below, then click on the 'Next' button. " & vbCrLf &
            "       <br /><br />" & vbCrLf &
            vbCrLf &
            "       ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7775, 264, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The only tab. With SelectedIndex 0 on both the strip and the multipage, it shows the only
    ''' page view.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control30() As Telerik.Web.UI.RadTab
        Dim ctrl As New Telerik.Web.UI.RadTab()
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.Text = "System Settings"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8258, 56, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Sub __BuildControl__control29(__ctrl As Telerik.Web.UI.RadTabCollection)
        ' Adds the single tab to the strip's collection.
        __ctrl.Add(__BuildControl__control30())
    End Sub

    ''' <summary>
    ''' Tab strip bound to RadMultiPage1 by ID, so tab index n shows page view n. CausesValidation
    ''' False means switching tabs does not run page validation.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlRadTabStrip1() As Telerik.Web.UI.RadTabStrip
        Dim ctrl As New Telerik.Web.UI.RadTabStrip()
        RadTabStrip1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "RadTabStrip1"
        ctrl.Orientation = Telerik.Web.UI.TabStripOrientation.HorizontalTop
        ctrl.SelectedIndex = 0
        ctrl.MultiPageID = "RadMultiPage1"
        ctrl.Skin = "Metro"
        ctrl.CausesValidation = False
        ' 1002 px wide, matching the button bar below, while the multipage is 1000 px.
        ctrl.Width = New Unit(1002, UnitType.Pixel)
        __BuildControl__control29(ctrl.Tabs)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8039, 328, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Sits between the tab strip and the multipage in the ajax panel.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control31() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "        <!-- no spaces between the tabstrip and multipage, in order to remove unnecessary whitespace -->" & vbCrLf &
            "        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8367, 116, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Leading content of the multipage, ahead of its only page view.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control32() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "        " & vbCrLf &
            "        <!-- Beginning of Miscellaneous Tab -->" & vbCrLf &
            "        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8593, 69, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Opens a padding div, the outer layout table, its first cell and the Authentication Method
    ''' fieldset. All of these stay open until later literals close them, so this literal and the
    ''' ones after it must stay in sequence.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control33() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "            <div style=""padding: 10px;"">" & vbCrLf &
            " " & vbCrLf &
            "            <table cellspacing=""0"" cellpadding=""0"" style=""border: none;"">" & vbCrLf &
            "                <tr>" & vbCrLf &
            "                    <td style=""vertical-align: top;"">" & vbCrLf &
            "                        " & vbCrLf &
            "                        <fieldset style=""width: 450px; padding-left: 7px; padding-bottom: 10px;"">" & vbCrLf &
            "                         <legend>Authentication Method</legend>" & vbCrLf &
            "                            Passwordstate has two authentication options for logging into the web site. Please choose if you would like AD Integrated Authentication, or Forms Based Authentication using a separate Login ID and Password.<br /><br />" & vbCrLf &
            "                            " & vbCrLf &
            "                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8721, 696, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Default choice: AD integrated is pre-selected on the first render. On postback, the posted
    ''' value takes its place.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control35() As ListItem
        Dim item As New ListItem()
        item.Value = "AD"
        item.Selected = True
        item.Text = "Active Directory Integrated"
        Return item
    End Function

    ''' <summary>
    ''' Second option, with value Forms. Code reading SelectedValue sees AD or Forms, not the
    ''' display text.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control36() As ListItem
        Dim item As New ListItem()
        item.Value = "Forms"
        item.Text = "Forms Based Authentication"
        Return item
    End Function

    ''' <summary>
    ''' Adds the two authentication options, AD first, so index 0 is AD and index 1 is Forms.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Sub __BuildControl__control34(__ctrl As ListItemCollection)
        __ctrl.Add(__BuildControl__control35())
        __ctrl.Add(__BuildControl__control36())
    End Sub

    ''' <summary>
    ''' Radio list whose AutoPostBack makes every change post back straight away. The ajax manager's
    ''' third setting turns that postback into a partial update of six controls. Any server-side
    ''' change handler must be attached elsewhere, because auto events are off.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlAuthenticationMedthod() As RadioButtonList
        Dim ctrl As New RadioButtonList()
        AuthenticationMedthod = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "AuthenticationMedthod"
        ctrl.RepeatDirection = RepeatDirection.Horizontal
        ctrl.AutoPostBack = True
        __BuildControl__control34(ctrl.Items)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9417, 420, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the authentication fieldset and opens the AD domain fieldset and table. It ends
    ''' inside an open cell that the NetBIOS text box fills.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control37() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & vbCrLf &
            "                        </fieldset>" & vbCrLf &
            vbCrLf &
            "                        <br />" & vbCrLf &
            vbCrLf &
            "                        <fieldset style=""width: 450px; padding-left: 7px; padding-bottom: 10px;"">" & vbCrLf &
            "                    <legend>Active Directory Domain</legend>" & vbCrLf &
            "                    Please confirm the Active Directory settings are correct for your domain." & vbCrLf &
            "                    <br /><br />" & vbCrLf &
            "                    <table class=""style1"">" & vbCrLf &
            "                        <tr>" & vbCrLf &
            "                            <td class=""style18"">" & vbCrLf &
            "                                AD Domain NetBIOS Name<span class=""requiredField"">*</span></td>" & vbCrLf &
            "                            <td class=""style3"">" & vbCrLf &
            "                                :</td>" & vbCrLf &
            "                            <td>" & vbCrLf &
            "                                ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 9837, 743, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' NetBIOS name box. MaxLength becomes a browser-side maxlength attribute only; a posted value
    ''' is not trimmed or rejected by the control itself.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlADDomainNetBIOS() As TextBox
        Dim ctrl As New TextBox()
        ADDomainNetBIOS = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ADDomainNetBIOS"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(255, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10580, 93, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the NetBIOS cell with an example hint and opens the LDAP query string row, again
    ''' ending inside an open cell.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control38() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                <br />" & vbCrLf &
            "                                e.g. cybenex " & vbCrLf &
            "                            </td>" & vbCrLf &
            "                        </tr>" & vbCrLf &
            "                        <tr>" & vbCrLf &
            "                            <td class=""style18"">" & vbCrLf &
            "                                LDAP Query String<span class=""requiredField"">*</span></td>" & vbCrLf &
            "                            <td class=""style3"">" & vbCrLf &
            "                                :</td>" & vbCrLf &
            "                            <td>" & vbCrLf &
            "                                ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 10673, 487, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' LDAP query string box, capped at 100 characters in the browser, as the NetBIOS box is.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlADDomainLDAP() As TextBox
        Dim ctrl As New TextBox()
        ADDomainLDAP = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ADDomainLDAP"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(255, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11160, 90, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the query-string cell with an example and opens the cell that holds the Protocol
    ''' label.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control39() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                <br />" & vbCrLf &
            "                                e.g. dc=cybenex,dc=com,dc=au " & vbCrLf &
            "                            </td>" & vbCrLf &
            "                        </tr>" & vbCrLf &
            "                        <tr>" & vbCrLf &
            "                        <td style=""height: 25px; width: 200px; vertical-align: top;"">")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11250, 291, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Server label with fixed text. It renders as a span inside the open cell.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlLabel11() As Label
        Dim ctrl As New Label()
        Label11 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Label11"
        ctrl.Text = "Protocol"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11541, 67, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the label cell, adds the colon column and opens the cell for the LDAP/LDAPS choice.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control40() As LiteralControl
        Dim ctrl As New LiteralControl("</td>" & vbCrLf &
            "                        <td class=""style3"">:</td>" & vbCrLf &
            "                        <td style=""height: 25px; vertical-align: top;"">" & vbCrLf &
            "                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11608, 159, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Value True stands for the LDAP choice and is selected by default. Anything reading
    ''' SelectedValue gets the strings True or False, not a protocol name.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control42() As ListItem
        Dim item As New ListItem()
        item.Value = "True"
        item.Selected = True
        item.Text = "LDAP"
        Return item
    End Function

    ''' <summary>
    ''' Value False stands for the LDAPS choice.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control43() As ListItem
        Dim item As New ListItem()
        item.Value = "False"
        item.Text = "LDAPS"
        Return item
    End Function

    ''' <summary>
    ''' Adds LDAP first, then LDAPS, so index 0 means LDAP.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Sub __BuildControl__control41(__ctrl As ListItemCollection)
        __ctrl.Add(__BuildControl__control42())
        __ctrl.Add(__BuildControl__control43())
    End Sub

    ''' <summary>
    ''' No AutoPostBack here, so changing the protocol only takes effect on the next full submit.
    ''' This list is not one of the controls the ajax manager refreshes.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlLDAP() As RadioButtonList
        Dim ctrl As New RadioButtonList()
        LDAP = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "LDAP"
        ctrl.RepeatDirection = RepeatDirection.Horizontal
        ' The raw style attribute floats the list's rendered element to the left inside its cell.
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "float: left;")
        __BuildControl__control41(ctrl.Items)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 11767, 326, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the AD domain fieldset and opens a new table and fieldset for the read account. It
    ''' ends inside the cell for the user ID box.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control44() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                        </td>" & vbCrLf &
            "                    </tr>   " & vbCrLf &
            "                    </table>                            " & vbCrLf &
            "                </fieldset>" & vbCrLf &
            "                <br />" & vbCrLf &
            "                 <table cellspacing=""0"" cellpadding=""0"" style=""border: none;"">" & vbCrLf &
            "                    <tr>" & vbCrLf &
            "                    <td style=""vertical-align: top;"">" & vbCrLf &
            "                             <fieldset style=""width: 450px; padding-left: 7px; padding-bottom: 10px; margin-right: 10px;"">" & vbCrLf &
            "                             <legend>Active Directory Domain Read Privileges</legend>" & vbCrLf &
            vbCrLf &
            "                                Specify account with Read access to query AD Users and Security Groups:" & vbCrLf &
            "                                <br />" & vbCrLf &
            "                                <table border=""0"" cellpadding=""0"" cellspacing=""0"" style=""padding-top: 15px;"">" & vbCrLf &
            "                                    <tr>" & vbCrLf &
            "                                        <td style=""width: 90px; height: 25px; vertical-align: top;"">UserName :&nbsp;<span class=""requiredField"">*</span>" & vbCrLf &
            "                                        </td>" & vbCrLf &
            "                                        <td style=""width: 15px; height: 25px; vertical-align: top;""></td>" & vbCrLf &
            "                                        <td style=""height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 12093, 1287, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Read account name. The literal that follows shows the expected Domain\UserID form, but
    ''' nothing here checks it. pageLoad focuses this box after every load and every partial update.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlWindowsSyncUserID() As TextBox
        Dim ctrl As New TextBox()
        WindowsSyncUserID = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "WindowsSyncUserID"
        ctrl.MaxLength = 50
        ctrl.Width = New Unit(295, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 13380, 94, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the user ID cell with its format hint and opens the password row, ending inside the
    ''' password cell.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control45() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                            Domain\UserID" & vbCrLf &
            "                                        </td>" & vbCrLf &
            "                                    </tr>" & vbCrLf &
            "                                    <tr>" & vbCrLf &
            "                                        <td style=""width: 90px; height: 25px; vertical-align: top;"">Password :&nbsp;<span class=""requiredField"">*</span>" & vbCrLf &
            "                                        </td>" & vbCrLf &
            "                                        <td style=""width: 15px; height: 25px; vertical-align: top;""></td>" & vbCrLf &
            "                                        <td style=""height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 13474, 634, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' In password mode the box never writes its value back into the HTML. After any postback or
    ''' partial update that re-renders it, the user must type the password again.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlWindowsSyncPassword() As TextBox
        Dim ctrl As New TextBox()
        WindowsSyncPassword = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "WindowsSyncPassword"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(295, UnitType.Pixel)
        ctrl.TextMode = TextBoxMode.Password
        ctrl.AutoCompleteType = AutoCompleteType.Disabled
        ' Writes autocomplete=off straight into the markup, independently of how the
        ' AutoCompleteType setting is rendered.
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 14108, 164, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Whitespace between the password box and the check button in the same cell.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control46() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "                                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 14272, 46, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Image button beside the sync password. Its postback is the trigger for the first ajax
    ''' setting, which refreshes only this button.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlCheckPasswordButton1() As ImageButton
        Dim ctrl As New ImageButton()
        CheckPasswordButton1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "CheckPasswordButton1"
        ctrl.ImageUrl = "~/images/red-heartbeat-16.png"
        ctrl.ToolTip = "Check the password matches"
        ctrl.TabIndex = 101
        ' No validation runs on this postback, so the check can happen before the rest of the form
        ' is filled in.
        ctrl.CausesValidation = False
        ' No return false follows, so the image swap runs first and the postback then continues as
        ' normal.
        ctrl.OnClientClick = "ShowADCheckImage1();"
        ctrl.ImageAlign = ImageAlign.AbsMiddle
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 14318, 238, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the read-account fieldset and tables, then opens the FIPS fieldset with its notes,
    ''' leaving space for the FIPS radio list.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control47() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                        </td>" & vbCrLf &
            "                                    </tr>" & vbCrLf &
            "                                </table>" & vbCrLf &
            "                            </fieldset>" & vbCrLf &
            "                    </td>" & vbCrLf &
            "                </tr>" & vbCrLf &
            "            </table>" & vbCrLf &
            vbCrLf &
            "                        <br />" & vbCrLf &
            vbCrLf &
            "                           <fieldset style=""width: 450px; padding-left: 7px; padding-bottom: 10px;"">" & vbCrLf &
            "                         <legend>FIPS Support</legend>" & vbCrLf &
            "                             If your environment needs to support FIPS compliance (Federal Information Processing Standards), please click the 'Yes' option below.<br /><br />" & vbCrLf &
            "                            <strong>Note: </strong>FIPS support is generally not required, unless mandated by the US government for your organization. Once the FIPS supported encryption method is being used, it cannot be turned off." & vbCrLf &
            vbCrLf &
            "                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 14556, 881, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Yes carries the value True. It is not selected by default.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control49() As ListItem
        Dim item As New ListItem()
        item.Value = "True"
        item.Text = "Yes"
        Return item
    End Function

    ''' <summary>
    ''' No, value False, is the default selection on the first render.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control50() As ListItem
        Dim item As New ListItem()
        item.Value = "False"
        item.Selected = True
        item.Text = "No"
        Return item
    End Function

    ''' <summary>
    ''' Adds Yes before No, so index 0 is True.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Sub __BuildControl__control48(__ctrl As ListItemCollection)
        __ctrl.Add(__BuildControl__control49())
        __ctrl.Add(__BuildControl__control50())
    End Sub

    ''' <summary>
    ''' Radio list for the FIPS choice, with no AutoPostBack, so its value is read only when the
    ''' form is submitted.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlFIPSMode() As RadioButtonList
        Dim ctrl As New RadioButtonList()
        FIPSMode = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "FIPSMode"
        ctrl.RepeatDirection = RepeatDirection.Horizontal
        __BuildControl__control48(ctrl.Items)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 15437, 341, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the FIPS fieldset and the left column, adds a 20 px spacer column and opens the right
    ''' column with the emergency access fieldset. The sentence is left inside an open single quote
    ''' that URLLabel fills.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control51() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & vbCrLf &
            "                        </fieldset>" & vbCrLf &
            "                    </td>" & vbCrLf &
            "                    <td style=""vertical-align: top; width:20px;"">&nbsp;</td>" & vbCrLf &
            "                    <td style=""vertical-align: top;"">" & vbCrLf &
            "                        " & vbCrLf &
            "                         <fieldset style=""width: 450px; padding-left: 7px; padding-bottom: 10px;"">" & vbCrLf &
            "                         <legend>Emergency Access Account</legend>" & vbCrLf &
            "                             Please specify a Password for the Emergency Access account, and the URL for this login is '")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 15778, 515, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Has no text here. Whatever the code-behind assigns appears between the quote opened by the
    ''' previous literal and the one closed by the next.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlURLLabel() As Label
        Dim ctrl As New Label()
        URLLabel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "URLLabel"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 16293, 52, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the quoted URL and opens a two-row table for the password and its confirmation,
    ''' ending inside the first input cell.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control52() As LiteralControl
        Dim ctrl As New LiteralControl("'" & vbCrLf &
            vbCrLf &
            "                            <br /><br />" & vbCrLf &
            "                             <table>" & vbCrLf &
            "                                 <tr>" & vbCrLf &
            "                                     <td style=""width: 130px;""> Password: <span class=""requiredField"">*</span></td>" & vbCrLf &
            "                                     <td>")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 16345, 282, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Emergency access password box. Like the other password boxes, it is re-rendered empty after
    ''' a postback.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlEmergencyAccessPassword() As TextBox
        Dim ctrl As New TextBox()
        EmergencyAccessPassword = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "EmergencyAccessPassword"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(295, UnitType.Pixel)
        ctrl.TextMode = TextBoxMode.Password
        ctrl.AutoCompleteType = AutoCompleteType.Disabled
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 16627, 168, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the first password cell and opens the Confirm Password row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control53() As LiteralControl
        Dim ctrl As New LiteralControl("</td>" & vbCrLf &
            "                                 </tr>" & vbCrLf &
            "                                 <tr>" & vbCrLf &
            "                                     <td style=""width: 130px;"">Confirm Password: <span class=""requiredField"">*</span></td>" & vbCrLf &
            "                                     <td>")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 16795, 251, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Confirmation box with the same 100-character cap as the password box, so a password at the
    ''' limit can be typed the same way twice.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlConfirmPassword() As TextBox
        Dim ctrl As New TextBox()
        ConfirmPassword = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ConfirmPassword"
        ctrl.Width = New Unit(295, UnitType.Pixel)
        ctrl.MaxLength = 100
        ctrl.TextMode = TextBoxMode.Password
        ctrl.AutoCompleteType = AutoCompleteType.Disabled
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 17046, 160, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the emergency access fieldset and opens the Email Settings fieldset and table, ending
    ''' inside the cell for the server host name.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control54() As LiteralControl
        Dim ctrl As New LiteralControl("</td>" & vbCrLf &
            "                                 </tr>" & vbCrLf &
            "                             </table>" & vbCrLf &
            "                        </fieldset>" & vbCrLf &
            "                        <br />" & vbCrLf &
            vbCrLf &
            "                     <fieldset style=""width: 450px; padding-left: 7px; padding-bottom: 10px;"">" & vbCrLf &
            "                         <legend>Email Settings</legend>" & vbCrLf &
            vbCrLf &
            "                         Please specify the appropriate email details so Passwordstate can send emails (This can be configured later)." & vbCrLf &
            "                            <br /><br />" & vbCrLf &
            "                            <table class=""style1"">" & vbCrLf &
            "                             <tr>" & vbCrLf &
            "                                    <td class=""style16"">" & vbCrLf &
            "                                        Email Server Host Name</td>" & vbCrLf &
            "                                    <td class=""style3"">" & vbCrLf &
            "                                        :</td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 17206, 892, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Host name box for the mail server, capped at 100 characters in the browser.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlEmailServer() As TextBox
        Dim ctrl As New TextBox()
        EmailServer = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "EmailServer"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(255, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 18098, 89, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the host name row and opens the port row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control55() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                </tr>" & vbCrLf &
            "                                <tr>" & vbCrLf &
            "                                    <td class=""style16"">" & vbCrLf &
            "                                        Email Server Port Number</td>" & vbCrLf &
            "                                    <td class=""style3"">" & vbCrLf &
            "                                        :</td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 18187, 438, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Starts with the text 25 on the first render, and a posted value replaces it. It is a plain
    ''' text box, so any text can arrive, not only digits.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlPortNumber() As TextBox
        Dim ctrl As New TextBox()
        PortNumber = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "PortNumber"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(255, UnitType.Pixel)
        ctrl.Text = "25"
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 18625, 90, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the port row and opens the From address row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control56() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                </tr>" & vbCrLf &
            "                                <tr>" & vbCrLf &
            "                                    <td class=""style16"">" & vbCrLf &
            "                                        Send From Email Address</td>" & vbCrLf &
            "                                    <td class=""style3"">" & vbCrLf &
            "                                        :</td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 18715, 437, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' From address for outgoing mail. It accepts free text with no format check in this tree.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlMB_SMTPAddress() As TextBox
        Dim ctrl As New TextBox()
        MB_SMTPAddress = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MB_SMTPAddress"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(255, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 19152, 92, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the From address row and opens the Use Mailbox row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control57() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                </tr>" & vbCrLf &
            "                                <tr>" & vbCrLf &
            "                                    <td class=""style16"">" & vbCrLf &
            "                                        Use Mailbox to Send</td>" & vbCrLf &
            "                                    <td class=""style3"">" & vbCrLf &
            "                                        :</td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 19244, 433, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Yes, value True, is selected by default. This matches the MailboxSettings div starting with
    ''' display:block, so the account fields show on the first render.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control59() As ListItem
        Dim item As New ListItem()
        item.Value = "True"
        item.Selected = True
        item.Text = "Yes"
        Return item
    End Function

    ''' <summary>
    ''' No, value False. Choosing it makes showHideAccountSettings slide the account fields up.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control60() As ListItem
        Dim item As New ListItem()
        item.Value = "False"
        item.Text = "No"
        Return item
    End Function

    ''' <summary>
    ''' Adds Yes before No, so index 0 is True.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Sub __BuildControl__control58(__ctrl As ListItemCollection)
        __ctrl.Add(__BuildControl__control59())
        __ctrl.Add(__BuildControl__control60())
    End Sub

    ''' <summary>
    ''' The onclick attribute sits on the list's outer element, so a click on either radio button
    ''' bubbles up to it. By that time the clicked radio is already checked, so
    ''' showHideAccountSettings reads the new value.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlUseMailboxtoSend() As RadioButtonList
        Dim ctrl As New RadioButtonList()
        UseMailboxtoSend = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "UseMailboxtoSend"
        ' Only the client-side slide happens here: no postback is triggered, so the server sees
        ' the choice only when the form is submitted.
        CType(ctrl, IAttributeAccessor).SetAttribute("onclick", "showHideAccountSettings();")
        ctrl.RepeatDirection = RepeatDirection.Horizontal
        __BuildControl__control58(ctrl.Items)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 19677, 386, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the Use Mailbox row and opens the TLS row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control61() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                </tr>" & vbCrLf &
            "                                <tr>" & vbCrLf &
            "                                    <td class=""style12"">" & vbCrLf &
            "                                        Send Mail via TLS</td>" & vbCrLf &
            "                                    <td class=""style3"">" & vbCrLf &
            "                                        :</td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 20063, 431, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Yes, value True, is not selected by default.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control63() As ListItem
        Dim item As New ListItem()
        item.Value = "True"
        item.Text = "Yes"
        Return item
    End Function

    ''' <summary>
    ''' No, value False, is the default TLS choice.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control64() As ListItem
        Dim item As New ListItem()
        item.Selected = True
        item.Value = "False"
        item.Text = "No"
        Return item
    End Function

    ''' <summary>
    ''' Adds Yes before No, so index 0 is True.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Sub __BuildControl__control62(__ctrl As ListItemCollection)
        __ctrl.Add(__BuildControl__control63())
        __ctrl.Add(__BuildControl__control64())
    End Sub

    ''' <summary>
    ''' TLS radio list with no AutoPostBack, read only on submit.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlMailTLS() As RadioButtonList
        Dim ctrl As New RadioButtonList()
        MailTLS = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MailTLS"
        ctrl.RepeatDirection = RepeatDirection.Horizontal
        __BuildControl__control62(ctrl.Items)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 20494, 340, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the email table. The account fields that follow go into their own div so they can be
    ''' shown and hidden as a block.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control65() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                </tr>" & vbCrLf &
            "                            </table>" & vbCrLf &
            "                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 20834, 150, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' First child of MailboxSettings. It opens the account table and its User Name row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control66() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                            <table class=""style1"" style=""vertical-align: top;"">" & vbCrLf &
            "                                <tr>" & vbCrLf &
            "                                    <td class=""style16"">" & vbCrLf &
            "                                        User Name</td>" & vbCrLf &
            "                                    <td class=""style3"">" & vbCrLf &
            "                                        :</td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 21070, 422, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Mailbox user name, capped at 50 characters in the browser.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlUserName() As TextBox
        Dim ctrl As New TextBox()
        UserName = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "UserName"
        ctrl.MaxLength = 50
        ctrl.Width = New Unit(255, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 21492, 85, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the user name row and opens the password row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control67() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                </tr>" & vbCrLf &
            "                                <tr>" & vbCrLf &
            "                                    <td class=""style16"">" & vbCrLf &
            "                                        Password</td>" & vbCrLf &
            "                                    <td class=""style3"">" & vbCrLf &
            "                                        :</td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 21577, 422, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Mailbox password, capped at 50 characters. In password mode it is re-rendered empty after a
    ''' postback.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlPassword() As TextBox
        Dim ctrl As New TextBox()
        Password = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "Password"
        ctrl.MaxLength = 50
        ctrl.TextMode = TextBoxMode.Password
        ctrl.AutoCompleteType = AutoCompleteType.Disabled
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        ctrl.Width = New Unit(255, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 21999, 152, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the password row and opens the Domain Name row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control68() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                </tr>" & vbCrLf &
            "                                <tr>" & vbCrLf &
            "                                    <td class=""style16"">Domain Name</td>" & vbCrLf &
            "                                    <td class=""style3"">" & vbCrLf &
            "                                        :</td>" & vbCrLf &
            "                                    <td>" & vbCrLf &
            "                                        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22151, 383, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Mailbox domain, capped at 50 characters.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlDomainName() As TextBox
        Dim ctrl As New TextBox()
        DomainName = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "DomainName"
        ctrl.MaxLength = 50
        ctrl.Width = New Unit(255, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22534, 87, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the account table inside the MailboxSettings div.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control69() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                    </td>" & vbCrLf &
            "                                </tr>" & vbCrLf &
            "                            </table>" & vbCrLf &
            "                            ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22621, 150, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Server-side div holding the mailbox account fields. showHideAccountSettings slides it by the
    ''' id MailboxSettings. Hiding it only changes its display, so its text boxes still post their
    ''' values.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlMailboxSettings() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        MailboxSettings = ctrl
        ctrl.ID = "MailboxSettings"
        ' Starts visible, which matches Yes being the default for Use Mailbox to Send.
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "display: block; vertical-align: top;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control66())
        parser.AddParsedSubObject(__BuildControlUserName())
        parser.AddParsedSubObject(__BuildControl__control67())
        parser.AddParsedSubObject(__BuildControlPassword())
        parser.AddParsedSubObject(__BuildControl__control68())
        parser.AddParsedSubObject(__BuildControlDomainName())
        parser.AddParsedSubObject(__BuildControl__control69())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 20984, 1793, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the email fieldset and opens the Proxy Server Settings fieldset and table, ending
    ''' inside the proxy server cell.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control70() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                        </fieldset>" & vbCrLf &
            vbCrLf &
            "                        <br />" & vbCrLf &
            vbCrLf &
            "                        <fieldset style=""width: 450px; padding-left: 7px; padding-bottom: 10px;"">" & vbCrLf &
            "                         <legend>Proxy Server Settings</legend>" & vbCrLf &
            vbCrLf &
            "                            If required, specify proxy settings for checking for new builds (This can be configured later).<br /><br />" & vbCrLf &
            "                            <table border=""0"" cellpadding=""0"" cellspacing=""0"">" & vbCrLf &
            "                            <tr>" & vbCrLf &
            "                                <td style=""width: 90px; height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                    Proxy Server :" & vbCrLf &
            "                                </td>" & vbCrLf &
            "                                <td style=""width: 5px; height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                </td>" & vbCrLf &
            "                                <td style=""height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 22777, 926, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Proxy address. The next literal asks for ServerName:PortNumber, but the box accepts any text
    ''' up to 100 characters.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlProxyServer() As TextBox
        Dim ctrl As New TextBox()
        ProxyServer = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ProxyServer"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(295, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 23703, 89, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the proxy server cell with its format hint and opens the proxy user name row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control71() As LiteralControl
        Dim ctrl As New LiteralControl(" " & vbCrLf &
            "                                    <br />" & vbCrLf &
            "                                    Format is ""ServerName:PortNumber""" & vbCrLf &
            "                                </td>" & vbCrLf &
            "                            </tr>" & vbCrLf &
            "                            <tr>" & vbCrLf &
            "                                <td style=""width: 90px; height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                    User Name :" & vbCrLf &
            "                                </td>" & vbCrLf &
            "                                <td style=""width: 5px; height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                </td>" & vbCrLf &
            "                                <td style=""height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 23792, 657, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Proxy user name, capped at 100 characters.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlProxyUserName() As TextBox
        Dim ctrl As New TextBox()
        ProxyUserName = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ProxyUserName"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(295, UnitType.Pixel)
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 24449, 91, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the user name row and opens the proxy password row.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control72() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                </td>" & vbCrLf &
            "                            </tr>" & vbCrLf &
            "                            <tr>" & vbCrLf &
            "                                <td style=""width: 90px; height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                    Password :" & vbCrLf &
            "                                </td>" & vbCrLf &
            "                                <td style=""width: 5px; height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                </td>" & vbCrLf &
            "                                <td style=""height: 25px; vertical-align: top;"">" & vbCrLf &
            "                                    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 24540, 540, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Proxy password, in password mode with autocomplete off, so it is re-rendered empty after a
    ''' postback.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlProxyPassword() As TextBox
        Dim ctrl As New TextBox()
        ProxyPassword = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "ProxyPassword"
        ctrl.MaxLength = 100
        ctrl.Width = New Unit(295, UnitType.Pixel)
        ctrl.TextMode = TextBoxMode.Password
        ctrl.AutoCompleteType = AutoCompleteType.Disabled
        CType(ctrl, IAttributeAccessor).SetAttribute("autocomplete", "off")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 25080, 158, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the proxy fieldset, the right column, the outer layout table and the padding div that
    ''' __BuildControl__control33 opened.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control73() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf &
            "                                    <br />" & vbCrLf &
            "                                </td>" & vbCrLf &
            "                            </tr>" & vbCrLf &
            "                            </table>" & vbCrLf &
            "                         </fieldset>       " & vbCrLf &
            "                    </td>" & vbCrLf &
            "                </tr>" & vbCrLf &
            vbCrLf &
            "            </table>" & vbCrLf &
            "             " & vbCrLf &
            "            </div>" & vbCrLf &
            "        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 25238, 320, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The only page view. Its 43 children alternate markup literals with input controls, and the
    ''' literals open and close the tables and fieldsets around the inputs. Inserting or moving a
    ''' control means splitting or adjusting the neighbouring literals so the HTML stays balanced.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlMiscellaneousPage() As Telerik.Web.UI.RadPageView
        Dim ctrl As New Telerik.Web.UI.RadPageView()
        MiscellaneousPage = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MiscellaneousPage"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control33())
        parser.AddParsedSubObject(__BuildControlAuthenticationMedthod())
        parser.AddParsedSubObject(__BuildControl__control37())
        parser.AddParsedSubObject(__BuildControlADDomainNetBIOS())
        parser.AddParsedSubObject(__BuildControl__control38())
        parser.AddParsedSubObject(__BuildControlADDomainLDAP())
        parser.AddParsedSubObject(__BuildControl__control39())
        parser.AddParsedSubObject(__BuildControlLabel11())
        parser.AddParsedSubObject(__BuildControl__control40())
        parser.AddParsedSubObject(__BuildControlLDAP())
        parser.AddParsedSubObject(__BuildControl__control44())
        parser.AddParsedSubObject(__BuildControlWindowsSyncUserID())
        parser.AddParsedSubObject(__BuildControl__control45())
        parser.AddParsedSubObject(__BuildControlWindowsSyncPassword())
        parser.AddParsedSubObject(__BuildControl__control46())
        parser.AddParsedSubObject(__BuildControlCheckPasswordButton1())
        parser.AddParsedSubObject(__BuildControl__control47())
        parser.AddParsedSubObject(__BuildControlFIPSMode())
        parser.AddParsedSubObject(__BuildControl__control51())
        parser.AddParsedSubObject(__BuildControlURLLabel())
        parser.AddParsedSubObject(__BuildControl__control52())
        parser.AddParsedSubObject(__BuildControlEmergencyAccessPassword())
        parser.AddParsedSubObject(__BuildControl__control53())
        parser.AddParsedSubObject(__BuildControlConfirmPassword())
        parser.AddParsedSubObject(__BuildControl__control54())
        parser.AddParsedSubObject(__BuildControlEmailServer())
        parser.AddParsedSubObject(__BuildControl__control55())
        parser.AddParsedSubObject(__BuildControlPortNumber())
        parser.AddParsedSubObject(__BuildControl__control56())
        parser.AddParsedSubObject(__BuildControlMB_SMTPAddress())
        parser.AddParsedSubObject(__BuildControl__control57())
        parser.AddParsedSubObject(__BuildControlUseMailboxtoSend())
        parser.AddParsedSubObject(__BuildControl__control61())
        parser.AddParsedSubObject(__BuildControlMailTLS())
        parser.AddParsedSubObject(__BuildControl__control65())
        parser.AddParsedSubObject(__BuildControlMailboxSettings())
        parser.AddParsedSubObject(__BuildControl__control70())
        parser.AddParsedSubObject(__BuildControlProxyServer())
        parser.AddParsedSubObject(__BuildControl__control71())
        parser.AddParsedSubObject(__BuildControlProxyUserName())
        parser.AddParsedSubObject(__BuildControl__control72())
        parser.AddParsedSubObject(__BuildControlProxyPassword())
        parser.AddParsedSubObject(__BuildControl__control73())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8662, 16918, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Trailing content of the multipage, after its only page view.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control74() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        <!-- End of Miscellaneous Tab -->" & vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 25580, 53, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Multipage shown by RadTabStrip1 through its MultiPageID. SelectedIndex 0 makes the
    ''' Miscellaneous page view visible by default.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlRadMultiPage1() As Telerik.Web.UI.RadMultiPage
        Dim ctrl As New Telerik.Web.UI.RadMultiPage()
        RadMultiPage1 = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "RadMultiPage1"
        ctrl.SelectedIndex = 0
        ctrl.Width = New Unit(1000, UnitType.Pixel)
        ctrl.CssClass = "multiPage"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control32())
        parser.AddParsedSubObject(__BuildControlMiscellaneousPage())
        parser.AddParsedSubObject(__BuildControl__control74())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 8483, 17173, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Opens the right-aligned button bar, 1002 px wide to line up with the tab strip.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control75() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        <div style=""width: 1002px; text-align:right; padding-top: 10px;"">")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 25656, 75, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Link text. DisableNextButton replaces it in the browser with Please Wait... on the first
    ''' click.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control76() As LiteralControl
        Dim ctrl As New LiteralControl("Next")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 25848, 4, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The Next link. return false stops the browser from following the link on its own, and
    ''' DisableNextButton then navigates to the same href. On this link that href holds the postback
    ''' script, so the postback happens once and later clicks are ignored.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlNextButton() As LinkButton
        Dim ctrl As New LinkButton()
        NextButton = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "NextButton"
        ctrl.CssClass = "stLink2"
        ctrl.OnClientClick = "DisableNextButton(); return false;"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control76())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 25731, 138, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes the button bar and the paddingContainer and innerPageContainer divs opened at the top
    ''' of the panel.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control77() As LiteralControl
        Dim ctrl As New LiteralControl("</div>" & vbCrLf &
            vbCrLf &
            "        <!-- End of Content Area -->" & vbCrLf &
            "        <br />" & vbCrLf &
            "        </div>" & vbCrLf &
            "        </div>" & vbCrLf &
            "        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 25869, 104, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Ajax panel holding the title, tab strip, multipage and Next link. Postbacks from controls
    ''' inside it are sent as ajax requests, and the panel's content is re-rendered in place.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlMainPanel() As Telerik.Web.UI.RadAjaxPanel
        Dim ctrl As New Telerik.Web.UI.RadAjaxPanel()
        MainPanel = ctrl
        ctrl.ApplyStyleSheetSkin(Me)
        ctrl.ID = "MainPanel"
        ' 100% width and height, with overflow auto set below, so long content scrolls inside the
        ' panel instead of stretching the page.
        ctrl.Width = New Unit(100, UnitType.Percentage)
        ctrl.Height = New Unit(100, UnitType.Percentage)
        ctrl.CssClass = "mainPanel"
        CType(ctrl, IAttributeAccessor).SetAttribute("style", "overflow: auto;")
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control27())
        parser.AddParsedSubObject(__BuildControlImage1())
        parser.AddParsedSubObject(__BuildControl__control28())
        parser.AddParsedSubObject(__BuildControlRadTabStrip1())
        parser.AddParsedSubObject(__BuildControl__control31())
        parser.AddParsedSubObject(__BuildControlRadMultiPage1())
        parser.AddParsedSubObject(__BuildControl__control75())
        parser.AddParsedSubObject(__BuildControlNextButton())
        parser.AddParsedSubObject(__BuildControl__control77())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 7343, 18653, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes outerPageContainer, which wraps the ajax panel.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control78() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "        </div>" & vbCrLf & vbCrLf & "        ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 25996, 28, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Target of displayPopupMessage through its popupmessage class. It sits outside the ajax
    ''' panel, so partial updates of the panel do not replace it while a message is fading.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlPopUpMessage() As HtmlGenericControl
        Dim ctrl As New HtmlGenericControl("div")
        PopUpMessage = ctrl
        ctrl.ID = "PopUpMessage"
        CType(ctrl, IAttributeAccessor).SetAttribute("class", "popupmessage")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 26024, 65, False})
        Return ctrl
    End Function

    <DebuggerNonUserCode>
    Private Function __BuildControl__control79() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "    ")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 26089, 6, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' The single server form. Its child order places the script manager first, then the ajax
    ''' manager, then the content, with the pop-up div last.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControlform1() As HtmlForm
        Dim ctrl As New HtmlForm()
        form1 = ctrl
        ctrl.ID = "form1"
        Dim parser As IParserAccessor = ctrl
        parser.AddParsedSubObject(__BuildControl__control9())
        parser.AddParsedSubObject(__BuildControlRadScriptManager1())
        parser.AddParsedSubObject(__BuildControl__control10())
        parser.AddParsedSubObject(__BuildControlRadAjaxManager1())
        parser.AddParsedSubObject(__BuildControl__control26())
        parser.AddParsedSubObject(__BuildControlMainPanel())
        parser.AddParsedSubObject(__BuildControl__control78())
        parser.AddParsedSubObject(__BuildControlPopUpMessage())
        parser.AddParsedSubObject(__BuildControl__control79())
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 5493, 20609, False})
        Return ctrl
    End Function

    ''' <summary>
    ''' Closes body and html. It is the last child of the page, so nothing renders after it.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Function __BuildControl__control80() As LiteralControl
        Dim ctrl As New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>")
        Me.__PageInspector_SetTraceData(New Object() {ctrl, Nothing, 26102, 18, True})
        Return ctrl
    End Function

    ''' <summary>
    ''' Adds the page's top-level children in render order: doctype, head, body opening, form,
    ''' closing tags.
    ''' </summary>
    <DebuggerNonUserCode>
    Private Sub __BuildControlTree(__ctrl As setup_systemsettings_aspx)
        ' Set before any child exists, so this page's view state is always encrypted whichever
        ' controls ask for it.
        __ctrl.ViewStateEncryptionMode = Global.System.Web.UI.ViewStateEncryptionMode.Always
        ' Runs before the child builders, so culture settings are in place before any control is
        ' created.
        InitializeCulture()
        Dim parser As IParserAccessor = __ctrl
        parser.AddParsedSubObject(__BuildControl__control2())
        parser.AddParsedSubObject(__BuildControlHead1())
        parser.AddParsedSubObject(__BuildControl__control8())
        parser.AddParsedSubObject(__BuildControlform1())
        parser.AddParsedSubObject(__BuildControl__control80())
    End Sub

    ''' <summary>
    ''' The base initialization runs first, then the full control tree is built, then the two file
    ''' dependencies from the shared field are attached to this instance.
    ''' </summary>
    <DebuggerNonUserCode>
    Protected Overrides Sub FrameworkInitialize()
        MyBase.FrameworkInitialize()
        __BuildControlTree(Me)
        AddWrappedFileDependencies(__fileDependencies)
    End Sub

    ''' <summary>
    ''' Returns a fixed value instead of one computed at run time, so every instance of this page
    ''' type reports the same code.
    ''' </summary>
    <DebuggerNonUserCode>
    Public Overrides Function GetTypeHashCode() As Integer
        Return 1458978696
    End Function

    ''' <summary>
    ''' Adds nothing to request handling. The base page runs the full life cycle for this request.
    ''' </summary>
    <DebuggerNonUserCode>
    Public Overrides Sub ProcessRequest(context As HttpContext)
        MyBase.ProcessRequest(context)
    End Sub
End Class
End Namespace
