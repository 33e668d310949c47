<%@ Control Language="VB" AutoEventWireup="false" CodeFile="footer.ascx.vb" Inherits="footer" %>
<table width="100%" border="0" cellpadding="0" cellspacing="0">
    <tr> 
        <td> 
           <table width="100%" border="0" cellpadding="0" cellspacing="0" >
              <tr valign="bottom"> 
                 <td > 
          <table width="100%" border="0" cellpadding="0" cellspacing="0" >
            <tr >
              <td width="460"><image width="100%" height="1" src="/images/spacer.gif"></image></td>
            </tr>
            <tr class="CopyrightText" style="HEIGHT: 30px"> 
              <td valign="top" > 
                <p class="TextCenterWhiteCopyright">Version: <%=Version%>. Contoso 
                  Systems, Inc. &copy;<% =Now.Year%>. All Rights Reserved</td>
          </tr>
        </table>
       </td>
    </tr>
</table>
</td>
</tr>
</table>
