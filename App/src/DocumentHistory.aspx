<%@ Page language="vb" AutoEventWireup="false" MasterPageFile="../MasterPage/MasterPage.master" EnableEventValidation="false" Inherits="Document_DocumentHistory" CodeFile="DocumentHistory.aspx.vb" %>
<asp:Content ID="ContentID" ContentPlaceHolderID="ContentPlaceHolder1" runat="server">


<asp:Label ID="lblDocRefAndDescription" runat="server"  class="gBoldText"></asp:Label>

&nbsp;<asp:DataGrid 
                Width="100%"  ID="GrdDocHist" runat="server" BorderColor="Black" 
        BorderStyle="Solid" Height="399px" AutoGenerateColumns="False" 
        HeaderStyle-BorderColor="Black">
            <HeaderStyle  CssClass="gGridColorHeader" BorderStyle="Solid" BorderColor="Black" 
                    HorizontalAlign="Center" />
            <ItemStyle  CssClass="gGridText" HorizontalAlign="Center" Wrap="true" />
            <Columns>
                <asp:BoundColumn DataField="DOC_NO" HeaderText="DOC_NO" Visible="False">
                    <ItemStyle HorizontalAlign="Center" BorderColor="Black" />
                    <HeaderStyle HorizontalAlign="Center" BorderColor="Black" />
                </asp:BoundColumn>
                <asp:TemplateColumn HeaderText="Version">
                    <ItemTemplate>
                                                              <asp:HyperLink ID="hlnkVersion" runat="server" 
                                        NavigateUrl='<%#Convert.ToString(NavigateToDocHist,CultureInfo.CurrentCulture) %>' 
                                        CssClass="gGridText"> <%#Server.HtmlEncode(Convert.ToString(Databinder.Eval(Container.Dataitem,"VERSION"),CultureInfo.CurrentCulture))%></asp:HyperLink> 
                                                                </ItemTemplate>
                    <HeaderStyle BorderColor="Black" />
                    <ItemStyle BorderColor="Black" />
                </asp:TemplateColumn>
                              
                <asp:TemplateColumn HeaderText="Version Saved On and By">
                    <ItemTemplate>
                                                              <asp:HyperLink ID="hlnk" runat="server" 
                                        NavigateUrl='<%#Convert.ToString(NavigateToDocHist,CultureInfo.CurrentCulture) %>' 
                                        CssClass="gGridText"> <%#Server.HtmlEncode(Convert.ToString(Databinder.Eval(Container.Dataitem,"VERSION_SAVED_ON_AND_BY"),CultureInfo.CurrentCulture))%></asp:HyperLink> 
                                                                </ItemTemplate>
                    <HeaderStyle BorderColor="Black" />
                    <ItemStyle BorderColor="Black" />
                </asp:TemplateColumn>
                
                  <asp:TemplateColumn 
                    HeaderText="Version Submitted On and By">
                    <ItemTemplate><%#Server.HtmlEncode(Convert.ToString(Databinder.Eval(Container.Dataitem,"VERSION_SUBMITTED_ON_AND_BY"),CultureInfo.CurrentCulture))%></ItemTemplate>
                    <ItemStyle HorizontalAlign="Center" BorderColor="Black" />
                    <HeaderStyle HorizontalAlign="Center" BorderColor="Black" />
                </asp:TemplateColumn>
                 <asp:TemplateColumn HeaderText="Review Comments">
                    <ItemTemplate>
                                                              <asp:HyperLink ID="hlnk" runat="server" 
                                        NavigateUrl='<%#Convert.ToString(NavigateToComment,CultureInfo.CurrentCulture) %>' 
                                        CssClass="gGridText"> <%#Server.HtmlEncode(Convert.ToString(Databinder.Eval(Container.Dataitem,"ReviewComment"),CultureInfo.CurrentCulture))%></asp:HyperLink> 
                                                                </ItemTemplate>
                    <HeaderStyle BorderColor="Black" />
                    <ItemStyle BorderColor="Black" />
                </asp:TemplateColumn>
                
            </Columns>
        </asp:DataGrid>&nbsp;
        <asp:Button ID="btnCancel" runat="server" ToolTip="Click to cancel" 
            Text="Cancel">
        </asp:Button>


</asp:Content>
