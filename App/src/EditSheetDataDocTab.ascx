<%@ Control Language="vb" AutoEventWireup="false" Inherits="Controls_EditSheetDataDocTab" CodeFile="~/Controls/EditSheetDataDocTab.ascx.vb" %>
<script language="javascript" type="text/javascript">

    var gridViewCtlId  = '<%=GridTab.ClientID %>';
    function showDocumentProperty(ctl)
    {
        
        var lifeId = '';
        var docNo = '';
        var addcnt = '';
        var versionStr = '';
        var disp_Tab_menu = '';
        if(ctl != null)
        { 
                
            var parentRow = ctl.parentNode.parentNode;
            var rowIndex = parentRow.rowIndex;
            var objGrid = document.getElementById('GridTab');
            var row = objGrid.rows[rowIndex];
            var parentCell = row.cells[0]
            var control = parentCell.childNodes[0]
            var colNo = 1;
            var control = row.cells[1].childNodes[3]
            var versionStr = '';
           
            if(!control)
            {
                control = row.cells[1].childNodes[2];
                if(!control)
                    control = row.cells[1].childNodes[1];
                versionStr = row.cells[1].childNodes[0].value;
            } 
            if(!control)
                control =  row.cells[1].childNodes[0];
            else if(versionStr == '')
                versionStr = row.cells[1].childNodes[2].title;
                    
            docNo = parentCell.childNodes[0].value;
            dataSheet(docNo,rowIndex,versionStr,lifeId)
                    
        }
       
    }
    function dataSheet(docNo,rowIndex,versionStr,lifeId)
    {
        
        var dataSheetUrl = "ViewSheetDataDoc.aspx";
        var SampleId,httpRequest;
        if (window.XMLHttpRequest) {
			httpRequest = new XMLHttpRequest();
			
			}
			else if (window.ActiveXObject) {
			httpRequest = new ActiveXObject("MICROSOFT.XMLHTTP");
		
			}
                    
		    document.body.style.cursor="wait";
		     
             httpRequest.open("POST","ViewSheetDataDoc.aspx",false);
             var postStr = "DOC_NO=" + docNo;
             httpRequest.send(postStr);
             document.body.style.cursor="default";
                    
                    
             var str = httpRequest.responseText;
             var resultArr = new Array("");
              
             
             var fWinDataSheet = window.open('','','top=10,left=100,width=1030,height=620,toolbar=no,status=no,scrollbars=yes,menubar=no,resizable=yes');
             fWinDataSheet.document.write(str);
             fWinDataSheet.document.close();

                
           
       
       
        
    }
     </script>
   <table style="width: 100%;">
        <tr valign="top">
             <td valign="top" >
                 <asp:Button ID="btnAddDoc" runat="server" CssClass="gButton" Text="Add Document" OnClientClick="javascript:return CheckDataChangeInEditDataSheet();" /></td></tr>
                <tr valign="top">
                      <td style="height: 155px;"  valign="top">
                       <div id="DocDivData" runat="server" style="position:relative;height:150px;overflow:auto;border:solid 1px #cccccc;"> 
                        <asp:Panel ID="pnlTabStrip" runat="server" Direction="LeftToRight">
                        </asp:Panel>
                        
                        <asp:DataGrid ID="GridTab" BorderColor="Black" BorderStyle="solid" Height="50px" runat="server" AutoGenerateColumns="false" DataKeyField="Doc_No" CellPadding="4">
                        <HeaderStyle CssClass="gGridColorHeader" BorderColor="Black" BorderStyle="solid"/>
                        <ItemStyle CssClass="gText" BorderColor="Black" BorderStyle="solid"/>
                        <Columns>
                        <asp:BoundColumn DataField="Doc_No" Visible="True" HeaderText="" >
                        <ItemStyle BorderColor="black" BorderStyle="solid" width="0px" />
                        </asp:BoundColumn>
                         <asp:TemplateColumn HeaderText="Document Description" >
                                    <ItemStyle BorderColor="black"/>
                            <ItemTemplate>
                                        <asp:LinkButton id="lnkImg" runat="server" forecolor="Blue" font-underline="false" Text='<%# Server.HtmlEncode(Convert.ToString(Container.DataItem("DOC_DESC"))) %>' CommandName="Select"></asp:LinkButton>
                                    </ItemTemplate>
                                </asp:TemplateColumn>
                                 <asp:BoundColumn DataField="VERSION" HeaderText="Version" >
                                    <ItemStyle BorderColor="black" BorderStyle="solid" />
                        </asp:BoundColumn>
                         <asp:BoundColumn DataField="Submission_Date" HeaderText="Submit Date" DataFormatString="  {0:dd-MMM-yyy HH:mm:ss tt}">
                                    <ItemStyle BorderColor="black"/>
                                </asp:BoundColumn>
                                
                                  <asp:TemplateColumn HeaderText="" >
                                    <ItemTemplate>
                                        <img alt='Click here to see document property' id='ImgDocProperty' runat='server' src='~/images/Note_2.gif'/>
                                    </ItemTemplate>
                                    <ItemStyle BorderColor="red" Width="4px" BorderStyle="outset"/>
                                </asp:TemplateColumn>
                                  <asp:TemplateColumn HeaderText="" >
                                    <ItemTemplate>
                                        <img alt='Click here to download Document' id='ImgDocReadButton' runat='server' src='~/images/book_Icon.gif'/>
                                    </ItemTemplate>
                                    <ItemStyle BorderColor="black" Width="3px" />
                                </asp:TemplateColumn>
                               
                        </Columns>
                    </asp:DataGrid>
                        
                        
                          </div> 
                       </td>
                     
                       <td>
                         <asp:Panel ID="PnlImage" Visible="False" runat="server">
                         <asp:ImageMap ID="ImageFromDB" runat="server" Height="140px" Width="200px" ImageAlign="Middle"></asp:ImageMap>
                         <asp:LinkButton ID="lblMsg" runat="server" ToolTip="Click here to download the image" Font-Underline="false" ForeColor="Blue" Text="Click here to download"></asp:LinkButton>    
                           <asp:ImageButton ID="ImgDownload" runat='server' AlternateText="Click here to download the image" ImageUrl="~/images/book_Icon.gif" onclick="ImageFromDB_Click" />
                        </asp:Panel>
                        <asp:Label ID="lblNoDocClass" Visible="false"  runat="server" Text="No document tagged with this table document class." ForeColor="Red" Font-Size="Small"></asp:Label>
                </td>
            </tr>
            
 </table>
