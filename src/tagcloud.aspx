<%@ Page Title="Tag Cloud" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="tagcloud.aspx.vb" Inherits="CakeThatIBaked.tagcloud" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Tag Cloud</h2>
    <asp:Repeater ID="Repeater1" runat="server" DataSourceID="SqlDataSource1">
        <ItemTemplate><%# getTags(Eval("CountOfCT_FID"), Eval("TagName")) %></ItemTemplate>
    </asp:Repeater>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb" SelectCommand="SELECT TagName, CountOfCT_FID FROM CountAllTags ORDER BY TagName" />
</asp:Content>
