// Site-wide scripts of the master pages (loaded through the navigation bar): the header's popups and
// buttons, showing and hiding the sections and grids of the pages, and the node position panels that
// call the page's AjaxPro methods.
var LanmetecRoot = (function () {
    var s = document.getElementsByTagName('script'), src = s[s.length - 1].src;
    return src.substring(0, src.lastIndexOf('JavaScripts/'));
})();
var MetaArray = [], TempArray = [];

function LanmetecPopup(page, name, width, height) {
    return window.open(LanmetecRoot + page, name, 'height=' + height + ',width=' + width + ',resizable=1,scrollbars=1');
}
function LanmetecValue(id) {
    var e = LanmetecControl(id);
    return e ? e.value : '';
}
// The element of a page control whose server id ends in id.
function LanmetecControl(id) {
    var e = document.getElementById(id), all = document.getElementsByTagName('*');
    for (var i = 0; !e && i < all.length; i++) if (all[i].id && all[i].id.slice(-id.length - 1) == '_' + id) e = all[i];
    return e;
}
function LanmetecShow(ids, show) {
    for (var i = 0; i < ids.length; i++) {
        var e = typeof ids[i] == 'string' ? document.getElementById(ids[i]) : ids[i];
        if (e) e.style.display = show ? '' : 'none';
    }
}

// Header
function BK_OOFSSCRIPT() { LanmetecPopup('OOFS_POPUP.aspx', 'OOFS', 400, 200); }
function MMUPDATER() { LanmetecPopup('Updater.aspx', 'MMUpdater', 600, 400); }
function MMRELNOTES() {
    LanmetecPopup('UpdateNotes.aspx', 'MMRelNotes', 600, 400);
    if (window.includes_header) includes_header.ReleaseNote(LanmetecValue('hdnVer'), LanmetecValue('hdnUserId'));
}
function PromptMyIvew() { return confirm('Store this page as your view?'); }
function LogIssue() {
    window.location.href = 'mailto:?subject=' + encodeURIComponent('Lanmetec issue') + '&body=' + encodeURIComponent(LanmetecValue('hdnVersion'));
    return false;
}
function OnLogout() { return true; }
function Even(box) { return true; }
function Closeit() { window.close(); }
function change_Text() { window.LanmetecChanged = true; }
function checkDownload(size) { return size > 0; }

// Sections (Alerts, Nodes, Data, Table, Metrics) and the grids in them
function MinimizeWindow() { LanmetecShow(arguments, false); }
function FullWindow() {
    var a = Array.prototype.slice.call(arguments), last = a.pop();
    LanmetecShow(a, false);
    LanmetecShow([last], true);
}
function AddMetaArray(clientId) { MetaArray.push(clientId); }
function AddTempArray(id) { TempArray.push(id); }
function LanmetecPanel(id) {
    for (var i = TempArray.length - 1; i >= 0; i--) if (TempArray[i] == id) return document.getElementById(MetaArray[i]);
    return document.getElementById(id);
}
function HideWindow(id) { LanmetecShow([LanmetecPanel(id)], false); }
function ShowWindow(id) { LanmetecShow([LanmetecPanel(id)], true); }
function Restore_Window() { window.location.href = LanmetecRoot + 'home.aspx'; }
var AddAlertMetaArray = AddMetaArray, AddAlertTempArray = AddTempArray;
var HideDocWindow = HideWindow, ShowDocWindow = ShowWindow, HideAlertWindow = HideWindow, ShowAlertWindow = ShowWindow;

// Node editors: the position panels (parents, siblings, children) that the page's AjaxPro method gives anew, the
// description needed to save, the image chosen shown.
function LanmetecAjax(method) {
    for (var k in window) {
        try { if (window[k] && window[k].url && typeof window[k][method] == 'function') return window[k]; } catch (e) { }
    }
    return null;
}
function LanmetecNodePanel(method, value) {
    var r = LanmetecAjax(method)[method](value);
    if (r.error) { alert(r.error.Message); return; }
    var p = LanmetecControl('MainPanel');
    if (p && r.value != null) p.innerHTML = r.value;
}
function AjaxParentControlChange(v) { LanmetecNodePanel('ParentControlChange', v); }
function AjaxParentControlDelete(v) { LanmetecNodePanel('ParentControlDelete', v); }
function AjaxChildControlChange(v) { LanmetecNodePanel('ChildControlChange', v); }
function AjaxChildControlDelete(v) { LanmetecNodePanel('ChildControlDelete', v); }
function AjaxSiblingControlChange(v) { LanmetecNodePanel('SiblingControlChange', v); }
function AjaxSiblingControlDelete(v) { LanmetecNodePanel('SiblingControlDelete', v); }
function validateSave() {
    var d = LanmetecControl('txtDescription');
    if (d && d.value.replace(/\s/g, '') == '') { alert('Enter a description.'); return false; }
    return true;
}
function LoadImage() {
    var f = LanmetecControl('FileUpd'), img = LanmetecControl('imgNode');
    if (f && img && f.files && f.files.length) img.src = URL.createObjectURL(f.files[0]);
}

// Document grids (Controls/Documents, Nodal Display/Documents): a tick marks or unmarks its document (the row's
// link names it, RefNo=) in the control's checked list; the bulk update keeps that list (UpdateStatus not "N").
function CheckedChangedRow(box) {
    var tr = box.parentNode, a, m;
    while (tr.tagName != 'TR') tr = tr.parentNode;
    a = tr.getElementsByTagName('a');
    for (var i = 0; !m && i < a.length; i++) m = /RefNo=(\d+)/.exec(a[i].href);
    var r = LanmetecAjax('AddDeleteDocNoOnCheckedChanged').AddDeleteDocNoOnCheckedChanged(m[1], LanmetecValue('drpDocumentAccess'));
    if (r.error) alert(r.error.Message);
}
function CheckSelectedItem() {
    var all = document.getElementsByTagName('input');
    for (var i = 0; i < all.length; i++) if (/(^|_)UpdateStatus$/.test(all[i].id)) all[i].value = 'Y';
    return true;
}

// Datasheet (Table/Editdatasheet.aspx): a cell left is checked by the page (Column_Validation: an error, or the
// value in the column's format); a cell that formulas use recalculates the row (RowCalulation).
function LanmetecQuery(name) {
    var m = new RegExp('[?&]' + name + '=([^&]*)', 'i').exec(window.location.search);
    return m ? decodeURIComponent(m[1]) : '';
}
function txtValid(col, box) {
    if (!LanmetecAjax('Column_Validation')) return;
    var r = LanmetecAjax('Column_Validation').Column_Validation(LanmetecQuery('TableNo'), col, box.value);
    if (r.error) alert(r.error.Message);
    else if (r.value.indexOf('Error:') == 0) alert(r.value);
    else if (r.value != '') box.value = r.value;
}
function RowCalculation(col, value) {
    var r = LanmetecAjax('RowCalulation').RowCalulation(LanmetecQuery('TableNo'), LanmetecQuery('ID'), LanmetecQuery('TimePeriod'), col, value);
    if (r.error) alert(r.error.Message);
}
// A sub-grid cell changed (its id: table|row id|time period|column|node): the page keeps it until the sheet is saved.
function SaveGridData(box) {
    var p = box.id.split('|'), r = LanmetecAjax('StoreSubGrid').StoreSubGrid(p[0], p[1], p[2], p[3], box.value, p[4]);
    if (r.error) alert(r.error.Message);
}

// Review comments grid (Document/DocumentRejectionApproval.aspx): a row's change or deletion goes to the page's
// shared table (UpdateShareTableForValueChange, DeleteValueTempTable), which gives the grid anew.
function LanmetecRow(c) {
    var tr = c, row = {}, all;
    while (tr.tagName != 'TR') tr = tr.parentNode;
    all = tr.getElementsByTagName('*');
    for (var i = 0; i < all.length; i++) if (all[i].id) row[all[i].id.split('_').pop()] = all[i];
    return row;
}
function LanmetecReviewGrid(r) {
    if (r.error) { alert(r.error.Message); return; }
    LanmetecControl('MMDocRejectionApprovGrd').outerHTML = r.value;
}
function SaveToShareTable(c) {
    var page = LanmetecAjax('UpdateShareTableForValueChange'), row = LanmetecRow(c);
    if (!page) return;
    LanmetecReviewGrid(page.UpdateShareTableForValueChange(row.txtCommentNo.value, row.txtPageTaskSection.value, row.drpType.value,
        row.txtReviewComment.value, row.drpStatus.value, row.txtAcceptRejectNotes.value, LanmetecValue('hdnGridModeType')));
}
function DeleteReviewCommentRow(c) {
    if (c.checked == null) c = c.getElementsByTagName('input')[0];
    if (!c.checked || !confirm('Delete this comment?')) { c.checked = false; return; }
    LanmetecReviewGrid(LanmetecAjax('DeleteValueTempTable').DeleteValueTempTable(LanmetecRow(c).txtCommentNo.value,
        LanmetecQuery('DOC_NO'), '', LanmetecQuery('Version'), LanmetecValue('hdnGridModeType')));
}

// A node's alerts: the watch button opens the watch page in a popup instead of posting back.
function OpenNewWindow(page) { LanmetecPopup(page, 'MMWatch', 600, 400); return false; }
// A datasheet cell left takes back the colour its focus changed.
function OnMouseOutStyle(box) { box.style.background = '#ffffff'; }

// -- data entry, data sheets and summaries
// -- end data entry

// -- documents and reviews
// -- end documents

// -- table definitions and layouts
// -- end table definitions

// -- searches, audit, links and graphs
// Searches: the text is needed; Enter runs the page's own search button; a date is dd/mm/yyyy and goes to its hidden field.
function LanmetecSearchText(id) {
    if (LanmetecValue(id).replace(/\s/g, '') != '') return true;
    alert('Enter the text to search for.');
    return false;
}
function ValidSearchString() { return LanmetecSearchText('txtSearchString'); }
function ValidData() { return LanmetecSearchText('txtSearchText'); }
function OnKeyEnter(box) {
    if (window.event.keyCode != 13) return;
    window.event.preventDefault();
    document.getElementById(box.id.replace(/txtSearchString$/, 'btnSearch')).click();
}
function KeyCheck(code) {
    if (code != 13) return;
    window.event.preventDefault();
    document.getElementById('btnSearch').click();
}
function checkTable() { if (LanmetecControl('chkTablesData').checked) LanmetecControl('chkTables').checked = true; }
function checkTableData() { if (!LanmetecControl('chkTables').checked) LanmetecControl('chkTablesData').checked = false; }
function showDates(id) {
    var h = LanmetecControl(id.split('_').pop().replace(/^txt/, 'hdn'));
    if (h) h.value = document.getElementById(id).value;
}
function CheckDate(box) {
    var m = /^(\d{1,2})\/(\d{1,2})\/(\d{4})$/.exec(box.value), d = m && new Date(m[3], m[2] - 1, m[1]);
    if (box.value == '' || (d && d.getDate() == m[1] && d.getMonth() == m[2] - 1)) return true;
    alert('Enter the date as dd/mm/yyyy.');
    box.value = '';
    showDates(box.id);
    return false;
}

// Audit enquiry: the export can also purge the events found (the page keeps the enquiry's terms).
function Purge1() {
    if (!confirm('Purge the audit events found from the audit trail?')) return;
    var r = LanmetecAjax('DEL_MMAUDIT').DEL_MMAUDIT();
    alert(r.error ? r.error.Message : r.value);
}
// -- end searches
