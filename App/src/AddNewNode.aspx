<%@ Page Language="VB" MasterPageFile="~/MasterPage.master"   AutoEventWireup="false" CodeBehind="AddNewNode.aspx.vb" Inherits="Nodes_AddNewNode"  EnableEventValidation="false" %>

<asp:Content ID="ContentID" ContentPlaceHolderID="ContentPlaceHolder1" Runat="Server">


<script language="javascript" type="text/javascript">
    
    var validator_array=new Array();

    function OnCancelBtn(page){
       document.location.href=page;
    }
    
    //this method is for when the node image is to be changed in runtime 
    function setImage(imgSource){
    
         //the src is based on the service provider 
         //it starts from the data store then the parent folder path
         //then the value in the database row (path)
         //and then an image.aspx that finds the physical path of the imgSource file
         //and sends the content of the image.
    
          $get('ctl00_ContentPlaceHolder1_imgNode').src='image.aspx?imgSource='+imgSource;

    }
    
   

</script>

<table  class="gPanel"   style="width:100%">
<tr ><td align="left" class="gDetailedRecord"  style="width:100%">
 <table  style="width:100%" class="gDetailedRecord">
    <tr>
    <td class="gBoldBlackText"> Description:</td> <td><asp:TextBox ID="txtDescription" runat="server"  onchange="javascript:change_Text()" CssClass="gTextField" Width="234px" MaxLength="80"></asp:TextBox></td></tr>
    <tr>
    <td class="gBoldBlackText"> Type: </td><td><asp:DropDownList ID="drpNodeType"  runat="server" onchange="javascript:change_Text()" CssClass="gDropDownList" Width="234px"></asp:DropDownList></td>
    </tr>
    <tr>
     <td class="gBoldBlackText">   Synopsis:</td><td> <asp:TextBox ID="txtSynopsis" runat="server" onchange="javascript:change_Text()" Width="300px" Height="68px" TextMode="MultiLine" BackColor="White" BorderColor="#E0E0E0"   CssClass="gText" BorderWidth="1px">
        </asp:TextBox></td></tr>
<tr>
<td class="gBoldBlackText">
    Owner:</td><td> <asp:DropDownList ID="drpOwner" runat="server" onchange="javascript:change_Text()" Width="200px" CssClass="gDropDownList"></asp:DropDownList>
</td>
</tr>
<tr><td class="gBoldBlackText">
    Image:</td><td><asp:Image ID="imgNode" runat="server" style="height:100px; width:100px; border:1px;border-color:Gray; border-style:solid;" ImageUrl="~/images/F-m.gif"/>&nbsp;<br />
         <asp:FileUpload ID="FileUpd" runat="server" CssClass="gTextField" EnableViewState="true"  Height="18px" /></td>
         </tr>
      
  <tr> <td class="gBoldBlackText">
      
       Position: </td><td>
          <div  id="MainPanel" runat="server" EnableViewState="true" style="width:100%">

     <asp:Panel ID="PanelParent" runat="server" style="text-align:center;" Height="100%" 
             ScrollBars="Auto" Width="100%">
      </asp:Panel>

            <asp:Panel ID="PanelSibling" style="text-align:center;" runat="server" Height="100%" 
             ScrollBars="Auto" Width="100%">
       </asp:Panel>

         <asp:Panel ID="PanelChild" style="text-align:center;" runat="server" Height="100%" 
             ScrollBars="Auto" Width="100%">
                       <br />
            <div style="text-align:right;">
            <input type="button" id="btnNewChild" runat="server" class="gButton" onclick="javascript:window.open('NewChildNode.aspx','ADDNewNodeWindow','height=150,width=350,status=1,toolbar=0,location=0,menubar=0,titlebar=0,resizable=0,addressbar=0');" value="New Child" />
          </div></asp:Panel> 

  </div>
   <table style="width:100%; vertical-align:middle;background-color:#EDE6D5">
   <tr><td style="height: 20px" align="center">
          <asp:Button ID="btnSave" OnClientClick="return validateSave();"  runat="server" Text="Save" CssClass="gButton" />
          <input type="button" id="Button1" runat="server" onclick="return OnCancelBtn('../home.aspx')" value="Cancel" class="gButton" />
          </td></tr>
   </table> 
</td></tr></table> 
</asp:Content>
