<%@ Page Language="VB" EnableEventValidation="false" MasterPageFile="~/MasterPage/MasterPage.master" Title="Lanmetec" %>
<%@ Register TagPrefix="uc1" TagName="DocumentArea" Src="~/Main Controls/DocumentArea.ascx" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<uc1:DocumentArea ID="DocumentArea1" runat="server" />
</asp:Content>
