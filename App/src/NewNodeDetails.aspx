<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="NewNodeDetails.aspx.vb" Inherits="Nodes_NewNodeDetails" EnableEventValidation="false"%>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" >
<head runat="server">
    <title>Lanmetec - New Node Detail...</title>
</head>
<body>
    <form id="form1" runat="server">
<table style="width:100%; text-align:center ">
<tr><td style="font-family: verdana;font-size: 12px; font-weight:bold;backgroundcolor:#D1E6CC">Showing Details of Newly Created Nodes</td></tr>
<tr><td>
    <asp:GridView ID="GrdNewNode" runat="server">
        <HeaderStyle Font-Names="Verdana" Font-Size="Small" BackColor="#CCFF99" ForeColor="Black" />
        <RowStyle Font-Names="Verdana" Font-Size="X-Small" BackColor="WhiteSmoke" ForeColor="Black" />
    </asp:GridView>
</td></tr>
<tr><td align="center" ><input type="button" class="gButton" value="Close Me!!!" onclick="javascript:window.close();" /></td></tr>
</table>
    </form>
</body>
</html>
