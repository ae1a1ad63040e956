<%@ Page Title="Cakes by Tags" Language="vb" AutoEventWireup="false" CodeBehind="cakeByTags.aspx.vb" Inherits="CakeThatIBaked.cakeByTags" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Cakes by Tags</title></head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <asp:Repeater ID="Repeater1" runat="server" DataSourceID="SqlDataSource2">
                    <ItemTemplate><%# getpics(Eval("ID"), Eval("CakePictureMain")) %></ItemTemplate>
                </asp:Repeater>
                <asp:SqlDataSource ID="SqlDataSource2" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb" SelectCommand="SELECT * FROM Cakes" />
                <asp:CheckBoxList ID="cblTags" runat="server" DataSourceID="SqlDataSource1" DataTextField="TagName" DataValueField="ID" AutoPostBack="true" RepeatDirection="Horizontal" />
                <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb" SelectCommand="SELECT ID, TagName FROM CakeTags ORDER BY TagName" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
