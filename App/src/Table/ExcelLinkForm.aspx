<%@ Page Language="VB" AutoEventWireup="false" CodeFile="ExcelLinkForm.aspx.vb" Inherits="Table_ExcelLinkForm"
    EnableEventValidation="false" MaintainScrollPositionOnPostback= "false" EnableViewState="true"  ValidateRequest="true" EnableSessionState="true" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">
<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <title>Data Link Properties - Excel Plan</title>
    <link href="../includes/style.css" rel="Stylesheet" />
</head>
<body>
    <form id="form1" runat="server">
        <asp:Menu runat="server" ID="MenuLinkForms" DynamicHorizontalOffset="0" Orientation="Horizontal">
            <StaticMenuItemStyle CssClass="tabItem"></StaticMenuItemStyle>
            <StaticMenuStyle CssClass="tab" />
            <Items>
                <asp:MenuItem NavigateUrl="#" Text="Connection"></asp:MenuItem>
            </Items>
        </asp:Menu>
        <div id="MainPanel" runat="server" style="background-color: #F0F0F0; height: 350px; width: 380px;
            border-style: ridge; border-width: 1px; border-color: Gray;">
            <div id="ConnectionPanel" runat="server" style="border-style: outset; margin-left: 10px; margin-top: 10px;
                border-width: 1px; border-color: Gray; height: 300px; width: 350px;">
                <table style="height: 40px">
                    <tr>
                        <td style="height: 40px">
                            <input type="radio" id="radImportedDocument" name="DocGroup" runat="server" checked
                                class="gBoldBlackText" onclick="JavaScript:EnableOptions();" />
                            <span class="gBoldBlackText">Use imported document:</span></td>
                    </tr>
                    <tr>
                        <td>
                            <asp:DropDownList CssClass="gText" ID="drpImportedDocument" runat="server" Width="238px">
                            </asp:DropDownList>
                        </td>
                    </tr>
                    <tr>
                        <td>
                            <input runat="server" type="radio" id="radExternalProjectPlan" name="DocGroup" class="gBoldBlackText"
                                onclick="JavaScript:EnableOptions();" /><span class="gBoldBlackText">Use external 
                                Project Plan:</span><br />
                            <select runat="server" id="drpRange" class="gText" style="width: 166px">
                            </select>&nbsp;
                             <input type="button" id="Button1" name="ctl02" runat="server" onclick="javascript:SetRangeOnOptions();"
                                style="border-right: 1px solid;
                                background-position: center center; border-top: 1px solid; background-image: url(../images/Refresh.ico);
                                border-left: 1px solid; width: 22px; border-bottom: 1px solid; background-repeat: no-repeat;
                                background-color: skyblue" title="Click to show/refresh range list."></input>
                            <input type="button" style="background-position: left center; background-image: url(../images/GreenLight.ico);
                                background-repeat: no-repeat" id="btnTestConnection" class="gButton" value="Test Connection"
                                onclick="javascript:TestConnection('undefined');" runat="server" visible="false"
                                disabled="disabled"></input></td>
                    </tr>
                </table>
            </div>
            <div id="PanelButton">
                <table style="width: 100%">
                    <tr>
                        <td style="width: 60%">
                        </td>
                        <td>
                            <input type="button" id="btnOK" class="gButton" value="OK" onclick="javascript:fillInfo();"
                                style="width: 60px;" runat="server"></input></td>
                        <td>
                            <input type="button" class="gButton" id="btnCancel" value="Cancel" onclick="javascript:window.close();"
                                style="width: 60px;" runat="server" /></td>
                        <td>
                            <input type="button" id="btnHelp" class="gButton" value="Help" onclick="javascript:Show_Help();"
                                style="width: 60px;" runat="server" /></td>
                    </tr>
                </table>
                <div>
                </div>
            </div>
        </div>
    </form>
    <script language="javascript" type="text/javascript" >
    
    </script>
</body>
</html>
