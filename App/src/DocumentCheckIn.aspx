<%@ Page language="VB" AspCompat="true" CodeBehind="DocumentCheckIn.aspx.vb" Inherits="Document_DocumentCheckIn" MasterPageFile="~/MasterPage.master" Debug="true" EnableEventValidation="false" %>
<%@ Register TagPrefix="uc1" TagName="NavigationBar" Src="../Main Controls/navigationbar.ascx" %>
<%@ Register TagPrefix="uc1" TagName="Header" Src="../Main Controls/header.ascx" %>
<%@ Register TagPrefix="uc1" TagName="Footer" Src="../Main Controls/footer.ascx" %>
<asp:content id="ContentID" contentplaceholderid="ContentPlaceHolder1" runat="server">
<table width="95%">
  <tr>
        <td style="height: 18px" class="gTitle" >
			  <asp:label id="lblWindowTitle" runat="server" Width="370px" Font-Bold="True" ForeColor="Black">Document Submission/Check In</asp:label><asp:Label 
                id="lblError" runat="server" Text=""  Visible="False"></asp:Label></td>
    </tr>
    <tr><td>&nbsp;</td></tr>
    <tr style="height:45%">
        <td align="left" class="gBoldText" style="width:25%; vertical-align:top">Document Name: &nbsp;</td>
        <td style="width: 100%; vertical-align:top">
              <asp:TextBox ID="txtDoumentName" CssClass="gTextField" Width="400px" ReadOnly="True" runat="server"></asp:TextBox>
        
        </td>
    </tr>
   
    <tr style="height:45%">
        <td align="left" class="gBoldText" style="width: 25%; vertical-align:top">Document Version: &nbsp;</td>
        <td>
            <asp:TextBox ID="txtDocumentVersion" MaxLength="10" CssClass="gTextField" 
                Width="71px" runat="server"></asp:TextBox>
            &nbsp;
            <asp:Button ID="btnMajor" runat="server" CssClass="gButton" Text="+ Major" Width="61px" /><asp:Button ID="btnMinor" runat="server" CssClass="gButton" Text="+ Minor" Width="60px" /><asp:Button ID="btnSub" runat="server" CssClass="gButton" Text="+ Sub" 
                Width="43px" />
          </td>
    </tr>
    <tr style="height:100%">
       <td align="left" class="gBoldText" style="width: 25%; vertical-align:top">Synopsis: &nbsp;</td>
       <td><asp:TextBox ID="txtSynopsis" BackColor="White" BorderColor="#E0E0E0" BorderWidth="1px" 
               CssClass="gText" Width="300px" TextMode="MultiLine" Height="68px" 
               runat="server"></asp:TextBox></td>
    </tr>
   
     <tr style="height:45%">
       <td align="left" class="gBoldText" style="width: 25%; vertical-align:top">Next Action: &nbsp;</td>
       <td><asp:DropDownList ID="drpNextAction" CssClass="gDropDownList" Width="254px" 
               runat="server">
               <asp:ListItem Selected="True" Value="1">Check In</asp:ListItem>
               <asp:ListItem Value="2">Leave Checked Out</asp:ListItem>
               <asp:ListItem Value="3">Submit For Approval</asp:ListItem>
               <asp:ListItem Value="4">Submit For Review</asp:ListItem>
           </asp:DropDownList></td>
    </tr>

<tr style="height:45%">
        <td align="left" class="gBoldText" style="width:25%; vertical-align:top">File Location:&nbsp;</td>
        <td style="width: 100%; vertical-align:top">            
            <asp:FileUpload ID="FileUpd" runat="server" CssClass="gText" Style="width: 400px" />
            
         </td>
    </tr>
 
    <tr style="height:45%"><td style="width: 733px">&nbsp;</td>
   </tr>
   <tr style="height:45%">
        <td align="right" class="gBoldText" style="width: 733px">&nbsp;</td>
        <td>
        <% If Session("UserType") <> "V" Then%><asp:Button ID="btnSubmit" runat="server" Text="Submit" CssClass="gButton" 
                ToolTip="Click to submit." />
        <%end if %>
        &nbsp;
       <%if not isnothing(request.querystring("FEV"))then%><%  IF (Request.QueryString("FEV") = "MyDoc") Then%>
            <input type="button" id="btnCancel" value="Cancel" class="gButton" onclick="location.href='../MyDoc.aspx?FEV=ACT'"/>
            <%  ELSE%>
             <input type="button" id="Button2" value="Cancel" class="gButton" onclick="location.href='../MaxNodalDoc.aspx?FEV=ACT&Nodal_ID=<%=Session("NodalID")%> '"/>
            <%  End if%><%else%>
            <input type="button" id="Button1" value="Cancel" class="gButton" onclick="location.href='../home.aspx'"/>
            <%End if%>
        </td>
  </tr>
</table>
</asp:content>
