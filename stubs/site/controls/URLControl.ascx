<%-- Stand-in for the host's link and file picker control; its class is in stubs/DotNetNuke/UI.vb. --%>
<%@ Control AutoEventWireup="false" Inherits="DotNetNuke.UI.UserControls.UrlControl" %>
