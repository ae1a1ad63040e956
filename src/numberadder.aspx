<%@ Page Title="Number Adder" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="numberadder.aspx.vb" Inherits="CakeThatIBaked.numberadder" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Number Adder</h2>
    <asp:TextBox ID="tbNoOne" runat="server" />
    <asp:CompareValidator ID="cvNoOne" runat="server" ControlToValidate="tbNoOne" Operator="DataTypeCheck" Type="Double" ErrorMessage="Please enter a number" />
    <asp:TextBox ID="tbNoTwo" runat="server" />
    <asp:CompareValidator ID="cvNoTwo" runat="server" ControlToValidate="tbNoTwo" Operator="DataTypeCheck" Type="Double" ErrorMessage="Please enter a number" />
    <asp:Button ID="btnAdd" runat="server" Text="Add" />
    <p><asp:Label ID="lblResult" runat="server" /></p>
</asp:Content>
