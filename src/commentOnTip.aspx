<%@ Page Title="Comment on a Tip" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="commentOnTip.aspx.vb" Inherits="CakeThatIBaked.commentOnTip" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Comment on a Tip</h2>
    <asp:TextBox ID="tb_comment" runat="server" TextMode="MultiLine" />
    <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="tb_comment" ErrorMessage="Please write a comment" />
    <asp:Button ID="btn_comment" runat="server" Text="Add Comment" />
</asp:Content>
