<%@ Page Title="Add a Tip" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="AddaTip.aspx.vb" Inherits="CakeThatIBaked.AddaTip" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Add a Tip</h2>
    <asp:TextBox ID="tb_tip" runat="server" TextMode="MultiLine" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="tb_tip" ErrorMessage="Please write a tip" />
    <asp:Button ID="btn_tipAdd" runat="server" Text="Add Tip" />
</asp:Content>
