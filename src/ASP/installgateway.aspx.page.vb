' Builds the whole control tree for a gateway-installation help page in code rather than from
' markup. FrameworkInitialize calls BuildControlTree, which calls Build functions that each create
' one control, set its ID and properties, and add their children through
' IParserAccessor.AddParsedSubObject. The order of those calls is the order of the rendered HTML.
' Several Build functions also store the new control in a page member, such as Head1, form1 or
' MainPanel, so other page code can reach it. Two shared fields hold the file-dependency list,
' which is computed once and reused by later instances.
Imports System.Web.UI
Imports System.Web.UI.HtmlControls
Imports System.Web.UI.WebControls

Namespace ASP

    ''' <summary>
    ''' Page type that derives from the admin_remotesessions_installgateway page class and fills the
    ''' members it assigns, such as litHead, Head1, RadScriptManager1, Image2, InstallGateway,
    ''' MainPanel and form1, with the controls built here.
    ''' </summary>
    Public Class admin_remotesessions_installgateway_aspx
        Inherits Global.admin_remotesessions_installgateway

        ''' <summary>
        ''' Shared across all instances; set to True only after wrappedFileDependencies has been
        ''' assigned, so later constructors skip the dependency setup.
        ''' </summary>
        Private Shared initialized As Boolean
        ''' <summary>
        ''' Result of GetWrappedFileDependencies for the page and its code file, passed to
        ''' AddWrappedFileDependencies in FrameworkInitialize on every request.
        ''' </summary>
        Private Shared wrappedFileDependencies As Object

        Public Sub New()
            Me.AppRelativeVirtualPath = "~/admin/remotesessions/installgateway.aspx"
            If Not initialized Then
                ' Declares an upper bound of 1, which gives two elements: the page path and its
                ' code file path.
                Dim dependencies(1) As String
                dependencies(0) = "~/admin/remotesessions/installgateway.aspx"
                dependencies(1) = "~/admin/remotesessions/installgateway.aspx.vb"
                wrappedFileDependencies = GetWrappedFileDependencies(dependencies)
                initialized = True
            End If
            ' Runs on every construction, outside the initialized guard, so each request's script
            ' timeout is raised to this value.
            Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False means handlers such as Page_Load are not hooked up by name, so any page
        ''' events must be wired explicitly.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents As Boolean
            Get
                Return False
            End Get
        End Property

        Private Function BuildDocumentStart() As LiteralControl
            Return New LiteralControl(vbCrLf & vbCrLf & "<!DOCTYPE html>" & vbCrLf & vbCrLf & "<html xmlns=""http://www.w3.org/1999/xhtml"">" & vbCrLf)
        End Function

        ''' <summary>
        ''' The "~" Href is resolved against the application root when rendered, while rel and type
        ''' go through IAttributeAccessor and are written out as raw attributes.
        ''' </summary>
        Private Function BuildStylesheetLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/stylesheet-8000.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        Private Function BuildMenuStylesheetLink() As HtmlLink
            Dim link As New HtmlLink()
            link.Href = "~/App_Themes/Menu.Metro.css"
            CType(link, IAttributeAccessor).SetAttribute("rel", "stylesheet")
            CType(link, IAttributeAccessor).SetAttribute("type", "text/css")
            Return link
        End Function

        ''' <summary>
        ''' These script paths are root-absolute rather than "~"-relative, so they are not adjusted
        ''' when the application runs under a virtual directory.
        ''' </summary>
        Private Function BuildScriptsLiteral() As LiteralControl
            Return New LiteralControl(vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/jquery-3.4.1.min.js""></script>" & vbCrLf &
                "<script type=""text/javascript"" src=""/App_JScript/cs_library-8806.min.js""></script>" & vbCrLf)
        End Function

        ''' <summary>
        ''' Renders an empty title element that page code can fill through the page's Title.
        ''' </summary>
        Private Function BuildTitle() As HtmlTitle
            Return New HtmlTitle()
        End Function

        ''' <summary>
        ''' litHead is the hook that lets page code inject extra head markup after the fixed scripts
        ''' and title.
        ''' </summary>
        Private Function BuildLitHead() As Literal
            Dim literal As New Literal()
            litHead = literal
            literal.ID = "litHead"
            Return literal
        End Function

        ''' <summary>
        ''' Defines two client functions: DownloadGatewayInstaller navigates the current window to
        ''' the installer path, and DownloadInstallGuide opens the guide in a new window and focuses
        ''' it. The InstallGateway button calls DownloadInstallGuide.
        ''' </summary>
        Private Function BuildGatewayScriptLiteral() As LiteralControl
            Return New LiteralControl(vbCrLf &
                "    <script type=""text/javascript"">" & vbCrLf &
                vbCrLf &
                "    function DownloadGatewayInstaller() {" & vbCrLf &
                "        document.location.href = '/downloads/PasswordstateGatewayInstaller.exe';" & vbCrLf &
                "    }" & vbCrLf &
                vbCrLf &
                "    function DownloadInstallGuide() {" & vbCrLf &
                "        var win = window.open('https://docs.example/downloads/version8/Passwordstate_Remote_Session_Launcher_Gateway_Install_Guide.pdf', '_blank');" & vbCrLf &
                "        win.focus();" & vbCrLf &
                "    }" & vbCrLf &
                "            " & vbCrLf &
                "</script> " & vbCrLf)
        End Function

        ''' <summary>
        ''' Wraps the inline script literal as the child of a RadCodeBlock placed inside the head.
        ''' </summary>
        Private Function BuildCodeBlock() As Telerik.Web.UI.RadCodeBlock
            Dim codeBlock As New Telerik.Web.UI.RadCodeBlock()
            Dim parser As IParserAccessor = codeBlock
            parser.AddParsedSubObject(BuildGatewayScriptLiteral())
            Return codeBlock
        End Function

        ''' <summary>
        ''' Child order here becomes head output order: both stylesheets, the library scripts, the
        ''' title, litHead, and then the inline script block.
        ''' </summary>
        Private Function BuildHead1() As HtmlHead
            Dim head As New HtmlHead("head")
            Head1 = head
            head.ID = "Head1"
            Dim parser As IParserAccessor = head
            parser.AddParsedSubObject(BuildStylesheetLink())
            parser.AddParsedSubObject(BuildMenuStylesheetLink())
            parser.AddParsedSubObject(BuildScriptsLiteral())
            parser.AddParsedSubObject(BuildTitle())
            parser.AddParsedSubObject(BuildLitHead())
            parser.AddParsedSubObject(BuildCodeBlock())
            Return head
        End Function

        Private Function BuildBodyStartLiteral() As LiteralControl
            Return New LiteralControl(vbCrLf & "<body>" & vbCrLf & "    ")
        End Function

        Private Function BuildFormStartLiteral() As LiteralControl
            Return New LiteralControl(vbCrLf & "     ")
        End Function

        ''' <summary>
        ''' AsyncPostBackTimeout is in seconds, so 3600 allows asynchronous postbacks to run for an
        ''' hour. This control is added to the form before MainPanel, which is the order the Ajax
        ''' panel needs.
        ''' </summary>
        Private Function BuildRadScriptManager1() As Telerik.Web.UI.RadScriptManager
            Dim scriptManager As New Telerik.Web.UI.RadScriptManager()
            RadScriptManager1 = scriptManager
            scriptManager.ID = "RadScriptManager1"
            scriptManager.AsyncPostBackTimeout = 3600
            Return scriptManager
        End Function

        Private Function BuildOuterContainerLiteral() As LiteralControl
            Return New LiteralControl(vbCrLf & vbCrLf &
                "     <div id=""outerPageContainer"" class=""outerPageContainer"">" & vbCrLf &
                "        ")
        End Function

        ''' <summary>
        ''' Opens three divs: innerPageContainer, paddingContainer and title. The description
        ''' literal closes title, and BuildPanelEndLiteral closes the other two, so changing one of
        ''' these strings requires checking the others.
        ''' </summary>
        Private Function BuildInnerContainerLiteral() As LiteralControl
            Return New LiteralControl(vbCrLf &
                "        <div id=""innerPageContainer"" class=""innerPageContainer"" style=""overflow: visible;"">" & vbCrLf &
                "            <div id=""paddingContainer"" class=""paddingContainer"">" & vbCrLf &
                "         <div class=""title"">")
        End Function

        Private Function BuildImage2() As Image
            Dim img As New Image()
            Image2 = img
            ' The skin is applied before the properties below are set, so the explicit values
            ' override anything the theme supplies.
            img.ApplyStyleSheetSkin(Me)
            img.ID = "Image2"
            img.ImageUrl = "~/images/black-credentials-16.png"
            img.ImageAlign = ImageAlign.Baseline
            Return img
        End Function

        Private Function BuildDescriptionLiteral() As LiteralControl
            Return New LiteralControl("&nbsp;Install Browser Based Remote Session Launcher Gateway</div> " & vbCrLf &
                "    <div class=""line"" style=""width: 480px;""></div>  " & vbCrLf &
                "        By default, the Browser Based Remote Session Launcher Gateway does not need to be installed separately, as it comes standard with your Passwordstate install." & vbCrLf &
                "        <br /><br />" & vbCrLf &
                "        However, the Gateway itself can be installed on a separate server, and you can configure Passwordstate to communicate with that Gateway install." & vbCrLf &
                "        <br /><br />" & vbCrLf &
                "        Regardless of whether or not you deploy the Gateway separately, there is some configuration work required to configure an SSL Certificate for the Gateway, and to install the Gateway Windows Service." & vbCrLf &
                vbCrLf &
                "        <br /><br />" & vbCrLf &
                "        Please click the button below for instructions for configuring the Browser Based Gateway." & vbCrLf &
                vbCrLf &
                "        <br /><br />" & vbCrLf &
                "        ")
        End Function

        Private Function BuildInstallGatewayLabel() As LiteralControl
            Return New LiteralControl("<img src=""/images/black-help-16.png"" alt="""" style=""vertical-align: text-bottom; padding-right: 8px; padding-top: 4px; border-style: none;"" />Install and Configure Gateway Documenation")
        End Function

        ''' <summary>
        ''' Clicking runs DownloadInstallGuide on the client first. The script does not cancel the
        ''' click, so the LinkButton still posts back, and CausesValidation False keeps that
        ''' postback from triggering validators.
        ''' </summary>
        Private Function BuildInstallGateway() As LinkButton
            Dim button As New LinkButton()
            InstallGateway = button
            button.ApplyStyleSheetSkin(Me)
            button.ID = "InstallGateway"
            button.CssClass = "stLink2"
            button.CausesValidation = False
            button.Height = New Unit(22.0R, UnitType.Pixel)
            button.OnClientClick = "DownloadInstallGuide();"
            Dim parser As IParserAccessor = button
            parser.AddParsedSubObject(BuildInstallGatewayLabel())
            Return button
        End Function

        Private Function BuildPanelEndLiteral() As LiteralControl
            Return New LiteralControl("       " & vbCrLf &
                "        <br /><br /><br /> " & vbCrLf &
                "    " & vbCrLf &
                "    </div>" & vbCrLf &
                "            </div>" & vbCrLf &
                "    ")
        End Function

        ''' <summary>
        ''' Panel that fills its container and holds the visible content, in order: the container
        ''' divs, icon, description text, guide button, and closing divs.
        ''' </summary>
        Private Function BuildMainPanel() As Telerik.Web.UI.RadAjaxPanel
            Dim panel As New Telerik.Web.UI.RadAjaxPanel()
            MainPanel = panel
            panel.ApplyStyleSheetSkin(Me)
            panel.ID = "MainPanel"
            panel.Width = New Unit(100.0R, UnitType.Percentage)
            panel.Height = New Unit(100.0R, UnitType.Percentage)
            panel.CssClass = "mainPanel"
            Dim parser As IParserAccessor = panel
            parser.AddParsedSubObject(BuildInnerContainerLiteral())
            parser.AddParsedSubObject(BuildImage2())
            parser.AddParsedSubObject(BuildDescriptionLiteral())
            parser.AddParsedSubObject(BuildInstallGateway())
            parser.AddParsedSubObject(BuildPanelEndLiteral())
            Return panel
        End Function

        Private Function BuildOuterContainerEndLiteral() As LiteralControl
            ' Closes outerPageContainer, which BuildOuterContainerLiteral opened.
            Return New LiteralControl(vbCrLf & "    </div>" & vbCrLf & vbCrLf & "    " & vbCrLf & "    ")
        End Function

        ''' <summary>
        ''' The form holds the script manager and then the outer container around MainPanel; the
        ''' outer container's opening and closing literals sit on either side of the panel.
        ''' </summary>
        Private Function BuildForm1() As HtmlForm
            Dim form As New HtmlForm()
            form1 = form
            form.ID = "form1"
            Dim parser As IParserAccessor = form
            parser.AddParsedSubObject(BuildFormStartLiteral())
            parser.AddParsedSubObject(BuildRadScriptManager1())
            parser.AddParsedSubObject(BuildOuterContainerLiteral())
            parser.AddParsedSubObject(BuildMainPanel())
            parser.AddParsedSubObject(BuildOuterContainerEndLiteral())
            Return form
        End Function

        Private Function BuildDocumentEnd() As LiteralControl
            Return New LiteralControl(vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf)
        End Function

        ''' <summary>
        ''' View state encryption is forced and InitializeCulture runs before any child is added, so
        ''' the culture is in effect while the tree is built. The top-level order is doctype and
        ''' html open, head, body open, form, then the body and html close.
        ''' </summary>
        Private Sub BuildControlTree(ByVal ctrl As admin_remotesessions_installgateway_aspx)
            ctrl.ViewStateEncryptionMode = System.Web.UI.ViewStateEncryptionMode.Always
            InitializeCulture()
            Dim parser As IParserAccessor = ctrl
            parser.AddParsedSubObject(BuildDocumentStart())
            parser.AddParsedSubObject(BuildHead1())
            parser.AddParsedSubObject(BuildBodyStartLiteral())
            parser.AddParsedSubObject(BuildForm1())
            parser.AddParsedSubObject(BuildDocumentEnd())
        End Sub

        ''' <summary>
        ''' The base initialization runs first, then the tree is built, the file dependencies are
        ''' registered, and ValidateInput turns on request validation for the form, query string and
        ''' cookie values that are read later.
        ''' </summary>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            BuildControlTree(Me)
            AddWrappedFileDependencies(wrappedFileDependencies)
            Request.ValidateInput()
        End Sub

        ''' <summary>
        ''' Returns a fixed constant rather than computing a hash.
        ''' </summary>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 1676527587
        End Function

        ''' <summary>
        ''' Only passes the request on to the base page processing.
        ''' </summary>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
