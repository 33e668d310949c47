<%@ Page Language="VB" AutoEventWireup="false" CodeBehind="lookup.aspx.vb" Inherits="DataGridDataEntry_lookup" EnableEventValidation="false" %>

<!DOCTYPE html PUBLIC "-//W3C//DTD XHTML 1.0 Transitional//EN" "http://www.w3.org/TR/xhtml1/DTD/xhtml1-transitional.dtd">

<html xmlns="http://www.w3.org/1999/xhtml" >
<head id="head" runat="server">
    <title>LookUp</title>
    <link rel="stylesheet" href="../includes/style.css" />
    <script type="text/javascript" src="../JavaScripts/Lanmetec.js"></script>
    <style type="text/css">
        .gDropDownList 
        {background-color: #9B95CA;
         color:#000099;
         font-size:8pt;
         padding-left:2px;
         text-align: left;
         width:100%;
        }
        .gButton 
        {background-color: #9B95CA;
         color:#000099;
         font-size:12pt;
         padding-left:2px;        
        }
    </style>
</head>
<body>
    <form id="form1" runat="server">
    <div  style="overflow:auto;width:250px;height:100px; vertical-align:middle;" >
   
    <br />&nbsp;&nbsp;&nbsp;<asp:DropDownList ID="drpLookup" runat="server" class="gDropDownList"></asp:DropDownList><br /> <br />
    &nbsp;&nbsp;&nbsp;<asp:Button ID="btnSave" runat="server" Text="Save" class="gButton" OnClientClick="SaveMe();" />
    <input type="hidden" id="hdnRowID" runat="server" />
    </div>
    </form>
</body>
</html>
