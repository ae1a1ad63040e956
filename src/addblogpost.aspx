<%@ Page Title="Write a Blog Post" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="addblogpost.aspx.vb" Inherits="CakeThatIBaked.addblogpost" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Write a Blog Post</h2>
    <p>Title: <asp:TextBox ID="tb_title" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="tb_title" ErrorMessage="Please give a title" /></p>
    <p><asp:TextBox ID="tb_post" runat="server" TextMode="MultiLine" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="tb_post" ErrorMessage="Please write your post" /></p>
    <asp:Button ID="btn_Blog" runat="server" Text="Post" />
</asp:Content>
