<%-- Stand-in for the host's audit line control; its class is in stubs/DotNetNuke/UI.vb. --%>
<%@ Control AutoEventWireup="false" Inherits="DotNetNuke.UI.UserControls.ModuleAuditControl" %>
