<%@ Page Language="VB" MasterPageFile="../MasterPage/MasterPage.master" AutoEventWireup="false"   Async="false" EnableEventValidation="false" CodeFile="WatchDocument.aspx.vb" Inherits="WatchDocument" %>
<asp:Content ID="ContentID" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
<table style ="width:100%">
   <tr>
      <td align="left" colspan="2">
        <asp:Label ID="lblWindowTitle" runat="server" Width="370px" Font-Bold="True" ForeColor="Black"></asp:Label>        
      </td>
   </tr>
   <tr>
      <td align="left" colspan="2">
         <asp:Label ID="lblError" runat="server" Text="" visible="false"></asp:Label></td>
   </tr>
   <tr><td>&nbsp;</td></tr>
   <tr>
      <td align="left"  class="gBoldText" style="width: 25%"><asp:Label ID="lblStatusFor" style="width: 604px" runat="server" /> &nbsp;</td>
      <td><asp:Label ID="lblWatchOnDocument" runat="server" CssClass="gTextField" Width="400px"></asp:Label></td>
   </tr>
   <tr>
      <td align="left" class="gBoldText" style="width:25%">Status to Watch For: &nbsp;</td>
      <td style="width: 100%; vertical-align:top">
          <asp:DropDownList ID="drpStatusToWatchFor" CssClass="gDropDownList" Width="254px" runat="server"></asp:DropDownList>
      </td>
   </tr>
   <tr>
       <td align="left" class="gBoldText" style="width: 733px">Notification Type: &nbsp;</td>
       <td style="width: 100%; vertical-align:top">
           <asp:DropDownList ID="drpNotificationType" AutoPostBack="true" runat="server" CssClass="gDropDownList" Width="254px">
           </asp:DropDownList>                                                    
       </td>
    </tr>
    <tr>
        <td align="left" class="gBoldText" style="width: 733px; height: 43px;">External Email: &nbsp;</td>
        <td style="height: 43px"><asp:TextBox ID="txtExternalAddress" runat="server" CssClass="gTextField" MaxLength="200" Width="400px" EnableViewState="False"></asp:TextBox>
        <% If drpNotificationType.SelectedValue = "E" Then%><asp:RegularExpressionValidator ID="RegularExpressionValidator1" ControlToValidate="txtExternalAddress" ErrorMessage="Invalid email id." ValidationExpression="\w+([-+.']\w+)*@\w+([-.]\w+)*\.\w+([-.]\w+)*" runat="server" cssclass="gText"></asp:RegularExpressionValidator>
        <% end if  %>
          </td>
    </tr>
    <tr><td style="width: 733px">&nbsp;</td></tr>
    <tr>
       <td align="right" class="gBoldText" style="width: 733px">&nbsp;</td>
       <td>
       <asp:button ID="btnSaveAndWatch" Text="Save and Watch" cssclass="gButton" runat="server" tooltip="Click to save and watch."/>&nbsp;
           <asp:button id="btnRemoveWatch" Text="Remove Watch" cssclass="gButton" runat="server" OnClientClick="return confirm('Are you Sure you want to delete this watch?');" />
            &nbsp;
           <asp:button ID="btnCancel" Text="Cancel" cssclass="gButton" runat="server" />
       </td>
    </tr>
 </table>
</asp:Content>
