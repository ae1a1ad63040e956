<%@ Page Title="Tag Your Cake" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="addacake2.aspx.vb" Inherits="CakeThatIBaked.addacake2" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Tag Your Cake</h2>
    <asp:Label ID="Label1" runat="server" Text="Tick the tags that fit your cake, or add new ones separated by commas." />
    <h3>Cake tags</h3>
    <asp:CheckBoxList ID="cbl_tags" runat="server" DataSourceID="SqlDataSource1" DataTextField="TagName" DataValueField="ID" RepeatLayout="Flow" />
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
        SelectCommand="SELECT ID, TagName FROM CakeTags ORDER BY TagName" />
    <p>New tags: <asp:TextBox ID="tb_tags" runat="server" /></p>
    <h3>Recipe items</h3>
    <asp:CheckBoxList ID="cbl_rec" runat="server" DataSourceID="SqlDataSource2" DataTextField="RecipeItem" DataValueField="ID" RepeatLayout="Flow" />
    <asp:SqlDataSource ID="SqlDataSource2" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
        SelectCommand="SELECT ID, RecipeItem FROM RecipeTags ORDER BY RecipeItem" />
    <p>New recipe items: <asp:TextBox ID="tb_rtags" runat="server" /></p>
    <asp:Button ID="btn_tag" runat="server" Text="Tag" />
</asp:Content>
