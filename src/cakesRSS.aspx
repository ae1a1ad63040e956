<%@ Page Language="vb" AutoEventWireup="false" CodeBehind="cakesRSS.aspx.vb" Inherits="CakeThatIBaked.cakesRSS" ContentType="text/xml" %><?xml version="1.0" encoding="utf-8"?>
<rss version="2.0">
<channel>
<title>Cake That I Baked</title>
<link><%= New Uri(Request.Url, "list.aspx") %></link>
<description>The cakes our members baked</description>
<asp:Repeater ID="Repeater1" runat="server" DataSourceID="SqlDataSource1">
<ItemTemplate>
<item>
<title><%# Server.HtmlEncode(Eval("CakeTitle", "{0}")) %></title>
<description><%# Server.HtmlEncode(Eval("CakeDescription", "{0}")) %></description>
<link><%# New Uri(Request.Url, "details.aspx?cakeNo=" & CStr(Eval("ID"))) %></link>
</item>
</ItemTemplate>
</asp:Repeater>
<asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
    SelectCommand="SELECT ID, CakeTitle, CakeDescription FROM Cakes ORDER BY ID DESC" />
</channel>
</rss>
