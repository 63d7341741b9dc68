<%@ Page Language="VB" AutoEventWireup="false" CodeFile="installgateway.aspx.vb" ViewStateEncryptionMode="Always" Inherits="admin_remotesessions_installgateway" %>

<!DOCTYPE html>

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
<link href="~/App_Themes/stylesheet-8000.css" rel="stylesheet" type="text/css"/>
<link href="~/App_Themes/Menu.Metro.css" rel="stylesheet" type="text/css" />
<script type="text/javascript" src="/App_JScript/jquery-3.4.1.min.js"></script>
<script type="text/javascript" src="/App_JScript/cs_library-8806.min.js"></script>
<title></title>
<asp:Literal ID="litHead" runat="server" />
<telerik:RadCodeBlock runat="server">
    <script type="text/javascript">

    function DownloadGatewayInstaller() {
        document.location.href = '/downloads/PasswordstateGatewayInstaller.exe';
    }

    function DownloadInstallGuide() {
        var win = window.open('https://docs.example/downloads/version8/Passwordstate_Remote_Session_Launcher_Gateway_Install_Guide.pdf', '_blank');
        win.focus();
    }
            
</script> 
</telerik:RadCodeBlock>
</head>
<body>
    <form id="form1" runat="server">
     <telerik:RadScriptManager ID="RadScriptManager1" AsyncPostBackTimeout="3600" runat="server"></telerik:RadScriptManager>

     <div id="outerPageContainer" class="outerPageContainer">
        <telerik:RadAjaxPanel ID="MainPanel" runat="server" Width="100%" Height="100%" CssClass="mainPanel">
        <div id="innerPageContainer" class="innerPageContainer" style="overflow: visible;">
            <div id="paddingContainer" class="paddingContainer">
         <div class="title"><asp:Image ID="Image2" runat="server" ImageUrl="~/images/black-credentials-16.png" ImageAlign="Baseline" />&nbsp;Install Browser Based Remote Session Launcher Gateway</div> 
    <div class="line" style="width: 480px;"></div>  
        By default, the Browser Based Remote Session Launcher Gateway does not need to be installed separately, as it comes standard with your Passwordstate install.
        <br /><br />
        However, the Gateway itself can be installed on a separate server, and you can configure Passwordstate to communicate with that Gateway install.
        <br /><br />
        Regardless of whether or not you deploy the Gateway separately, there is some configuration work required to configure an SSL Certificate for the Gateway, and to install the Gateway Windows Service.

        <br /><br />
        Please click the button below for instructions for configuring the Browser Based Gateway.

        <br /><br />
        <asp:LinkButton ID="InstallGateway" CssClass="stLink2" runat="server" CausesValidation="false" Height="22" OnClientClick="DownloadInstallGuide();"><img src="/images/black-help-16.png" alt="" style="vertical-align: text-bottom; padding-right: 8px; padding-top: 4px; border-style: none;" />Install and Configure Gateway Documenation</asp:LinkButton>       
        <br /><br /><br /> 
    
    </div>
            </div>
    </telerik:RadAjaxPanel>
    </div>

    
    </form>
</body>
</html>
