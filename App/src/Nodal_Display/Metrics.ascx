<%@ Control Language="VB" AutoEventWireup="false" CodeFile="Code/Metrics.vb" Inherits="ASP.nodal_display_metrics_ascx" %>
<script language="JavaScript" type="text/javascript">

</script>

Document Access:
<asp:DropDownList ID="drpDocumentAccess" CssClass="gDropDownList" AutoPostBack=true runat="server">
</asp:DropDownList>
<div id=MMDIV runat="server" style="width:280px;height:550px;position:relative;overflow:auto">
</div>    
                            <input type=hidden id=hdnDivList runat="server">  
                                    <input type="hidden" id="hdnFileList" runat="server">
                                    <input type="hidden" id="hdnNodeID" runat="server">
