<%@ Control AutoEventWireup="false" Inherits="GaldeNo.Modules.psSlideRotator.ViewPSimageRotator" %>
<div id="pnlPSImgRotCon" runat="server" class="psImgRotCon">
    <asp:Panel ID="pnlPSImgRotImages" runat="server" CssClass="psImgRotImages">
        <asp:Repeater ID="ImageList" runat="server">
            <ItemTemplate>
                <asp:Panel ID="ImageListDiv" runat="server" CssClass="ImageListDiv">
                    <asp:HyperLink ID="lnkImg" runat="server"><asp:Image ID="psImgLnk" runat="server" CssClass="psImgRotImg" ImageUrl='<%# Eval("FilePath") %>' AlternateText='<%# Eval("AltText") %>' /></asp:HyperLink>
                    <asp:Image ID="psImg" runat="server" CssClass="psImgRotImg" ImageUrl='<%# Eval("FilePath") %>' AlternateText='<%# Eval("AltText") %>' />
                    <div id="alttextCon" runat="server" class="psAltTextCon">
                        <h2 id="title" runat="server" class="psImgTitle"><asp:HyperLink ID="lnkTitle" runat="server" Text='<%# Eval("Title") %>' /><asp:Label ID="lblTitle" runat="server" Text='<%# Eval("Title") %>' /></h2>
                        <div id="altText" runat="server" class="psAltText"><span id="altTextContent" runat="server"><%# Eval("AltText") %></span></div>
                    </div>
                </asp:Panel>
            </ItemTemplate>
        </asp:Repeater>
        <asp:Repeater ID="HTMLList" runat="server">
            <ItemTemplate>
                <asp:Panel ID="psHtmlItem" runat="server" CssClass="psHTMLdiv"><%# Eval("HTML") %></asp:Panel>
            </ItemTemplate>
        </asp:Repeater>
        <asp:Panel ID="InterListCon" runat="server" CssClass="psInterListCon" Visible="false">
            <asp:PlaceHolder ID="psPHInter" runat="server" />
        </asp:Panel>
    </asp:Panel>
    <asp:Panel ID="pnlFlexSlider" runat="server" Visible="false">
        <asp:PlaceHolder ID="psFlexSliderCon" runat="server" />
    </asp:Panel>
    <div id="psSSnav" runat="server" class="psSSnav" visible="false">
        <a id="prev" runat="server" class="psSSprev">Prev</a>
        <a id="pause" runat="server" class="psSSpause">Pause</a>
        <a id="next" runat="server" class="psSSnext">Next</a>
    </div>
</div>
<asp:PlaceHolder ID="pnlJSIncludes" runat="server" />
