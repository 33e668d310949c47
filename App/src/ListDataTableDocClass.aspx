<%@ Page Language="vb" AutoEventWireup="false" MasterPageFile="~/MasterPage/MasterPage.master"
    CodeBehind="ListDataTableDocClass.aspx.vb" Inherits="Table_ListDataTableDocClass" EnableEventValidation="false"%>

<asp:Content ContentPlaceHolderId="ContentPlaceHolder1" runat="server">
    <!-- Main Page holder -->
    <div style="width: 100%; height: 100%; overflow: auto;">
        <table style="width: 100%; height: 100%; padding: 0px; margin: 0px; border-collapse: collapse;"
            cellpadding="0" cellspacing="0" border="0">
            <tr>
                <td valign="top">
                    <table style="width: 100%; padding: 0px; margin: 0px; border-collapse: collapse;" cellpadding="0"
                        cellspacing="0" border="0">
                        <tr>
                            <td width="100%" class="gBannerText">
                                <asp:Label ID="lblDataTableDocClass" runat="server" CssClass="gBoldText"></asp:Label>
                                <asp:Label ID="lblNoDataTableDocClass" runat="server" Visible="false">No data table document classes available to display. </asp:Label></td>
                        </tr>
                        <tr>
                            <td colspan="2" valign="top">
                                <asp:DataGrid ID="GrdDataTableDocClass" runat="server" AutoGenerateColumns="false"
                                    BorderStyle="Solid" BorderColor="black" Width="100%">
                                    <ItemStyle CssClass="gGridText" />
                                    <HeaderStyle CssClass="gGridColorHeader" BorderStyle="Solid" BorderColor="black" />
                                    <Columns>
                                        <asp:BoundColumn DataField="TABLENO" Visible="false"></asp:BoundColumn>
                                        <asp:TemplateColumn ItemStyle-BorderColor="black" HeaderText="Class Code">
                                            <ItemTemplate>
                                              <asp:HyperLink ID="hylnkDocClass" runat="server" Text='<%# Server.HtmlEncode(Convert.ToString(Container.DataItem("DOC_CLASS"))) %>'
                                               NavigateURL='<%# "AddDataTableDocClass.aspx?TABLENO=" & Container.DataItem("TABLENO") & "&DOCCLASS=" & Container.DataItem("DOC_CLASS") %>' />
                                              </ItemTemplate>
                                        </asp:TemplateColumn>
                                        <asp:TemplateColumn ItemStyle-BorderColor="black" HeaderText="Description">
                                            <ItemTemplate><%# Server.HtmlEncode(Convert.ToString(Container.DataItem("CLASS_DESC"))) %></ItemTemplate>
                                        </asp:TemplateColumn>
                                        <asp:BoundColumn DataField="CLASS_ACTIVE" ItemStyle-BorderColor="black" HeaderText="Active?">
                                        </asp:BoundColumn>
                                    </Columns>
                                </asp:DataGrid>
                            </td>
                        </tr>
                        <tr>
                            <td style="width: 90%" class="gNormalText">
                                <asp:Button ID="btnNewDocumentClass" runat="server" Text="New" 
                                    ToolTip="Click to add data document class." CssClass="gButton" /></td>
                            <td style="width: 10%" class="gNormalText"><asp:Button ID="btnCancel" runat="server" Text="Cancel" CssClass="gButton"
                                    ToolTip="Click to cancel." />
                            </td>
                        </tr>
                    </table>
                </td>
            </tr>
        </table>
    </div>
</asp:Content>
