<%@ Page Title="Add a Cake" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="addacake.aspx.vb" Inherits="CakeThatIBaked.addacake" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Add a Cake</h2>
    <p>Title: <asp:TextBox ID="tb_Title" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="tb_Title" ErrorMessage="A title is required" /></p>
    <p>Picture: <asp:FileUpload ID="fu_CakePic" runat="server" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator2" runat="server" ControlToValidate="fu_CakePic" ErrorMessage="A picture is required" /></p>
    <p>Description:<br /><asp:TextBox ID="tb_CakeDesc" runat="server" TextMode="MultiLine" Rows="5" Columns="50" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator3" runat="server" ControlToValidate="tb_CakeDesc" ErrorMessage="A description is required" /></p>
    <asp:Button ID="btn_submitCake" runat="server" Text="Add Cake" />
</asp:Content>
