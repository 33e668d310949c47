<%@ Page Language="VB" EnableEventValidation="false" MasterPageFile="~/MasterPage/MasterPage.master" Title="Lanmetec" %>
<%@ Register TagPrefix="uc1" TagName="Favourites" Src="~/Controls/favourites.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<uc1:Favourites ID="Favourites1" runat="server" />
</asp:Content>
