<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="MSProjectLinkForm.aspx.vb" EnableEventValidation="false" Inherits="Table_MSProjectLinkForm" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml">
<head id="Head1" runat="server">
    <title>Data Link Properties - MS - Project Plan</title>
    <link href="../includes/style.css" rel="Stylesheet" />
    <script type="text/javascript" src="../JavaScripts/Lanmetec.js"></script>
</head>
<body>
    <input type="file" id="externalFile" runat="server" class="gFile"
        style="width:320px" />
    <form id="form1" runat="server">
            <asp:Menu ID="MenuLinkForms" DynamicHorizontalOffset="0"
            Orientation="Horizontal" runat="server">
            <StaticMenuItemStyle CssClass="tabItem" />
            <StaticMenuStyle CssClass="tab" />
            <Items>
                <asp:MenuItem Text="Connection" NavigateUrl="#"></asp:MenuItem>
            </Items>
        </asp:Menu>
        <div id="MainPanel" runat="server" style="background-color: #F0F0F0; height: 350px; width: 380px;
            border-style: ridge; border-width: 1px; border-color: Gray;">
            <div id="ConnectionPanel" runat="server" style="border-style: outset; margin-left: 10px; margin-top: 10px;
                border-width: 1px; border-color: Gray; height: 300px; width: 350px;">
                <table style="width: 100%">
                    <tr>
                        <td>
                            <span class="gBoldBlackText">Find a User's project plan document in the InfoSharing
                                system and use that document for reference within the RD document.
                                <br />
                                The plan document(s) will remain in the InfoSharing system and will be by reference.
                                <br />
                            </span>
                            <input type="radio" id="radImportedDocument" runat="server" name="DocGroup"
                                class="gBoldBlackText" onclick="JavaScript:EnableOptions();" checked="true" />
                            <span class="gBoldBlackText">Use imported document:</span></td>
                    </tr>
                    <tr>
                        <td>
                            <asp:DropDownList ID="drpImportedDocument" CssClass="gText" Width="238px" runat="server">
                            </asp:DropDownList>
                        </td>
                    </tr>
                    <tr>
                        <td>
                            <input type="radio" id="radExternalProjectPlan" runat="server" name="DocGroup"
                                class="gBoldBlackText" onclick="JavaScript:EnableOptions();" /><span class="gBoldBlackText">Use
                                    external document </span>
                            <input type="button" id="btnTestConnection" runat="server" visible="false" disabled
                                class="gButton" onclick="javascript:TestConnection('undefined');" value="Test Connection"
                                style="background-position: left center; background-image: url(../images/GreenLight.ico);
                                background-repeat: no-repeat" /></td>
                    </tr>
                    <tr>
                        <td class="gBoldBlackText">Refresh every <input type="text" id="txtRefreshTime" class="gText" style="width:40px" value="60" /> minutes by
                            <select id="drpRefreshType" class="gText"><option value="0">Overwrite</option><option value="1">New rows</option>
                            <option value="2">Merge</option><option value="3">Merge, new day table</option></select></td>
                    </tr>
                </table>
            </div>
            <div id="PanelButton">
                <table style="width: 100%">
                    <tr>
                        <td style="width: 60%">
                        </td>
                        <td>
                            <input type="button" id="btnOK" runat="server" value="OK" class="gButton" onclick="javascript:TestConnectionShow('undefined');"
                                style="width: 60px;" /></td>
                        <td>
                            <input type="button" id="btnCancel" runat="server" value="Cancel" onclick="javascript:window.close();" class="gButton"
                                style="width: 60px;" /></td>
                        <td>
                            <input type="button" id="btnHelp" runat="server" value="Help" onclick="javascript:Show_Help();" class="gButton"
                                style="width: 60px;" /></td>
                    </tr>
                </table>
                <div>
                </div>
            </div>
        </div>
        <input type="hidden" id="hdnRes" />
    </form>
    <script type="text/javascript">LanmetecStoredLink();</script>
</body>
</html>
