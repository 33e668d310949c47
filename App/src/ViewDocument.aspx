<%@ Page Trace="False" Language="VB" AutoEventWireup="false" CodeFile="ViewDocument.aspx.vb" Inherits="Alert_ViewDocument" EnableSessionState = "True" EnableEventValidation ="false" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" >
<head runat="server">
    <title>View Document</title>
</head>
<body>
    <form id="form1" runat="server">
    <div>
        <asp:Image ID="Image1" Width="100%" ImageUrl="~/images/IPLogo.gif" runat="server" />
        <br />
        <asp:Label ID="Label1" Width="100%" runat="server" Font-Bold="true" 
            Font-Names="Tahoma" Font-Size="Larger" ForeColor="OliveDrab" 
            Text="This Page is Currently under Construction....." 
            Font-Underline="False"></asp:Label></div>
    </form>
</body>
</html>
