// Script of the New Child popup (Nodes/NewChildNode.aspx): the page's AjaxPro method AddNewChild adds the
// child and gives the position panels anew, which replace those of the node page that opened the popup.
function AjaxAddNewChild(parent) {
    var v = function (id) { return document.getElementById(id).value; };
    var r = Nodes_NewChildNode.AddNewChild(v('txtDescription'), v('drpNodeType'), v('drpOwner'), parent);
    if (r.error) { alert(r.error.Message); return; }
    var p = window.opener && window.opener.document.getElementById('ctl00_ContentPlaceHolder1_MainPanel');
    if (p) p.innerHTML = r.value;
    window.close();
}
