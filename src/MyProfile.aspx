<%@ Page Title="My Profile" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="MyProfile.aspx.vb" Inherits="CakeThatIBaked.MyProfile" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>My Profile: <asp:Label ID="lbl_name" runat="server" /></h2>
    <p><asp:Label ID="play" runat="server" /></p>
    <p><asp:Label ID="lbl_warning" runat="server" /></p>
    <asp:Repeater ID="Repeater1" runat="server" DataSourceID="SqlDataSource1">
        <ItemTemplate>
            <img src='<%# Eval("ProfilePic") %>' alt="Profile picture" />
            <p>Role: <%# Eval("RoleOfUser") %></p>
            <p><%# getcpprogress(Eval("SumOfpoints"), Eval("RoleOfUser")) %></p>
            <p><%# getcakep(Eval("CountOfCakes"), Eval("RoleOfUser")) %></p>
            <p>Average rating <%# showavergae(Eval("AvgOfCakeRating")) %>: <%# getavg(Eval("AvgOfCakeRating"), Eval("RoleOfUser")) %></p>
            <p><%# getcommentp(Eval("CountOfComment"), Eval("RoleOfUser")) %></p>
            <p><%# tipsection(Eval("UserId"), Eval("RoleOfUser")) %></p>
            <asp:FileUpload ID="FileUpload1" runat="server" />
            <asp:Button ID="btn_picture" runat="server" Text="Change Picture" />
        </ItemTemplate>
    </asp:Repeater>
    <asp:Button ID="btn_cashIn" runat="server" Text="Cash In" />
    <asp:SqlDataSource ID="SqlDataSource1" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
        SelectCommand="SELECT * FROM ProfilePage WHERE UserName = ?">
        <SelectParameters>
            <asp:ControlParameter Name="UserName" ControlID="lbl_name" PropertyName="Text" />
        </SelectParameters>
    </asp:SqlDataSource>
</asp:Content>
