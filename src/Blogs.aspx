<%@ Page Title="Blog" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="Blogs.aspx.vb" Inherits="CakeThatIBaked.Blogs" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2><asp:Label ID="lbl_name" runat="server" />'s Blog</h2>
    <asp:ListView ID="ListView1" runat="server" DataSourceID="SqlDataSource1">
        <LayoutTemplate><asp:PlaceHolder ID="itemPlaceholder" runat="server" /></LayoutTemplate>
        <ItemTemplate>
            <h3><%# Eval("BlogTitle") %></h3>
            <p><%# Eval("CreatedDate", "{0:d}") %></p>
            <p><%# Eval("BlogContent") %></p>
        </ItemTemplate>
    </asp:ListView>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
        SelectCommand="SELECT BlogTitle, CreatedDate, BlogContent FROM Blogs WHERE Author = ? ORDER BY CreatedDate DESC, ID DESC">
        <SelectParameters><asp:QueryStringParameter QueryStringField="uno" /></SelectParameters>
    </asp:SqlDataSource>
</asp:Content>
