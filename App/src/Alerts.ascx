<%@ control language="vb" autoeventwireup="false" inherits="Controls_Alerts" codefile="~/Controls/Alerts.ascx.vb" %>

<table border="0" cellpadding="0" cellspacing="0" width="100%" class="gRptTable" id="tblAlert" runat="server">
    <thead>
        <tr id="tblHead1" >
            <td align="left" valign="bottom" >
              <table width="100%" cellpadding="0" cellspacing="0" border="0" >
                <tr >
                  <td align="right" valign="bottom"> <!--C00087 reformat the title bar-->
                    <div id="alertCusBar" class="gNormalText" style="font-weight : bold; padding-top: 6px; padding-bottom: 4px; text-align: left; padding-left: 8px; vertical-align: middle; width: 50.5%;">
                      Alert/Tasks
                    </div>
                  </td>
                  <td align="right" valign="bottom" style="white-space : nowrap">
                    <%If Request.QueryString("FEV") = "ALE" Then%>
                       <td colspan="2"><a href="#"><img src="images/Max_Icon.gif" width="16" height="13" style="border:0;"  alt="Click to restore" onclick ="Restore_Window();"  /></a></td>
                    <%Else%>
                     <a id="MaxbtnLink" runat="server" ><img src="images/Close_Icon.gif" id="AlertsMaxImage" width="16" height="13" style="border:0;" alt="Click to maximize"/></a></td>
                     <%End If%>
                </tr>
              </table>
            </td>
        </tr>
        <tr id="tblHead2">
            <td class="tblheadernoHeight" valign="bottom">
                <div style="padding-bottom: 4px; padding-right : 5px;">
                    <asp:DropDownList ID="drpAlertType" class="gDropDownList" runat="server" width=282px AutoPostBack="true" ></asp:DropDownList>
                    <asp:Label ID="lblNoAlert" class="gNormalText" runat="server" Text="There are no action items to display" Visible="False"></asp:Label>
                </div>
            </td>
        </tr>
    </thead>
    <tr >
      <td>
        <asp:Panel ID="MMPanel" Style="width:97%;" runat="server"></asp:Panel>
            <input type="hidden" ID="hndAlertStatus" runat="server" />
            <input type="hidden" ID="hnddrpAlertType" value="0" runat="server" /></td>
    </tr>
  </TABLE>
