<%-- Stand-in for the host's rich text editor control; its class is in stubs/DotNetNuke/UI.vb. --%>
<%@ Control AutoEventWireup="false" Inherits="DotNetNuke.UI.UserControls.TextEditor" %>
