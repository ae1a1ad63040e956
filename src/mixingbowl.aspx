<%@ Page Title="Mixing Bowl" Language="vb" AutoEventWireup="false" CodeBehind="mixingbowl.aspx.vb" Inherits="CakeThatIBaked.mixingbowl" %>
<!DOCTYPE html>
<html>
<head runat="server"><title>Mixing Bowl</title></head>
<body>
    <form id="form1" runat="server">
        <asp:ScriptManager ID="ScriptManager1" runat="server" />
        <asp:UpdatePanel ID="UpdatePanel1" runat="server">
            <ContentTemplate>
                <asp:Repeater ID="Repeater1" runat="server" DataSourceID="SqlDataSource2">
                    <ItemTemplate><%# getpics(Eval("ID"), Eval("CakePictureMain")) %></ItemTemplate>
                </asp:Repeater>
                <asp:SqlDataSource ID="SqlDataSource2" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb" SelectCommand="SELECT * FROM Cakes" />
                <asp:CheckBoxList ID="cbl_recipe" runat="server" DataSourceID="SqlDataSource1" DataTextField="RecipeItem" DataValueField="ID" AutoPostBack="true" RepeatDirection="Horizontal" />
                <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb" SelectCommand="SELECT ID, RecipeItem FROM RecipeTags ORDER BY RecipeItem" />
            </ContentTemplate>
        </asp:UpdatePanel>
    </form>
</body>
</html>
