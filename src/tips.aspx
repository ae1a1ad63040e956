<%@ Page Title="Tips" Language="vb" AutoEventWireup="false" CodeBehind="tips.aspx.vb" Inherits="CakeThatIBaked.tips" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Tips</title></head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <h2>Tips</h2>
        <a href="AddaTip.aspx">Add a Tip</a>
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <asp:Button ID="Button1" runat="server" Text="Like" />
                <asp:ListView ID="ListView1" runat="server" DataSourceID="TipsDataSource" DataKeyNames="ID">
                    <LayoutTemplate><asp:PlaceHolder ID="itemPlaceholder" runat="server" /></LayoutTemplate>
                    <ItemTemplate>
                        <p><%# Eval("TipDescription") %> by <%# Eval("UserName") %>
                            <asp:Button ID="SelectButton" runat="server" CommandName="Select" Text="Select" /></p>
                    </ItemTemplate>
                    <SelectedItemTemplate>
                        <p><b><%# Eval("TipDescription") %></b> by <%# Eval("UserName") %> <%# getlink() %></p>
                        <asp:Repeater ID="Comments" runat="server" DataSourceID="SqlDataSource2">
                            <ItemTemplate><p><%# Eval("UserName") %>: <%# Eval("Comment") %></p></ItemTemplate>
                        </asp:Repeater>
                    </SelectedItemTemplate>
                </asp:ListView>
            </ContentTemplate>
        </asp:UpdatePanel>
        <asp:SqlDataSource ID="TipsDataSource" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
            SelectCommand="SELECT Tips.ID, Tips.TipDescription, aspnet_Users.UserName FROM Tips INNER JOIN aspnet_Users ON Tips.Author = aspnet_Users.UserId" />
        <asp:SqlDataSource ID="SqlDataSource2" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
            SelectCommand="SELECT aspnet_Users.UserName, TipComments.Comment FROM TipComments INNER JOIN aspnet_Users ON TipComments.Author = aspnet_Users.UserId WHERE TipComments.TipID = ?">
            <SelectParameters><asp:ControlParameter ControlID="ListView1" PropertyName="SelectedValue" /></SelectParameters>
        </asp:SqlDataSource>
    </form>
</body>
</html>
