<%@ Page Title="Cake" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="Details.aspx.vb" Inherits="CakeThatIBaked.Details" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <asp:Label ID="lbl_cakeName" runat="server" />
    <asp:Image ID="image" runat="server" Visible="false" />
    <asp:FormView ID="FormView1" runat="server" DataSourceID="cakelistsingle">
        <ItemTemplate>
            <h2><%# Eval("CakeTitle") %></h2>
            <img src='<%# Eval("CakePictureMain") %>' width="300" alt="" />
            <p><%# Eval("CakeDescription") %></p>
            <p>Baked by <%# Eval("UserName") %></p>
            <p><%# CakeThatIBaked.Class1.showRating(Eval("CakeRating")) %></p>
            <a href='cakeTag.aspx?cakeId=<%# Eval("ID") %>'>Tag this cake</a>
        </ItemTemplate>
    </asp:FormView>
    <asp:ObjectDataSource ID="cakelistsingle" runat="server" TypeName="CakeThatIBaked.CakeData" SelectMethod="getCake">
        <SelectParameters><asp:QueryStringParameter Name="cakeNo" QueryStringField="cakeNo" Type="Int32" /></SelectParameters>
    </asp:ObjectDataSource>
    <asp:FormView ID="FormView2" runat="server" DataSourceID="SqlDataSource1">
        <ItemTemplate>
            <asp:Panel ID="pnl_rate" runat="server" Visible='<%# User.Identity.IsAuthenticated %>'>
                Rate this cake:
                <asp:Button ID="btn_rate1" runat="server" CommandName="Rate" CommandArgument="1" Text="1" CausesValidation="false" />
                <asp:Button ID="btn_rate2" runat="server" CommandName="Rate" CommandArgument="2" Text="2" CausesValidation="false" />
                <asp:Button ID="btn_rate3" runat="server" CommandName="Rate" CommandArgument="3" Text="3" CausesValidation="false" />
                <asp:Button ID="btn_rate4" runat="server" CommandName="Rate" CommandArgument="4" Text="4" CausesValidation="false" />
                <asp:Button ID="btn_rate5" runat="server" CommandName="Rate" CommandArgument="5" Text="5" CausesValidation="false" />
            </asp:Panel>
        </ItemTemplate>
    </asp:FormView>
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
        SelectCommand="SELECT ID FROM Cakes WHERE ID = ?">
        <SelectParameters><asp:QueryStringParameter Name="cakeNo" QueryStringField="cakeNo" Type="Int32" /></SelectParameters>
    </asp:SqlDataSource>
    <h3>Tags</h3>
    <asp:ListView ID="ListView1" runat="server" DataSourceID="tagincakelist">
        <LayoutTemplate><asp:PlaceHolder ID="itemPlaceholder" runat="server" /></LayoutTemplate>
        <ItemTemplate><a href='cakeByTags.aspx?tag=<%# Server.UrlEncode(Eval("TagName")) %>'><%# Eval("TagName") %></a> </ItemTemplate>
    </asp:ListView>
    <asp:ObjectDataSource ID="tagincakelist" runat="server" TypeName="CakeThatIBaked.CakeData" SelectMethod="getTags">
        <SelectParameters><asp:QueryStringParameter Name="cakeNo" QueryStringField="cakeNo" Type="Int32" /></SelectParameters>
    </asp:ObjectDataSource>
    <h3>Comments</h3>
    <asp:ListView ID="ListView2" runat="server" DataSourceID="SqlDataSource2">
        <LayoutTemplate><asp:PlaceHolder ID="itemPlaceholder" runat="server" /></LayoutTemplate>
        <ItemTemplate><p><%# Eval("Comment") %> (<%# Eval("UserName") %>)</p></ItemTemplate>
    </asp:ListView>
    <asp:SqlDataSource ID="SqlDataSource2" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
        SelectCommand="SELECT CakeComments.Comment, aspnet_Users.UserName FROM CakeComments INNER JOIN aspnet_Users ON CakeComments.Author = aspnet_Users.UserId WHERE CakeComments.CakeId = ? ORDER BY CakeComments.ID">
        <SelectParameters><asp:QueryStringParameter Name="cakeNo" QueryStringField="cakeNo" Type="Int32" /></SelectParameters>
    </asp:SqlDataSource>
    <p><asp:TextBox ID="tb_comment" runat="server" TextMode="MultiLine" Rows="3" Columns="50" />
        <asp:RequiredFieldValidator ID="RequiredFieldValidator1" runat="server" ControlToValidate="tb_comment" ErrorMessage="Write a comment first" /></p>
    <asp:Button ID="OK" runat="server" Text="OK" />
</asp:Content>
