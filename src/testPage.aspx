<%@ Page Title="Cake Wall" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="testPage.aspx.vb" Inherits="CakeThatIBaked.testPage" %>
<asp:Content ID="HeadContent" runat="server" ContentPlaceHolderID="HeadContent">
    <style>.crop { float: left; width: 100px; height: 100px; overflow: hidden; }</style>
</asp:Content>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Cake Wall</h2>
    <asp:Button ID="btn_pop" runat="server" Text="Most popular" />
    <asp:Button ID="btn_random" runat="server" Text="Random" />
    <div style="width: 900px;"><asp:Label ID="Label1" runat="server" /></div>
</asp:Content>
