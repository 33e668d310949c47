<%@ Page Language="VB" AutoEventWireup="false" EnableEventValidation="false" Inherits="Table_DisplayLayout" CodeFile="DisplayLayout.aspx.vb" %>

<%@ Register TagPrefix="mb" Namespace="ZenleVan" Assembly="ZenleVan" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" >
<head id="head" runat="server">
    <title>DataSheet Preview</title>
    <link href="../includes/style.css" rel="stylesheet" type="text/css" />
    <link href="../includes/calendar.css" rel="stylesheet" type="text/css" />

</head>
<body>
    <form id="aspnetForm" runat="server">
     <div>
                <table align="center" width="100%">
                    <tr>
                        <td class="Subheads">
                               <asp:Label ID="lblTableDescription" Width="100%" runat="server" Text="DataSheet DataEntry Preview" ForeColor="Black" >
                               </asp:Label>
                        </td>                       
                   </tr>
                   <tr>
                     <td colspan='2' class='BadMsg' style='width: 572px'>
                       <asp:Label ID="lblError" runat="server" Visible="false">
                       </asp:Label></td>
                   </tr>
                   <tr>
                          <td colspan="2" class="BadMsg" align="center" style="width: 572px">
                                <asp:Label ID="lblMssgForGrid" runat="server" Visible="false">
                         </asp:Label>
                          </td>
                    </tr>
                    
                    <tr>
                        <td>
                            <mb:DisplayLayoutsheet id="DisplayLayoutsheet1" runat="server"></mb:DisplayLayoutsheet>
                        </td>
                   </tr>
                   <tr>
                    <td align="right" style="padding-right:5px;">
                        <input type="button" id="btnClose" name="btnClose" onclick="javascript:window.close();"
                            value="Close" class="gButton" runat="server" />
                    </td>
                   </tr>
                </table>
     </div>
    </form>
</body>
</html>
