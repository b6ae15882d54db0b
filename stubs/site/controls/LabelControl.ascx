<%-- Stand-in for the host's field label control; its class is in stubs/DotNetNuke/UI.vb. --%>
<%@ Control AutoEventWireup="false" Inherits="DotNetNuke.UI.UserControls.LabelControl" %>
