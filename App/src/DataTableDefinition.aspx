<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="DataTableDefinition.aspx.vb" Inherits="Table_DataTableDefinition" EnableEventValidation="false" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml" >
<head id="Head1" runat="server">
    <title></title>
<link rel="stylesheet" href="../includes/style.css" /></head>
<body style="background-color:ButtonFace">
    <form id="form1" runat="server">
        <%= ParamString %>
       	<asp:TextBox id="Des" runat="server" CssClass="gText" width="400px"></asp:TextBox>
		<asp:DropDownList id="drpRecordType" runat="server" CssClass="gText" width="250px"></asp:DropDownList>
    	<asp:TextBox id="txtSynopsis" CssClass="gText" TextMode="Multiline" Runat="server" Width="468px" Height="120px"></asp:TextBox>
	    <asp:DropDownList id="drpDataEditMode" runat="server" CssClass="gText" width="250px"></asp:DropDownList>
    </form>
</body>
</html>
