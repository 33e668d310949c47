<%@ Page Language="VB" AutoEventWireup="false" MasterPageFile="~/MasterPage/MasterPage.master" CodeBehind="AddNewDocumentClass.aspx.vb" Inherits="Document_AddNewDocumentClass" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<asp:Label ID="lblTitle" runat="server" CssClass="gBoldText" Text="Document Class" /><br />
<asp:Label ID="lblError" runat="server" CssClass="gErrorText" Visible="false" />
<table>
<tr><td>Class Code</td><td><asp:TextBox ID="txtClassCode" runat="server" CssClass="gTextField" MaxLength="10" /></td></tr>
<tr><td>Description</td><td><asp:TextBox ID="txtDescription" runat="server" CssClass="gTextField" MaxLength="50" /></td></tr>
<tr><td>Document Type</td><td><asp:DropDownList ID="drpDocumentType" runat="server" CssClass="gDropDownList"><asp:ListItem Value="6">Access Database</asp:ListItem><asp:ListItem Value="18">Autocad Images</asp:ListItem><asp:ListItem Value="10">CSV/Text</asp:ListItem><asp:ListItem Value="17">Database Backups</asp:ListItem><asp:ListItem Value="2">Excel</asp:ListItem><asp:ListItem Value="4">Graphics</asp:ListItem><asp:ListItem Value="12">HTML</asp:ListItem><asp:ListItem Value="9">MindMaps</asp:ListItem><asp:ListItem Value="15">Movie Files</asp:ListItem><asp:ListItem Value="14">PDF</asp:ListItem><asp:ListItem Value="3">PowerPoint</asp:ListItem><asp:ListItem Value="5">Projet Plans</asp:ListItem><asp:ListItem Value="7">Scripts</asp:ListItem><asp:ListItem Value="16">Sound Files</asp:ListItem><asp:ListItem Value="8">Visios</asp:ListItem><asp:ListItem Value="1">Word</asp:ListItem><asp:ListItem Value="11">XML</asp:ListItem><asp:ListItem Value="13">ZIP</asp:ListItem><asp:ListItem Value="99">Other</asp:ListItem></asp:DropDownList></td></tr>
<tr><td>Active</td><td><asp:DropDownList ID="drpStatus" runat="server" CssClass="gDropDownList"><asp:ListItem Value="Y">Yes</asp:ListItem><asp:ListItem Value="N">No</asp:ListItem></asp:DropDownList></td></tr>
</table>
<asp:Panel ID="CreationDetails" runat="server"><asp:Label ID="lblCreationDetails" runat="server" CssClass="gNormalText" /></asp:Panel>
<asp:Button ID="btnSave" runat="server" CssClass="gButton" Text="Save" />
</asp:Content>
