<%@ Page Title="Lanmetec - Audit Enquiry...." Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPage.master"
    CodeFile="AuditEnq.aspx.vb" Inherits="Admin_AuditEnq" EnableEventValidation="false" %>

<asp:Content runat="Server" ContentPlaceHolderID="ContentPlaceHolder1">
    <table style="width: 100%" border="0">
        <tr height="100px">
            <td width="20%" valign="top">
                <font size="3" face="Ariel">Audit Enquiry</font>
            </td>
            <td align="left" valign="top" style="height: 98px">
                <div>
                    <asp:Label ID="lblError" runat="server" CssClass="gNormalText" ForeColor="red" Visible="false"></asp:Label>
                </div>
                <table>
                    <tr height="25px">
                        <td style="width: 95px">
                            <span class="gLabelText" style="display: inline-block; width: 90px;">Type:</span>
                        </td>
                        <td colspan="2">
                            <asp:DropDownList CssClass="gDropDownList" ID="drpStype" runat="server" Width="297px">
                                <asp:ListItem Value="ALL" Selected="True">All events</asp:ListItem>
                                <asp:ListItem Value="N">Node changes</asp:ListItem>
                                <asp:ListItem Value="D">Document changes</asp:ListItem>
                                <asp:ListItem Value="T">Table Definition</asp:ListItem>
                                <asp:ListItem Value="U">User Changes</asp:ListItem>
                                <asp:ListItem Value="L">Login Attempts</asp:ListItem>
                                <asp:ListItem Value="R">Data Records</asp:ListItem>
                                <asp:ListItem Value="C">Document Classes</asp:ListItem>
                                <asp:ListItem Value="X">Node types</asp:ListItem>
                                <asp:ListItem Value="Y">Node Class Templates</asp:ListItem>
                                <asp:ListItem Value="S">SMTP Settings</asp:ListItem>
                            </asp:DropDownList>
                        </td>
                    </tr>
                    <tr height="25px">
                        <td>
                            <span class="gLabelText" style="display: inline-block; width: 90px;">Reference:</span>
                        </td>
                        <td colspan="2">
                            <asp:TextBox ID="txtSRef" runat="server" CssClass="gTextField" onchange="javascript:change_Text()"
                                Width="217px"></asp:TextBox>
                        </td>
                    </tr>
                    <tr height="25px">
                        <td>
                            <span class="gLabelText" style="display: inline-block; width: 90px;">Event type:</span>
                        </td>
                        <td colspan="2">
                            <asp:DropDownList CssClass="gDropDownList" ID="drpEType" runat="server" Width="297px">
                                <asp:ListItem Value="ALL" Selected="True">All events</asp:ListItem>
                                <asp:ListItem Value="C">Creation</asp:ListItem>
                                <asp:ListItem Value="A">Amendments</asp:ListItem>
                                <asp:ListItem Value="S">Submit version</asp:ListItem>
                                <asp:ListItem Value="H">Hide or make inactive</asp:ListItem>
                                <asp:ListItem Value="D">Deletion</asp:ListItem>
                                <asp:ListItem Value="V">View</asp:ListItem>
                                <asp:ListItem Value="L">Link Chnages</asp:ListItem>
                                <asp:ListItem Value="S">Login Success</asp:ListItem>
                                <asp:ListItem Value="F">Failed Login</asp:ListItem>
                                <asp:ListItem Value="M">Maximum users reached</asp:ListItem>
                            </asp:DropDownList>
                        </td>
                    </tr>
                    <tr height="25px">
                        <td>
                            <span class="gLabelText" style="display: inline-block; width: 90px;">Version:</span>
                        </td>
                        <td colspan="2">
                            <asp:TextBox ID="txtVersion" runat="server" CssClass="gTextField" onchange="javascript:change_Text()"
                                Width="217px"></asp:TextBox>
                        </td>
                    </tr>
                    <tr height="25px">
                        <td>
                            <span class="gLabelText" style="display: inline-block; width: 90px;">User:</span>
                        </td>
                        <td colspan="2">
                            <asp:DropDownList CssClass="gDropDownList" runat="server" Width="297px" ID="drpUser">
                            </asp:DropDownList>
                        </td>
                    </tr>
                    <tr height="25px">
                        <td>
                            <span class="gLabelText" style="display: inline-block; width: 90px;">From Date:</span>
                        </td>
                        <td colspan="2">
                            <asp:TextBox ID="txtFromDate" CssClass="gTextField" runat="server" onblur="CheckDate(this);"
                                onchange="showDates('ctl00_ContentPlaceHolder1_txtFromDate')" onmouseover="Closeit();"
                                ReadOnly="False" Width="80px"></asp:TextBox>&nbsp;
                            <span class="gLabelText" style="display: inline-block; width: 40px;">To Date:</span>
                            <asp:TextBox ID="txtToDate" CssClass="gTextField" onblur="CheckDate(this);" onchange="showDates('ctl00_ContentPlaceHolder1_txtToDate')"
                                onmouseover="Closeit();" runat="server" ReadOnly="False" Width="80px"></asp:TextBox>
                        </td>
                    </tr>
                    <tr>
                        <td>
                            <span class="gLabelText" style="display: inline-block; width: 90px;">Search Term:</span>
                        </td>
                        <td colspan="2">
                            <asp:TextBox ID="txtSearchTerm" runat="server" onchange="javascript:change_Text()"
                               CssClass="gTextField" Width="294px"></asp:TextBox>
                        </td>
                        <td align="left" style="height: 24px; width: 83px;">
                        </td>
                        <td align="left" style="height: 24px; width: 7px;">
                            <asp:Button ID="btnenquiry" runat="server" Text="Enquire" Width="124px"></asp:Button><asp:Button ID="btnExport" runat="server" Text="Export" Width="124px" OnClientClick="Purge1();"
                                Visible="false"></asp:Button>
                        </td>
                    </tr>
                    <tr height="25px">
                        <td style="width: 268px">
                            <asp:Label ID="lblServerDetail" runat="server" Font-Bold="True">Server Details</asp:Label><br />
                                                <asp:Label ID="lblServerDetailMessage" runat="server" Font-Bold="False">Enter the host name of your SMTP server object to use.</asp:Label>
                        </td>
                    </tr>
                </table>
                <asp:GridView ID="grdAuditEvents" runat="server" AutoGenerateColumns="False" CellPadding="4"
                    Font-Size="XSmall" ForeColor="#333333" GridLines="Both">
                    <FooterStyle BackColor="#1C5E55" Font-Bold="True" ForeColor="White" />
                    <RowStyle BackColor="#E3EAEB" Font-Names="Arial" Height="40px" Wrap="True" />
                    <EditRowStyle BackColor="#7C6F57" />
                    <SelectedRowStyle BackColor="#C5BBAF" Font-Bold="True" ForeColor="#333333" />
                    <PagerStyle BackColor="#666666" ForeColor="White" HorizontalAlign="Center" />
                    <HeaderStyle BackColor="#1C5E55" Font-Bold="True" ForeColor="White" Font-Names="Arial" />
                    <AlternatingRowStyle BackColor="White" Font-Names="Arial" Height="40px" />
                    <Columns>
                        <asp:BoundField DataField="Event Date" HeaderText="Event Date" />
                        <asp:BoundField DataField="User Name" HeaderText="User Name">
                            <HeaderStyle Width="100px" />
                        </asp:BoundField>
                        <asp:BoundField DataField="Audit Type" HeaderText="Audit Type">
                            <HeaderStyle Width="100px" />
                        </asp:BoundField>
                        <asp:BoundField DataField="Item Ref." HeaderText="Item Ref.">
                            <HeaderStyle Width="100px" />
                        </asp:BoundField>
                        <asp:TemplateField HeaderText="Event Details">
                            <ItemTemplate>                   
                    <asp:Label ID="lblEventDetails" runat="server" Text='<%# Eval("NewEventDetails") %>'
                        ToolTip='<%# Eval("Event Details") %>'></asp:Label>                    
                    </ItemTemplate>
                            <ItemStyle Width="300px" />
                            <HeaderStyle Width="300px" />
                        </asp:TemplateField>
                        <asp:BoundField DataField="Event" HeaderText="Event" />
                    </Columns>
                </asp:GridView>
            </td>
        </tr>
    </table>
</asp:Content>
