<%@ Page Title="Change Password" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="ChangePassword.aspx.vb" Inherits="CakeThatIBaked.ChangePassword" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Change Password</h2>
    <asp:ChangePassword ID="ChangeUserPassword" runat="server" EnableViewState="false" SuccessPageUrl="~/ChangePasswordSuccess.aspx"
        ContinueDestinationPageUrl="~/ChangePasswordSuccess.aspx" />
</asp:Content>
