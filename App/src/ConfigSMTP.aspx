<%@ Page Language="VB" AutoEventWireup="false" CodeFile="ConfigSMTP.aspx.vb" Inherits="Admin_ConfigSMTP"
    EnableEventValidation="false" MasterPageFile="~/MasterPage/MasterPage.master" %>

<asp:Content ContentPlaceHolderID="ContentPlaceHolder1" ID="ContentID" runat="server">
    <script language="javascript" src="../scripts/changes.js"></script>
    <script language="javascript" src="../scripts/form_utilities.js"></script>
    <script language="javascript" src="../scripts/confirm_dialog.js"></script>
    <style>
        .textstyle
        {
            color: #4D4A4C;
            background-color: #EFEFEF;
            border-bottom: 3px solid #333333;
            text-align: justified;
            border-left: 0px;
            border-right: 0px;
            border-top: 0px;
        }
        .smallGap
        {
            height: 5px;
            width: 100%;
        }
        .smallestGap
        {
            height: 2px;
            width: 100%;
        }
        .bigGap
        {
            height: 25px;
            width: 100%;
        }
    </style>
    <table id="venntable9" class="gMainTable" cellpadding="15">
        <tr>
            <td class="gMainHeading" colspan="2">
                SMTP Server
            </td>
        </tr>
        <tr>
            <td class="smallestGap">
            </td>
        </tr>
        <tr>
            <td>
                <asp:Label ID="lblMessage" Text="Use this page to add a new SMTP mail server. This server will be used to send all outgoing mail from Lanmetec."
                    Font-Bold="False" runat="server"></asp:Label></td>
                                            </tr>
                                             <tr>
                                                <td colspan="2" class="BadMsg" align="center"><asp:Label ID="lblError" Visible="false" CssClass="gNormalText" ForeColor="red" runat="server"></asp:Label>
            </td>
        </tr>
        <tr>
            <td width="100%">
                <table width="100%">
                    <tr width="100%" align="center">
                        <td valign="middle" width="35%" align="right" class="gNormalTitle">
                            Name :
                        </td>
                        <td align="left">
                            <asp:TextBox ID="txtName" onchange="javascript:change_Text()" CssClass="gTextField"
                                Width="217px" runat="server"></asp:TextBox>*<br />
                            Name of the SMTP server.
                        </td>
                    </tr>
                    <tr>
                        <td class="smallGap">
                        </td>
                    </tr>
                    <tr width="100%" align="center">
                        <td valign="middle" width="35%" align="right" class="gNormalTitle">
                            Description :
                        </td>
                        <td align="left">
                            <asp:TextBox ID="txtDescription" onchange="javascript:change_Text()" CssClass="gTextField"
                                MaxLength="40" Width="300px" runat="server"></asp:TextBox><br />
                            Description of this server(Optional).
                        </td>
                    </tr>
                    <tr>
                        <td class="smallGap">
                        </td>
                    </tr>
                    <tr width="100%" align="center">
                        <td valign="middle" width="35%" align="right" class="gNormalTitle">
                            From Address :
                        </td>
                        <td align="left">
                            <asp:TextBox ID="txtFromAddress" onchange="javascript:change_Text()" CssClass="gTextField"
                                Width="217px" runat="server"></asp:TextBox><br />
                            This is the email address for lanmetec.
                        </td>
                    </tr>
                    <tr>
                        <td class="smallGap">
                        </td>
                    </tr>
                    <tr width="100%" align="center">
                        <td valign="middle" width="35%" align="right" class="gNormalTitle">
                            Default Email Prefix :
                        </td>
                        <td align="left">
                            <asp:TextBox ID="txtEmailPrefix" onchange="javascript:change_Text()" CssClass="gTextField"
                                Width="217px" runat="server"></asp:TextBox><br />
                            This is the default email prefix for lanmetec. For example: <font style="font-family: Verdana,Arial, Helvetica, sans-serif
                                ; font-size: 11px; font-style: italic; color: #333333;">Lanmetec Admin "</font>.
                        </td>
                    </tr>
                    <tr>
                        <td class="bigGap">
                        </td>
                    </tr>
                    <tr>
                        <td colspan="2">
                            <table width="100%">
                                <tr valign="top">
                                    <td valign="top" width="35%" align="right">
                                        <asp:Label ID="lblServerDetail" Text="Server Details" Font-Bold="True" runat="server"></asp:Label><br />
                                                <asp:Label ID="lblServerDetailMessage" Text="Enter the host name of your SMTP server object to use."
                                            Font-Bold="False" runat="server"></asp:Label>
                                    </td>
                                </tr>
                                <tr>
                                    <td class="smallGap">
                                    </td>
                                </tr>
                                <tr width="100%" align="center">
                                    <td valign="middle" width="35%" align="right" class="gNormalTitle">
                                        Host Name :
                                    </td>
                                    <td align="left">
                                        <asp:TextBox ID="txtHostName" onchange="javascript:change_Text()" CssClass="gTextField"
                                            Width="217px" runat="server"></asp:TextBox> *<br />
                                        Enter the host name of your SMTP server object to use, e.g. smtp.mailserver.example.
                                    </td>
                                </tr>
                                <tr>
                                    <td class="smallGap">
                                    </td>
                                </tr>
                                <tr width="100%" align="center">
                                    <td valign="middle" width="35%" align="right" class="gNormalTitle">
                                        SMTP Port :
                                    </td>
                                    <td align="left">
                                        <asp:TextBox ID="txtSMTPPort" onchange="javascript:change_Text()" CssClass="gTextField"
                                            Width="217px" runat="server"></asp:TextBox>&nbsp; if left blank, 25 is used.<br />
                                        Specify the SMTP port to use. Default is port 25.
                                    </td>
                                </tr>
                                <tr>
                                    <td class="smallGap">
                                    </td>
                                </tr>
                                <tr width="100%" align="center">
                                    <td valign="middle" width="35%" align="right" class="gNormalTitle">
                                        User Name :
                                    </td>
                                    <td align="left">
                                        <asp:TextBox ID="txtUserName" onchange="javascript:change_Text()" CssClass="gTextField"
                                            Width="217px" runat="server"></asp:TextBox>
                                    </td>
                                </tr>
                                <tr>
                                    <td class="smallGap">
                                    </td>
                                </tr>
                                <tr width="100%" align="center">
                                    <td valign="middle" width="35%" align="right" class="gNormalTitle">
                                        Password :
                                    </td>
                                    <td align="left">
                                        <asp:TextBox ID="txtPassword" onchange="javascript:change_Text()" CssClass="gTextField"
                                            Width="217px" EnableViewState="true" runat="server"></asp:TextBox>
                                    </td>
                                </tr>
                            </table>
                        </td>
                    </tr>
                    <tr>
                        <td class="smallGap">
                        </td>
                    </tr>
                    <tr align="center">
                        <td colspan="2">
                            <asp:Button ID="btnAdd" runat="server" Text="Add" CssClass="gButton" Width="75px"
                                ToolTip="Click to save." />
                        </td>
                    </tr>
                    <tr>
                        <td class="bigGap">
                        </td>
                    </tr>
                </table>
            </td>
        </tr>
    </table>
</asp:Content>
