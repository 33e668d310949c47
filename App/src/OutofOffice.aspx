<%@ Page Language="VB" AutoEventWireup="false" EnableEventValidation="false" MasterPageFile="~/MasterPage/MasterPage.master" CodeBehind="OutofOffice.aspx.vb" Inherits="User_OutofOffice" %>

<asp:content id="Content1" contentplaceholderid="ContentPlaceHolder1" Runat="Server">


    <table style="width: 100%;">
        <tbody><tr><td>
        <asp:Label ID="lblWindowTitle" runat="server" ForeColor="Black" 
                Text="Out of Office Settings" Width="100%"></asp:Label>
        </td></tr>
        </tbody>
    </table>
<table style="border: 1px;" width="100%" align="left" class="gBoxes">
<tbody>

<tr>
                                                <td class="BlackLine"></td>
                                            </tr>

<tr style="height:5px;"><td></td></tr>
                                            <tr valign="bottom">
                                                <td style="height:28px;" >
                                                    <table width="100%" ><tr>
                                                    <td align="left" style="padding-left:5px;">
                                                    <!--CLIENT-SELECTOR avatar-color-60 -->
                                                    <span id="_ctl2_lblSelClient" class="CLIENT-SELECTOR avatar-color-60" style="display:inline-block;vertical-align:middle;background-color:#636669;
                    color:#fff;font-size:18px;line-height:34px;margin:0;text-align:center;
                    width:34px;height:34px;position:relative;cursor:pointer;">M</span>
                                                    <asp:Label ID="lblUserName" runat="server" CssClass="gBoldText"></asp:Label>
                                                    </td>
                                                </tr></table>
                                                </td>
                                            </tr>


                                            <tr style="height:5px;"><td></td></tr>
                                            <tr ><td class="RedLine"></td></tr>
                                            <tr style="height:5px;"><td></td></tr>
                                        <tr>
                                            <td style="width: 100%;">
                                            
                                            
                                            <table>

                                        <tr><td height="8px" ></td></tr>
                                        <tr>
                                            <td align="right" valign="middle" width="100px" class="gBoldText" style="vertical-align:middle;width:100px;" nowrap>Delegate To: &nbsp;&nbsp;
                                            </td>
                                            <td style="width:100%;">
                                                <asp:DropDownList ID="DrpUserCode" runat="server">
                                                </asp:DropDownList></td></tr>
                                        <tr><td height="8px" colspan="2" ></td></tr>
                                        <tr><td valign="top" align="right" class="gBoldText">Out of Office Details: &nbsp; </td><td><textarea runat="server" id="txtAreaDetails" rows="15" cols="50"></textarea></td></tr>
                                        <tr><td></td>
                                                <td><asp:Button ID="btnSave" runat="server" class="gButton" Text="Save" ToolTip="Click to Save." />
                                                &nbsp;&nbsp;
                                                <asp:Button ID="btnClear" runat="server" 
                                                        onclientclick="return Error();" class="gButton" Text="Clear" 
                                                        ToolTip="Turn Off Out of Office Setting." />
                                                </td>
                                            </tr>
                                    
                                    
    </table> 


</asp:content>
