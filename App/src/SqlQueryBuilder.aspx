<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="SqlQueryBuilder.aspx.vb" Inherits="SqlQueryBuilder" EnableEventValidation="false" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" >
<head id="Head1" runat="server">
    <title>Lanmetec-SqlQueryBuilder</title>
<link type="text/css" href="../includes/style.css" rel="Stylesheet"/>
<script language="JavaScript" src="../JavaScripts/Ajax_DataSheetDataEntry.js" type ="text/javascript"></script>
    </head>
<body MS_POSITIONING="GridLayout" style="BACKGROUND-IMAGE: url(../Images/USA_PS_Logo812x89.gif); BACKGROUND-REPEAT: no-repeat;
	/	BACKGROUND-COLOR: #eeeeee">
<Form id="Form1" method="post" runat="server" EnableViewState = "false">


<!-- ********************************************************************************************************* -->
<!-- *********************************** SQL Query Builder ******************************************* -->
<input style="z-index: 103; left: 230px; width: 500px; position: absolute; TOP: 6px; height: 23px" 
    type="text" size="47" value="" id="eConnectionString" disabled runat="server">

			<!-- Query Builder Region -->
			<textarea style="z-index:107;left:3px;width:760px;position:absolute;top:376px;height:117px" 
                rows="7" cols="92" id="sql" name="sql" onblur="OnSQLBlur()" runat="server">
				</textarea>
			<!-- End of Query Builder Region -->

<!-- *********************************** End of SQL Query Builder ************************************ -->
			
</Form>

</body>
</html>
