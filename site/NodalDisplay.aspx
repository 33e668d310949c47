<%@ Page Language="VB" EnableEventValidation="false" MasterPageFile="~/MasterPage/MasterPage.master" Inherits="FavouritesNodes_MyAction" Title="Lanmetec" %>
<%@ Register TagPrefix="uc1" TagName="NodalDisplayArea" Src="~/Main Controls/NodalDisplayArea.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h3><span id="sNodeName" runat="server"></span></h3>
<uc1:NodalDisplayArea ID="NodalDisplayArea1" runat="server" />
<input type="hidden" id="hdnNodeID" runat="server" />
</asp:Content>
