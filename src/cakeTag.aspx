<%@ Page Title="Tag a Cake" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="cakeTag.aspx.vb" Inherits="CakeThatIBaked.cakeTag" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Tag a Cake</h2>
    <asp:CheckBoxList ID="cbl_tags" runat="server" DataSourceID="SqlDataSource1" DataTextField="TagName" DataValueField="ID" RepeatLayout="Flow" />
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
        SelectCommand="SELECT ID, TagName FROM CakeTags ORDER BY TagName" />
    <p>New tags (separated by commas): <asp:TextBox ID="tb_tags" runat="server" /></p>
    <asp:Button ID="btn_tag" runat="server" Text="Tag" />
</asp:Content>
