<%@ Page Language="VB" MasterPageFile="~/MasterPage.master" AutoEventWireup="false" CodeBehind="NodePropertiesPopUp.aspx.vb" Inherits="Nodes_NodePropertiesPopUp" EnableEventValidation="false" %>
<asp:Content ID="ContentID" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<table class="gDetailedRecord" style="width:100%">
<tr><td class="gBoldBlackText">Description:</td><td><asp:TextBox ID="txtDescription" runat="server" CssClass="gTextField" Width="234px" MaxLength="80" /></td></tr>
<tr><td class="gBoldBlackText">Type:</td><td><asp:DropDownList ID="drpNodeType" runat="server" CssClass="gDropDownList" Width="234px" /></td></tr>
<tr><td class="gBoldBlackText">Synopsis:</td><td><asp:TextBox ID="txtSynopsis" runat="server" TextMode="MultiLine" Width="300px" Height="68px" CssClass="gText" /></td></tr>
<tr><td class="gBoldBlackText">Status:</td><td><asp:DropDownList ID="drpStatus" runat="server" CssClass="gDropDownList"><asp:ListItem Value="A">Active</asp:ListItem><asp:ListItem Value="H">Hidden</asp:ListItem><asp:ListItem Value="D">Deactivated</asp:ListItem></asp:DropDownList></td></tr>
<tr><td class="gBoldBlackText">Owner:</td><td><asp:DropDownList ID="drpOwner" runat="server" CssClass="gDropDownList" Width="200px" /></td></tr>
<tr><td class="gBoldBlackText"><asp:Label ID="lblCreationDetails" runat="server" Text="Creation details:" /></td><td><asp:Label ID="lblCreationDetailValue" runat="server" CssClass="gNormalText" /></td></tr>
<tr><td class="gBoldBlackText">Image:</td><td><asp:Image ID="imgNode" runat="server" style="height:100px; width:100px;" ImageUrl="~/images/F-m.gif" /><br />
<asp:FileUpload ID="FileUpd" runat="server" CssClass="gTextField" /></td></tr>
<tr><td class="gBoldBlackText">Position:</td><td><div id="MainPanel" runat="server" style="width:100%">
<asp:Panel ID="PanelParent" runat="server" Width="100%" ScrollBars="Auto" />
<asp:Panel ID="PanelSibling" runat="server" Width="100%" ScrollBars="Auto" />
<asp:Panel ID="PanelChild" runat="server" Width="100%" ScrollBars="Auto"><div style="text-align:right;">
<input type="button" id="btnNewChild" runat="server" class="gButton" onclick="javascript:window.open('NewChildNode.aspx','ADDNewNodeWindow','height=150,width=350,status=1,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0');" value="New Child" />
</div></asp:Panel></div>
<asp:Button ID="btnSave" runat="server" Text="Save" CssClass="gButton" />
<input type="button" class="gButton" value="Cancel" onclick="window.close();" /></td></tr>
</table>
</asp:Content>
