<%@ Page Title="Blogs" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="blogselect.aspx.vb" Inherits="CakeThatIBaked.blogselect" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Blogs</h2>
    <a href="addblogpost.aspx">Write a blog post</a>
    <asp:Repeater ID="Repeater1" runat="server" DataSourceID="SqlDataSource1">
        <ItemTemplate><p><%# getLink(Eval("UserName"), Eval("UserId")) %></p></ItemTemplate>
    </asp:Repeater>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
        SelectCommand="SELECT DISTINCT aspnet_Users.UserName, aspnet_Users.UserId FROM Blogs INNER JOIN aspnet_Users ON Blogs.Author = aspnet_Users.UserId" />
</asp:Content>
