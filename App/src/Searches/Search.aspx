<%@ Page Title="Lanmetec - AdvanceSearch...." Language="VB" MasterPageFile="~/MasterPage.master" AutoEventWireup="false"  Inherits="Searches_AdvanceSearch" CodeFile="AdvanceSearch.aspx.vb" EnableEventValidation="false" EnableSessionState="True"%>

<asp:Content ID="Content1" ContentPlaceHolderID="ContentPlaceHolder1" runat="Server">

<asp:Label id="lblWindowTitle" runat="server" Width="100%" Text="Advanced Search" ForeColor="Black"></asp:Label>

   <div align="center">
    <table  border="0" width="770px" align="center">
      <tr valign="top" >
          <td valign="top" >  
            
           <table cellspacing="1" width="100%" align="center"><tr><td style="background-color:White;"> 
             
            <div id="AdvancedSearchdiv" runat="server" style="height:400px;width:750px; overflow:auto; vertical-align:top; text-align:left;">
                        <table width="100%" style="text-align:left;">
                            <tr><td class="gText" style="width:17%">Search Text:</td><td >
                           <asp:TextBox ID="txtSearchString" runat="server" 
                                    CssClass="gTextField" Width="500px"></asp:TextBox>
                           </td></tr> 
                          
                                  
                           <tr><td class="gText" style="width:17%">Synopsis only?:</td><td >
                           <asp:CheckBox ID="chkSynopsis" runat="server" /></td></tr>
                         <tr  onmouseover="Closeit();"><td class="gText" style="width:17%">Include Deleted/hidden?:</td><td ><asp:CheckBox ID="chkDeleted" runat="server" /></td></tr>
                         <tr  onmouseover="Closeit();"><td class="gText" style="width:17%">Owner:</td>
                           <td ><asp:DropDownList ID="drpOwner" runat="server" CssClass ="gDropDownList" >
                           </asp:DropDownList> </td></tr>                                                          
                         <tr><td class="gText" style="width:17%">Created Between:</td>
                             <td class="gText">
                               <asp:TextBox ID="txtFDate" runat="server" Width="80px" ReadOnly="False" CssClass="gTextField" onchange="showDates('ctl00_ContentPlaceHolder1_txtFDate')" onblur="CheckDate(this);" onmouseover="Closeit();"></asp:TextBox> 
                                 &nbsp;&nbsp; <span class="gTextSmall">To</span>
                                 &nbsp;&nbsp;<asp:TextBox ID="txtSDate" 
                                     runat="server" Width="80px" CssClass="gTextField" ReadOnly="False" 
                                     onchange="showDates('ctl00_ContentPlaceHolder1_txtSDate')" onblur="CheckDate(this);" onmouseover="Closeit();"></asp:TextBox> &nbsp;&nbsp;
                           </td></tr>
                         <tr  onmouseover="Closeit();"><td class="gText" style="width:17%">Search Documents?:</td><td >
                           <asp:CheckBox ID="chkDocuments" runat="server" Checked="True" /></td></tr>
                         <tr onmouseover="Closeit();"><td class="gText" style="width:17%">Search Nodes?:</td><td ><asp:CheckBox ID="chkNodes" runat="server" Checked="True" /></td></tr>
                         <tr onmouseover="Closeit();"><td class="gText" style="width:17%">Search Tables?:</td><td ><asp:CheckBox ID="chkTables" runat="server" Checked="True" /></td></tr>
                         <tr onmouseover="Closeit();"><td class="gText" style="width:17%">Search Tables Data?:</td><td ><asp:CheckBox ID="chkTablesData" runat="server" /></td></tr>
                         <tr onmouseover="Closeit();"><td class="gText" style="width:17%">Search Document against data items?:</td><td ><asp:CheckBox ID="chkDocData" runat="server" Checked="True" /></td></tr>
                         <tr onmouseover="Closeit();"><td colspan="2" class="gTextSmall">
                         *(Selecting all options may take longer time to get results)<asp:CheckBox ID="chkFullDocument" runat="server" /><br />
                                </td>
                            </tr>
                        </table>
                                                  
                  </div>
                </td>
               </tr> 
               
               <tr>                      
                 <td align="center"  style="height: 30px;background-color:#EDE6D5;" >
                  <asp:Button ID="btnSearch" runat="server" CssClass="gButton" 
                         Text="Search" onclientclick="return ValidSearchString()"/>&nbsp;&nbsp;&nbsp;&nbsp;<asp:Button 
                         ID="btnCancel" runat="server" CssClass="gButton" Text="Cancel" />
                </td>
               </tr> 
               
          </table>
         </td> 
      </tr> 
      
</table> 

    <input type="hidden" runat="server" ID="hdnCancel" name="hdnCancel" value="0">
    <input type="hidden" runat="server" ID="hdnSDate" name="hdnSDate">
	<input type="hidden" runat="server" ID="hdnFDate" name="hdnFDate">

    
</asp:Content>
