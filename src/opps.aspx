<%@ Page Title="Oops" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="Opps.aspx.vb" Inherits="CakeThatIBaked.opps" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Oops</h2>
    <asp:Label ID="Label1" runat="server" />
</asp:Content>
