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
