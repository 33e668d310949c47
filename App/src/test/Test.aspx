<%@ Page Language="VB" MasterPageFile="~/MasterPage.master" AutoEventWireup="false"
    CodeFile="Test.aspx.vb" Inherits="test_Test" Title="Lanmetec - Data Grid Data Entry...."
    ValidateRequest="false" EnableEventValidation="false" %>
<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">
      <table width="100%" cellpadding="0" cellspacing="0" border="0"> 
      <tr>
         <td>   
         <table width="100%" cellpadding="0" cellspacing="0" border="0"> 
            <tr>  
                <td align="left">
                  <asp:Label ID="lblWindowTitle" runat="server" Width="100%" Text="Companies to Target" ForeColor="Black"></asp:Label>
                </td>
                <td align="right">
                     <asp:Button ID="btnSheetView" runat="server" CssClass="gButton" Text="Sheet View" />
                     &nbsp;&nbsp; <asp:Label ID="lblTimePeriod" runat ="server" Text ="Time Period : " CssClass="gText"></asp:Label>
                     <asp:TextBox ID="txtTimePeriod" runat="server" CssClass="gTextField" style="width:50px" ></asp:TextBox>
                     <input type="button" id="btnless" runat="server" name="btnless" value="<" class="gButton" style="height:17px;" onclick="SubstractValue();" /> 
                     <input type="button" id="btngreater" runat="server" style="height:17px;" name="btngreater" value=">" class="gButton" onclick="AddValue();" />
                      &nbsp;&nbsp;<asp:Label ID="lblDataNode" runat ="server" Text ="Data Node :" CssClass="gText"></asp:Label>
                      &nbsp;<asp:DropDownList ID="drpDataNode" runat="server" CssClass="gDropDownList"></asp:DropDownList>
                       &nbsp;<asp:CheckBox ID="chkCInclude" runat="server" CssClass="g" />
                </td>
           <tr> 
             
                <td align="left">
                   <asp:Button ID="btnDownload" runat="server" CssClass="gButton" Text="Download"/>&nbsp;&nbsp;&nbsp;&nbsp;
                  <asp:Button ID="btnSave" runat ="server" CssClass="gButton" Text="Save" />&nbsp;&nbsp;&nbsp;&nbsp;
                  <asp:Button ID="btnCancel" runat ="server" CssClass="gButton" Text="Cancel"  />
                </td>
               </tr> 
               
          </table>
         </td> 
      </tr> 
      
</table> 
<input type="hidden" ID="hdnXmlString" runat="server" />
<input type="hidden" ID="hdnTimePeriod" runat="server" />
<input type="hidden" ID="hdnCurrentTPeriod" runat="server" />
<script type="text/javascript" language="javascript" >
 doOnLoad();
 
</script>

</asp:Content>
