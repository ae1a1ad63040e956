<%@ Page Title="Cakes" Language="vb" MasterPageFile="~/Site.Master" AutoEventWireup="false" CodeBehind="list.aspx.vb" Inherits="CakeThatIBaked.list" %>
<asp:Content ID="BodyContent" runat="server" ContentPlaceHolderID="MainContent">
    <h2>Cakes</h2>
    <asp:GridView ID="GV_Cakes" runat="server" DataSourceID="CakeDatabaseConnection" AutoGenerateColumns="False">
        <Columns>
            <asp:ImageField DataImageUrlField="CakePictureMain" ControlStyle-Width="100" />
            <asp:BoundField DataField="CakeTitle" HeaderText="Cake" />
            <asp:TemplateField HeaderText="Rating"><ItemTemplate><%# CakeThatIBaked.Class1.showRating(Eval("CakeRating")) %></ItemTemplate></asp:TemplateField>
            <asp:HyperLinkField DataNavigateUrlFields="ID" DataNavigateUrlFormatString="details.aspx?cakeNo={0}" Text="Details" />
        </Columns>
    </asp:GridView>
    <asp:SqlDataSource ID="CakeDatabaseConnection" runat="server" ConnectionString="<%$ ConnectionStrings:CakeConnection %>" ProviderName="CakeThatIBaked.OleDb"
        SelectCommand="SELECT ID, CakeTitle, CakeRating, CakePictureMain FROM Cakes ORDER BY ID DESC" />
</asp:Content>
