<%@ Control AutoEventWireup="false" Inherits="GaldeNo.Modules.psSlideRotator.EditPSimageRotator" %>
<%@ Register TagPrefix="dnn" TagName="Label" Src="~/controls/LabelControl.ascx" %>
<%@ Register TagPrefix="dnn" TagName="TextEditor" Src="~/controls/TextEditor.ascx" %>
<%@ Register TagPrefix="dnn" TagName="URL" Src="~/controls/URLControl.ascx" %>
<%@ Register TagPrefix="dnn" TagName="Audit" Src="~/controls/ModuleAuditControl.ascx" %>
<asp:Panel ID="pnlMessage" runat="server" CssClass="dnnFormMessage dnnFormWarning"><asp:Label ID="litMessage" runat="server" /></asp:Panel>
<asp:Panel ID="pnlMsgSuccess" runat="server" CssClass="dnnFormMessage dnnFormSuccess"><asp:Label ID="lblSuccessMessage" runat="server" resourcekey="SuccessMessage" /></asp:Panel>
<asp:GridView ID="grdImages" runat="server" AutoGenerateColumns="false" DataKeyNames="Order,ItemID" ShowHeader="false" GridLines="None" CssClass="psImgGrid">
    <Columns>
        <asp:TemplateField>
            <ItemTemplate>
                <asp:Image ID="imgPreview" runat="server" ImageUrl="images/preview.gif" img_src='<%# Eval("FilePath") %>' CssClass="psImgPreview" />
                <asp:Label ID="lblGridTitle" runat="server" Text='<%# Eval("Title") %>' />
            </ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField>
            <ItemTemplate>
                <asp:ImageButton ID="btnEdit" runat="server" CommandName="Edit" CommandArgument='<%# Eval("ItemId") %>' ImageUrl="~/images/edit.gif" resourcekey="cmdEdit" />
                <asp:ImageButton ID="btnDelete" runat="server" CommandName="Delete" CommandArgument='<%# Eval("ItemId") %>' ImageUrl="~/images/delete.gif" resourcekey="cmdDelete" />
                <asp:ImageButton ID="btnUp" runat="server" CommandName="MoveUp" CommandArgument='<%# Container.DataItemIndex %>' ImageUrl="~/images/up.gif" resourcekey="cmdMoveUp" />
                <asp:ImageButton ID="btnDown" runat="server" CommandName="MoveDown" CommandArgument='<%# Container.DataItemIndex %>' ImageUrl="~/images/dn.gif" resourcekey="cmdMoveDown" />
            </ItemTemplate>
        </asp:TemplateField>
    </Columns>
</asp:GridView>
<asp:GridView ID="grdHTML" runat="server" AutoGenerateColumns="false" DataKeyNames="Order,ItemID" ShowHeader="false" GridLines="None" CssClass="psImgGrid" Visible="false">
    <Columns>
        <asp:TemplateField>
            <ItemTemplate><asp:Label ID="lblGridTitle" runat="server" Text='<%# Eval("Title") %>' /></ItemTemplate>
        </asp:TemplateField>
        <asp:TemplateField>
            <ItemTemplate>
                <asp:ImageButton ID="btnEdit" runat="server" CommandName="Edit" CommandArgument='<%# Eval("ItemId") %>' ImageUrl="~/images/edit.gif" resourcekey="cmdEdit" />
                <asp:ImageButton ID="btnDelete" runat="server" CommandName="Delete" CommandArgument='<%# Eval("ItemId") %>' ImageUrl="~/images/delete.gif" resourcekey="cmdDelete" />
                <asp:ImageButton ID="btnUp" runat="server" CommandName="MoveUp" CommandArgument='<%# Container.DataItemIndex %>' ImageUrl="~/images/up.gif" resourcekey="cmdMoveUp" />
                <asp:ImageButton ID="btnDown" runat="server" CommandName="MoveDown" CommandArgument='<%# Container.DataItemIndex %>' ImageUrl="~/images/dn.gif" resourcekey="cmdMoveDown" />
            </ItemTemplate>
        </asp:TemplateField>
    </Columns>
</asp:GridView>
<p><asp:LinkButton ID="cmdReturn" runat="server" CssClass="dnnSecondaryAction" resourcekey="cmdReturn" CausesValidation="false" /></p>
<table class="psEditTable">
    <tr><td><dnn:Label ID="lblTitle" runat="server" ControlName="tbxTitle" Suffix=":" /></td><td><asp:TextBox ID="tbxTitle" runat="server" Columns="60" MaxLength="250" /></td></tr>
    <tr><td><dnn:Label ID="lblAltText" runat="server" ControlName="tbxAltText" Suffix=":" /></td><td><asp:TextBox ID="tbxAltText" runat="server" TextMode="MultiLine" Rows="3" Columns="60" /></td></tr>
    <tr><td><dnn:Label ID="lblHTML" runat="server" Suffix=":" /></td><td><dnn:TextEditor ID="txeHTML" runat="server" /></td></tr>
    <tr><td><dnn:Label ID="lblFile" runat="server" Suffix=":" /></td><td><dnn:URL ID="ctlFile" runat="server" /></td></tr>
    <tr id="psThumbRow" runat="server" visible="false"><td><dnn:Label ID="lblThumbFile" runat="server" Suffix=":" /></td><td><dnn:URL ID="ctlThumbFile" runat="server" /></td></tr>
    <tr id="psButtonBackgroundRow" runat="server" visible="false"><td><dnn:Label ID="lblButtonBG" runat="server" Suffix=":" /></td><td><dnn:URL ID="ctlButtonBG" runat="server" /></td></tr>
    <tr id="psButtonBackgroundRow2" runat="server" visible="false"><td><dnn:Label ID="lblButtonHoverBG" runat="server" Suffix=":" /></td><td><dnn:URL ID="ctlButtonHoverBG" runat="server" /></td></tr>
    <tr id="psThumbColourRow" runat="server" visible="false"><td><dnn:Label ID="lblThumbColour" runat="server" ControlName="tbxThumbColour" Suffix=":" /></td><td><asp:TextBox ID="tbxThumbColour" runat="server" Columns="8" /></td></tr>
    <tr id="psThumbColourRow2" runat="server" visible="false"><td><dnn:Label ID="lblThumbHoverColour" runat="server" ControlName="tbxThumbHoverColour" Suffix=":" /></td><td><asp:TextBox ID="tbxThumbHoverColour" runat="server" Columns="8" /></td></tr>
    <tr id="psThumbTextColourRow" runat="server" visible="false"><td><dnn:Label ID="lblThumbTextColour" runat="server" ControlName="tbxThumbTextColour" Suffix=":" /></td><td><asp:TextBox ID="tbxThumbTextColour" runat="server" Columns="8" /></td></tr>
    <tr id="psThumbTextColourRow2" runat="server" visible="false"><td><dnn:Label ID="lblThumbTextHoverColour" runat="server" ControlName="tbxThumbTextHoverColour" Suffix=":" /></td><td><asp:TextBox ID="tbxThumbTextHoverColour" runat="server" Columns="8" /></td></tr>
    <tr><td><dnn:Label ID="lblLink" runat="server" Suffix=":" /></td><td><dnn:URL ID="ctlLink" runat="server" /></td></tr>
</table>
<asp:Label ID="lblContentType" runat="server" Visible="false" />
<asp:HiddenField ID="hndOrder" runat="server" />
<p>
    <asp:LinkButton ID="cmdUpdate" runat="server" CssClass="dnnPrimaryAction" resourcekey="cmdUpdate" />
    <asp:LinkButton ID="cmdCancel" runat="server" CssClass="dnnSecondaryAction" resourcekey="cmdCancel" CausesValidation="false" />
    <asp:LinkButton ID="cmdDelete" runat="server" CssClass="dnnSecondaryAction" resourcekey="cmdDelete" CausesValidation="false" />
</p>
<dnn:Audit ID="ctlAudit" runat="server" />
<asp:Label ID="lblMessage" runat="server" />
<asp:PlaceHolder ID="pnlJSIncludes" runat="server" />
