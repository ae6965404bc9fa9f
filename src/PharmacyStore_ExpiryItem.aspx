<%@ Page Language="C#" AutoEventWireup="false" Inherits="PharmacyStore_ExpiryItem" %>
<!DOCTYPE html>
<html>
<head runat="server">
    <title>Expiry Item</title>
    <script type="text/javascript">
        function ShowError(title, message) { alert(title + ': ' + message); }
    </script>
</head>
<body>
    <form runat="server">
        <asp:ScriptManager runat="server" />
        <asp:UpdatePanel ID="Updatepanel3" runat="server">
            <ContentTemplate>
                <input type="hidden" id="txtSelectedDate" runat="server" />
                <span id="Span1" runat="server">Days</span>
                <input type="text" id="txtdays" runat="server" />
                <span id="Span2" runat="server">Type</span>
                <asp:DropDownList ID="ddltype" runat="server">
                    <asp:ListItem>All</asp:ListItem>
                    <asp:ListItem>Expired</asp:ListItem>
                    <asp:ListItem>Expiry</asp:ListItem>
                </asp:DropDownList>
                <input type="button" id="btnShow" runat="server" value="Show" />
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdatePanel ID="Updatepanel1" runat="server">
            <ContentTemplate>
                <asp:Repeater ID="rptClaimResults" runat="server" />
                <div id="DivNoContent" runat="server"></div>
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:UpdatePanel ID="UpdatePanel2" runat="server">
            <ContentTemplate>
                <div id="DivContent" runat="server"></div>
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
