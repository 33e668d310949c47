<%@ Page Language="VB" EnableEventValidation="false" MasterPageFile="~/MasterPage/MasterPage.master" Inherits="FavouritesNodes_MyAction" Title="Lanmetec" %>
<%@ Register TagPrefix="uc1" TagName="Documents" Src="~/Nodal Display/Documents.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<h3><span id="sNodeName" runat="server"></span></h3>
<uc1:Documents ID="Documents1" runat="server" />
<input type="hidden" id="hdnNodeID" runat="server" />
</asp:Content>
