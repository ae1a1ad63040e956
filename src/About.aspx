<%@ Page Title="About" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="About.aspx.vb" Inherits="CakeThatIBaked.About" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>About</h2>
    <p>Cake That I Baked is where members share the cakes they baked: add, tag, rate and comment on cakes, share tips and blogs, and climb from Bronze to Silver to Gold.</p>
</asp:Content>
