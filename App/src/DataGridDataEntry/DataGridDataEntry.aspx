<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="DataGridDataEntry.aspx.vb" Inherits="DataGridDataEntry_DataGridDataEntry" EnableEventValidation="false" %>
<%@ Register TagPrefix="PHeader" TagName="header" Src="~/Main Controls/header.ascx" %>
<%@ Register TagPrefix="PNavigationBar" TagName="navigationbar" Src="~/Main Controls/navigationbar.ascx" %>
<%@ Register TagPrefix="PFooter" TagName="footer" Src="~/Main Controls/footer.ascx" %>

<!DOCTYPE HTML PUBLIC "-//W3C//DTD HTML 4.0 Transitional//EN">
<html xmlns="http://www.w3.org/1999/xhtml" >
	<head runat="server" id="Head1">
		<title>DataGridDataEntry</title>
		
	  <script language="javascript" type="text/javascript" >
	  //set relative paths to js and css folders 
        _css_prefix="../css/";
        _js_prefix="../js/";
	  </script>
       <link rel ="stylesheet" href ="../includes/style.css">
		<link rel="icon" href="../images/folder_icon.gif" type="image/ico">
		<link rel="SHORTCUT ICON" href="../images/folder_icon.gif"/>
		<link rel="STYLESHEET" type="text/css" href="dhtmlXGrid.css">
	</head>
	<body onload="doOnLoad()">
		
	<form id="form1" runat="server">
    <div >
    <table style="width:100%;">
    <tr>
    <td style="width:100%;">
    <!-- For Header Section -->
      <table width="100%" border="0" cellspacing="0" cellpadding="0">
      
           <tr>
                  
            <% If  InStr(Page.AppRelativeVirtualPath, "home.aspx") > 0 Or InStr(Page.AppRelativeVirtualPath, "NodalDisplay.aspx") > 0 Then%> 
                <td style="background-image:url('./images/IPTopBg.gif');" valign="top">
            <%  else%>
                <td style="background-image:url('../images/IPTopBg.gif');" valign="top">
            <% End If %>
         <!--
            <td style="background-image:url('./images/IPTopBg.gif');" valign="top">
           -->
               <PHeader:header id="PHeader" runat ="server" />
					 <PNavigationBar:navigationbar id="Navigationbar" runat="server" />
                  <asp:Label id="lblWindowTitle" runat="server" Width="100%" Text="Companies to Target" ForeColor="Black"></asp:Label>
                    <asp:Label id="lblTimePeriod" runat="server" Text ="Time Period : " CssClass="gText"></asp:Label>
                     <asp:TextBox id="txtTimePeriod" runat="server" CssClass="gTextField" style="width:50px" onkeydown="checkEnterKey()" onfocus="KeepOrg()" onchange="ValidTimePeriod()"></asp:TextBox>
                     <input type="button" id="btnless" runat="server" name="btnless" value="<" class="gButton" style="height:17px;" onclick="SubstractValue();"/> 
                     <input type="button" id="btngreater" runat="server" style="height:17px;" name="btngreater" value=">" class="gButton" onclick="AddValue();"/>
                      &nbsp;<asp:Label id="lblDataNode" runat="server" Text="Data Node :" CssClass="gText"></asp:Label>
                      &nbsp;<asp:DropDownList id="drpDataNode" runat="server" CssClass="gDropDownList"></asp:DropDownList>
                  <input type ="button" ID="btnNewRow" runat="server" value="New Row" class="gButton" onclick="return Addrow();"/>
                  
                  <input type="button" value="Download" class="gButton" id="btnDownload" onclick="OnDownLoad()" />
                  &nbsp;&nbsp;&nbsp;&nbsp;
                  <asp:Button id="btnSave" runat="server" CssClass="gButton" text="Save"></asp:Button>&nbsp;&nbsp;&nbsp;&nbsp;
                  <input type="button" id="btnDelete" name="btnDelete" value="Delete" onclick="OnDelete();" class="gButton"/>
      <PFooter:footer id="PFooter" runat="server" />
            </td></tr>
          </table> 
    </td></tr>
    </table>
      </div>
      <input type="hidden" id="hdnXmlString" runat="server" />
      <input type="hidden" id="hdnTimePeriod" runat="server" />
      <input type="hidden" id="hdnCurrentTPeriod" runat="server" />
      <input type="hidden" id="hdnTableNo" runat="server" />
      <input type="hidden" id="hdnColumnCount" runat="server" />
      <input type="hidden" id="hdnEditType" runat="server" />
      <input type="hidden" id="hdnTableActive" runat="server" />
      <input type="hidden" id="hdnUid" runat="server" />
      <input type ="hidden" id="hdnEditable" runat="server" />
      <input type="hidden" id="hdnFieldType" runat="server" />
      <input type="hidden" id="hdnComboOption" runat="server" />
      <input type="hidden" id="hdnIntEditType" runat="server" />
      <input type="hidden" id="hdnIntOwnedBY" runat="server" />
      <input type="hidden" id="hdnNodeNo" runat="server" />
     <input type="hidden" id="hdnMandatory" runat="server" />
     <input type="hidden" id="hdnRowCount" runat="server" value="0" />
     <input type="hidden" id="hdnIsValid" runat="server" />
     <input type="hidden" id="hdnFormatList" runat="server" />
     <input type="hidden" id="hdnStrEditType" runat="server" />
     <input type="hidden" id="hdnFieldName" runat="server" />
     <input type="hidden" id="hdnComboValue" runat="server" />
     <input type="hidden" id="hdnVTableNoList" runat="server" />
     <input type="hidden" id="hdnVDisplayList" runat="server" />
     <input type="hidden" id="hdnValidColumnList" runat="server" />
     <input type="hidden" id="hdnColumnList" runat="server" />
     <input type="hidden" id="hdnMaxLength" runat="server" />
     <input type="hidden" id="hdnIntialWidth" runat="server" />
     <input type="hidden" id="hdnColAllign" runat="server" />
     <input type="hidden" id="hdnTPColDefined" runat="server" />
     <input type="hidden" id="hdnOrgTP" runat="server" />
     <input type="hidden" id="hdnDeleteList" runat="server" />
     <input type="hidden" id="hndAllGridRecords" runat="server" />
     <input type="hidden" id="hndNodeNoList" runat="server" />
     
    </form>
	</body>
</html>
