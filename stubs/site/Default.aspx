<%@ Page AutoEventWireup="false" Inherits="DotNetNuke.Framework.DefaultPage" ValidateRequest="false" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <meta charset="utf-8" />
    <title>psSlideRotator</title>
    <script src="/Resources/Shared/Scripts/jquery/jquery.min.js" type="text/javascript"></script>
    <link href="/DesktopModules/psSlideRotator/module.css" type="text/css" rel="stylesheet" />
    <asp:PlaceHolder ID="CSS" runat="server" />
</head>
<body>
    <form id="Form" runat="server">
        <asp:PlaceHolder ID="ContentPane" runat="server" />
    </form>
</body>
</html>
