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
// The out-of-office popup (OOFS_POPUP.aspx): Clear ends the user's out of office (UPDATE_OOFS).
function ClearOutOfOffice() {
    var r = LanmetecAjax('UPDATE_OOFS').UPDATE_OOFS('');
    if (r.error) alert(r.error.Message);
    else window.close();
}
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
// A Cancel button goes to the page it names, without posting back.
function OnCancelBtn(page) { window.location.href = page; return false; }
function Even(box) { return true; }
function Closeit() { } // closes the date picker; displayCalendar asks with a prompt, so nothing stays open
function change_Text() { window.LanmetecChanged = true; }
function checkDownload(size) { return size > 0; }
// A page of the site (its path under the root) in a popup (Test.aspx's View Document, which its markup comments out).
function poptastic(url) { LanmetecPopup(url, 'poptastic', 600, 400); }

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
// The alert and document grids' panels register and minimise/restore as the other grids' do.
function AddAlertMetaArray(clientId) { AddMetaArray(clientId); }
function AddAlertTempArray(id) { AddTempArray(id); }
function HideAlertWindow(id) { HideWindow(id); }
function ShowAlertWindow(id) { ShowWindow(id); }
function HideDocWindow(id) { HideWindow(id); }
function ShowDocWindow(id) { ShowWindow(id); }
// The check-out image of a node's documents posts back itself: the page finds its row by the image's unique id.
function GetUniq(img) { return true; }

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
// A Del button (its name: ...NodeButton<n>) hands on the node number of its row's hidden field (...NodeHidden<n>).
function LanmetecNodeNum(name) { return document.getElementsByName(name.replace(/NodeButton([^$]*)$/, 'NodeHidden$1'))[0].value; }
function AjaxParentControlChange(v) { LanmetecNodePanel('ParentControlChange', v); }
function AjaxParentControlDelete(v) { LanmetecNodePanel('ParentControlDelete', LanmetecNodeNum(v)); }
function AjaxChildControlChange(v) { LanmetecNodePanel('ChildControlChange', v); }
function AjaxChildControlDelete(v) { LanmetecNodePanel('ChildControlDelete', LanmetecNodeNum(v)); }
function AjaxSiblingControlChange(v) { LanmetecNodePanel('SiblingControlChange', v); }
function AjaxSiblingControlDelete(v) { LanmetecNodePanel('SiblingControlDelete', LanmetecNodeNum(v)); }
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
    var r = LanmetecAjax('Column_Validation').Column_Validation(LanmetecValue('hdnTableNo'), col, box.value);
    if (r.error) alert(r.error.Message);
    else if (/^error:/i.test(r.value)) alert(r.value);
    else if (r.value != '') box.value = r.value;
}
// The new row's datasheet (Table/TestforDatasheet.aspx) keeps its row in the page (MakeEditPage), which gives the
// calculated cells (COLUMN#value joined by ##).
function RowCalculation(col, value) {
    var page = LanmetecAjax('RowCalulation'), r;
    if (page) r = page.RowCalulation(LanmetecQuery('TableNo'), LanmetecQuery('ID'), LanmetecQuery('TimePeriod'), col, value);
    else r = LanmetecAjax('MakeEditPage').MakeEditPage(LanmetecValue('hdnTableNo'), '', '', LanmetecValue('DrpDataNode'), LanmetecValue('hdnAssignUserId'), col, value);
    if (r.error) alert(r.error.Message);
    else if (!page && r.value) r.value.split('##').forEach(function (c) { c = c.split('#'); document.getElementById(c[0]).value = c[1]; });
}
// A sub-grid cell changed (its id: table|row id|time period|column|node): the page keeps it until the sheet is saved.
function SaveGridData(box) {
    var p = box.id.split('|'), r = LanmetecAjax('StoreSubGrid').StoreSubGrid(p[0], p[1], p[2], p[3], box.value, p[4]);
    if (r.error) alert(r.error.Message);
}
// A datasheet cell whose value differs from the one the page came with.
function LanmetecEdited(e) {
    if (e.type == 'checkbox') return e.checked != e.defaultChecked;
    if (e.tagName != 'SELECT') return e.value != e.defaultValue;
    for (var i = e.options.length - 1; i > 0 && !e.options[i].defaultSelected; i--);
    return e.selectedIndex != i;
}
// Save Data: the cells changed (ids are column names) go to the page's SaveDataSheet, which stores the row (with the
// sub-grid cells the page keeps) and is reloaded; the new row's datasheet also sends its empty cells, stores a row of the
// node chosen and goes to the summary.
function SaveAllData() {
    var all = LanmetecControl('controldiv').getElementsByTagName('*'), arr = [], page = LanmetecAjax('SaveDataSheet'), edit = LanmetecControl('hdnid'), e, r;
    if (LanmetecValue('hdnProtected')) { alert(LanmetecValue('hdnProtected')); return false; }
    for (var i = 0; i < all.length; i++) {
        e = all[i];
        if (/^(INPUT|SELECT|TEXTAREA)$/.test(e.tagName) && /^\w+$/.test(e.id) && (LanmetecEdited(e) || !edit && e.value == '')) arr.push([e.id, e.type == 'checkbox' ? (e.checked ? 'Y' : 'N') : e.value]);
    }
    r = edit ? page.SaveDataSheet(LanmetecValue('hdnTableNo'), edit.value, LanmetecValue('hdntimeperiod'), arr) : page.SaveDataSheet(LanmetecValue('hdnTableNo'), LanmetecValue('DrpDataNode'), arr);
    if (r.error) alert(r.error.Message);
    else if (edit) window.location.href = window.location.href;
    else window.location.href = LanmetecRoot + 'DataGridDataEntry/DataSummary.aspx?TabNo=' + LanmetecValue('hdnTableNo');
    return false;
}

// Review comments grid (Document/DocumentRejectionApproval.aspx): a row's change or deletion goes to the page's
// shared table (UpdateShareTableForValueChange, DeleteValueTempTable), which gives the grid anew.
// The controls of the grid row holding c, by their server id (a client id may end in the row's index, _0).
function LanmetecRow(c) {
    var tr = c, row = {}, all;
    while (tr.tagName != 'TR') tr = tr.parentNode;
    all = tr.getElementsByTagName('*');
    for (var i = 0; i < all.length; i++) if (all[i].id) row[all[i].id.replace(/_\d+$/, '').split('_').pop()] = all[i];
    return row;
}
function LanmetecReviewGrid(r) {
    if (r.error) { alert(r.error.Message); return; }
    LanmetecControl('MMDocRejectionApprovGrd').innerHTML = r.value;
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

// A datasheet cell left takes back the colour its focus changed.
function OnMouseOutStyle(box) { box.style.background = '#ffffff'; }

// -- data entry, data sheets and summaries
// Time period box of the data entry, summary and test pages (its kind in hdnTimePeriod): a valid change reloads the grid.
var LanmetecPeriods = { Y: /^\d{4}$/, M: /^(0[1-9]|1[0-2])-\d{4}$/, Q: /^Q[1-4]-\d{4}$/, W: /^(0[1-9]|[1-4]\d|5[0-3])-\d{4}$/ };
function LanmetecStepPeriod(n) {
    var box = LanmetecControl('txtTimePeriod'), tp = LanmetecValue('hdnTimePeriod'), p = box.value.split('-'), y = +p.pop(), max = { M: 12, Q: 4, W: 53 }[tp], k;
    if (!LanmetecPeriods[tp] || !LanmetecPeriods[tp].test(box.value)) return;
    if (max) { k = +p[0].replace('Q', '') + n; if (k < 1) { k = max; y--; } else if (k > max) { k = 1; y++; } }
    box.value = max ? (tp == 'Q' ? 'Q' + k : (k < 10 ? '0' : '') + k) + '-' + y : y + n;
    ValidTimePeriod();
}
// A datasheet's or filter's visit days (the box after the < button) step by one.
function LanmetecStepDays(b, n) {
    var box = b.nextElementSibling;
    if (window.event) window.event.preventDefault();
    box.value = Math.min(999, Math.max(0, (parseInt(box.value, 10) || 0) + n));
}
function LanmetecStep(n) {
    if (LanmetecControl('txtTimePeriod')) LanmetecStepPeriod(n); else LanmetecStepDays(document.getElementById('btnless'), n);
}
function AddValue() { LanmetecStep(1); }
function SubstractValue() { LanmetecStep(-1); }
function AddValue1() { var b = document.getElementsByName('btnless'); LanmetecStepDays(b[b.length - 1], 1); }
function SubstractValue1() { var b = document.getElementsByName('btnless'); LanmetecStepDays(b[b.length - 1], -1); }
function ValidateVisitdays(box) {
    if (!/^\d{1,3}$/.test(box.value)) { alert('Enter the visit days as a whole number.'); box.value = box.defaultValue; }
}
function KeepOrg() { LanmetecControl('hdnOrgTP').value = LanmetecValue('txtTimePeriod'); }
function checkEnterKey() {
    var e = window.event;
    if (e && e.keyCode == 13) { e.preventDefault(); e.target.blur(); }
}
function ValidTimePeriod() {
    var box = LanmetecControl('txtTimePeriod'), org = LanmetecControl('hdnOrgTP'), re = LanmetecPeriods[LanmetecValue('hdnTimePeriod')];
    if (re && !re.test(box.value)) { alert('Enter a valid time period.'); if (org) box.value = org.value; return false; }
    if (org) org.value = box.value;
    if (LanmetecAjax('Grid_Reload')) ReloadGrid(); else if (LanmetecAjax('Ajax_OnFilter')) OnFilter();
    return true;
}
// The date of a datasheet or filter date box, asked in the column's format.
function displayCalendar(field, format) {
    var v = prompt('Date (' + format + ')', field.value);
    if (v == null) return;
    field.value = v;
    if (field.onchange) field.onchange();
    field.focus();
}

// Data grids (DataGridDataEntry, DataSummary, test pages): the page keeps the grid in hdnXmlString, joined by [##]: the
// rows XML (cell 0 the tick column), the column labels, widths, alignments, edit types and field types, then on the entry
// page the mandatory list and each cell's edit message (#). Shown as a plain table in gridbox (made after the page list
// or the hidden field where the page has none): a tick box, a box for each cell the user may edit, else the cell's text
// (its own HTML where it is CDATA).
function doOnLoad() {
    var hdn = LanmetecControl('hdnXmlString'), p = hdn.value.split('[##]'), labels = (p[1] || '').split(','), types = (p[4] || '').split(','),
        fields = (p[5] || '').split(','), msgs = (p[7] || '').split('#'), box = document.getElementById('gridbox'), t = document.createElement('table'),
        rows = new DOMParser().parseFromString(p[0] || '<rows/>', 'text/xml').getElementsByTagName('row'), tr = t.insertRow(), cells, td, e;
    if (!box) { e = LanmetecControl('divPageList') || hdn; box = e.parentNode.insertBefore(document.createElement('div'), e.nextSibling); box.id = 'gridbox'; }
    t.border = 1;
    for (var j = 0; j < labels.length; j++) tr.insertCell().textContent = labels[j];
    for (var i = 0; i < rows.length; i++) {
        tr = t.insertRow();
        for (j = 0, cells = rows[i].getElementsByTagName('cell'); j < labels.length && j < cells.length; j++) {
            td = tr.insertCell(); e = document.createElement('input');
            if (types[j] == 'ch') e.type = 'checkbox';
            else if (!types[j] || types[j] == 'ro' || msgs[i * (labels.length - 1) + j]) {
                td[cells[j].firstChild && cells[j].firstChild.nodeType == 4 ? 'innerHTML' : 'textContent'] = cells[j].textContent;
                continue;
            } else { e.defaultValue = cells[j].textContent; e.onchange = LanmetecCellChange; if (fields[j] == 'lookup') e.onclick = LanmetecLookup; }
            td.appendChild(e);
        }
    }
    if (LanmetecAjax('Ajax_OpenDataSheetPanel')) t.onclick = LanmetecOpenDataSheet;
    box.innerHTML = '';
    box.appendChild(t);
}
// The grid's rows XML anew (a reload, filter or page), shown.
function LanmetecGridXml(xml) {
    var e = LanmetecControl('hdnXmlString'), v = e.value.split('[##]');
    v[0] = xml; e.value = v.join('[##]');
    doOnLoad();
}
// A grid row's cells after its tick, as the user typed them.
function LanmetecRowCells(tr) {
    for (var j = 1, v = [], e; j < tr.cells.length; j++) { e = tr.cells[j].getElementsByTagName('input')[0]; v.push(e ? e.value : tr.cells[j].textContent); }
    return v;
}
// The row numbers (1 up) of the ticked rows.
function LanmetecTicked() {
    for (var i = 1, rows = document.getElementById('gridbox').firstChild.rows, ids = []; i < rows.length; i++) if (rows[i].cells[0].firstChild.checked) ids.push(i);
    return ids.join(',');
}
// Delete: the ticked rows (on the summary, of its page) through the page's Ajax_OnDelete, then the grid anew.
function OnDelete() {
    var ids = LanmetecTicked(), s = LanmetecAjax('Ajax_OnFilter'), r;
    if (!ids) return;
    r = s ? s.Ajax_OnDelete(ids, LanmetecValue('hdnCurPage'), LanmetecValue('hdnPageSize'), LanmetecValue('hdnTableNo'))
        : LanmetecAjax('Ajax_OnDelete').Ajax_OnDelete(ids, LanmetecValue('hdnTableNo'));
    if (r.error) alert(r.error.Message); else if (s) OnFilter(); else ReloadGrid();
}

// Data entry grid (DataGridDataEntry.aspx): Grid_Reload and Addrow give the grid anew; its cells, tick column left out,
// go to Addrow and SaveData joined by |.
function LanmetecGridCells() {
    for (var i = 1, rows = document.getElementById('gridbox').firstChild.rows, c = []; i < rows.length; i++) c = c.concat(LanmetecRowCells(rows[i]));
    return c.join('|');
}
function LanmetecGridResult(r) {
    if (r.error) alert(r.error.Message);
    else if (r.value == 'c0') alert('The table has no columns.');
    else { LanmetecControl('hdnXmlString').value = r.value; doOnLoad(); }
}
function ReloadGrid() {
    LanmetecGridResult(LanmetecAjax('Grid_Reload').Grid_Reload(LanmetecValue('txtTimePeriod'), LanmetecValue('drpDataNode') || 0, LanmetecValue('hdnTableNo'),
        0, LanmetecValue('hdnIntEditType'), LanmetecValue('hdnIntOwnedBY')));
}
function Addrow() {
    LanmetecGridResult(LanmetecAjax('Addrow').Addrow(LanmetecValue('hdnTableNo'), LanmetecValue('hdnIntEditType'), LanmetecValue('hdnIntOwnedBY'),
        LanmetecValue('hdnNodeNo'), LanmetecValue('hdnXmlString').split('[##]')[8] || 0, LanmetecGridCells() || null));
    return false;
}
function OnSave() {
    var p = LanmetecValue('hdnXmlString').split('[##]'), r = LanmetecAjax('SaveData').SaveData(LanmetecGridCells(), LanmetecValue('hdnTableNo'),
        LanmetecValue('drpDataNode') || LanmetecValue('hdnNodeNo'), LanmetecValue('hdnFormatList'), p[4], p[6], p[5], LanmetecValue('hdnTimePeriod'));
    if (r.error) alert(r.error.Message); else if (r.value) alert(r.value.replace(/<br>/g, '\n')); else ReloadGrid();
    return false;
}
function OnDownLoad() { window.location.href = LanmetecRoot + 'DataGridDataEntry/DownLoadData.aspx?TabNo=' + LanmetecValue('hdnTableNo'); }
// A cell changed: the page computes the row's calculated cells from its cells (MakeEditPage: column#value##...).
function LanmetecCellChange() {
    var tr = this.parentNode.parentNode, cols = LanmetecValue('hdnColumnList').split(','), r = LanmetecAjax('MakeEditPage').MakeEditPage(LanmetecValue('hdnTableNo'),
        '', '', LanmetecValue('hdnNodeNo'), LanmetecValue('hdnUid'), cols[this.parentNode.cellIndex - 1], this.value, '|' + LanmetecRowCells(tr).join('|'), ',' + cols);
    if (r.error) { alert(r.error.Message); return; }
    for (var i = 0, a = r.value ? r.value.split('##') : []; i < a.length; i++) tr.cells[cols.indexOf(a[i].split('#')[0]) + 1].textContent = a[i].split('#')[1];
}
// A lookup cell (its column has a valid table): the lookup popup lists the valid table's values; ajax_TPNID gives its
// arguments (table#period#id#row#cell#valid column#display#valid table#value).
function LanmetecLookup() {
    var td = this.parentNode, d = td.cellIndex - 1, r = LanmetecAjax('ajax_TPNID').ajax_TPNID(LanmetecValue('hdnTableNo'), td.parentNode.rowIndex, td.cellIndex,
        LanmetecValue('hdnValidColumnList').split(',')[d], LanmetecValue('hdnVDisplayList').split('#')[d], LanmetecValue('hdnVTableNoList').split(',')[d], this.value), a;
    if (r.error) { alert(r.error.Message); return; }
    a = r.value.split('#');
    LanmetecPopup('DataGridDataEntry/lookup.aspx?tabNo=' + a[0] + '&TP=' + a[1] + '&ID=' + encodeURIComponent(a[2]) + '&RowID=' + a[3] + '&CellID=' + a[4] +
        '&ValidColumn=' + a[5] + '&VDisplay=' + a[6] + '&VTableNo=' + a[7] + '&OriginalVal=' + encodeURIComponent(a[8]), 'MMLookup', 300, 150);
}
// Lookup popup (DataGridDataEntry/lookup.aspx): Save puts the value picked in the grid cell that opened it (hdnRowID: row#cell after the tick).
function SaveMe() {
    var rc = LanmetecValue('hdnRowID').split('#');
    window.opener.document.getElementById('gridbox').firstChild.rows[rc[0]].cells[+rc[1] + 1].firstChild.value = LanmetecValue('drpLookup');
    window.close();
}

// Data summary (DataSummary.aspx): the filter's boxes (ids are column names) select the rows the page keeps for its
// pages and download; the rows XML goes in hdnXmlString, the page list in divPageList.
function OnFilter() {
    var all = LanmetecControl('divFilter').getElementsByTagName('*'), f = [], v = [], e, a, r;
    for (var i = 0; i < all.length; i++) {
        e = all[i];
        if (!/^(INPUT|SELECT)$/.test(e.tagName) || !e.id || /button|hidden|image|submit/.test(e.type)) continue;
        f.push(e.id);
        v.push(e.type == 'checkbox' ? (e.checked ? 'Y' : '') : e.value);
    }
    r = LanmetecAjax('Ajax_OnFilter').Ajax_OnFilter(LanmetecValue('hdnTableNo'), LanmetecValue('hdnColumnList'), LanmetecValue('txtTimePeriod'), 0, '0',
        f.join(';'), v.join(';'), LanmetecValue('hdnPageSize'), LanmetecValue('hdnFieldTypeList'), LanmetecValue('hndNodeNoList'), LanmetecValue('hdnFormatList'));
    if (r.error) { alert(r.error.Message); return false; }
    a = r.value.split('[##]');
    LanmetecGridXml(a[0]);
    LanmetecControl('hdnTotPage').value = a[1]; LanmetecControl('hdnLastPageSize').value = a[2]; LanmetecControl('hdnCurPage').value = 1;
    LanmetecControl('divPageList').innerHTML = a[3] || '';
    return false;
}
function ShowAll() {
    var all = LanmetecControl('divFilter').getElementsByTagName('*');
    for (var i = 0; i < all.length; i++) if (all[i].type == 'checkbox') all[i].checked = false; else if (/^(text|select-one)$/.test(all[i].type)) all[i].value = '';
    return OnFilter();
}
// Page links (F first, P previous, N next, L last, or a page number): the page gives that page's links and rows.
function PageChange(n) {
    var cur = +LanmetecValue('hdnCurPage'), tot = LanmetecValue('hdnTotPage'), r, a;
    n = { F: 1, P: cur - 1, N: cur + 1, L: tot }[n] || n;
    r = LanmetecAjax('Ajax_PageChange').Ajax_PageChange(n, tot, LanmetecValue('hdnFieldTypeList'), LanmetecValue('hdnPageSize'), LanmetecValue('hdnTableNo'));
    if (r.error) { alert(r.error.Message); return; }
    a = r.value.split('[##]');
    LanmetecControl('divPageList').innerHTML = a[0];
    LanmetecControl('hdnCurPage').value = n;
    LanmetecGridXml(a[1]);
}
// A row's document links (its place in the whole list gives table[#]period[#]id[#]node): add a document to the row (A),
// open its one document (S) or list its documents (M) in a popup.
function TrapLinkedDocClick(kind) {
    var tr = window.event.target.closest('#gridbox > table > tbody > tr'), m = { A: 'Ajax_OpenDefineDocumentData', S: 'Ajax_OpenDataDocBlobContent', M: 'Ajax_OpenDataDocTab' }[kind],
        r = LanmetecAjax(m)[m](LanmetecValue('hdnTableNo'), (LanmetecValue('hdnCurPage') - 1) * LanmetecValue('hdnPageSize') + tr.rowIndex - 1), a;
    window.event.preventDefault();
    if (r.error) { alert(r.error.Message); return; }
    a = r.value.split('[#]');
    if (kind == 'A') window.location.href = LanmetecRoot + 'Document/DefineDataDocument.aspx?TABNO=' + a[0] + '&TP=' + a[1] + '&ID=' + encodeURIComponent(a[2]);
    else LanmetecPopup(kind == 'S' ? 'Document/OpenDataDocBlobContent.aspx?TABNO=' + a[0] + '&TP=' + a[1] + '&ID=' + encodeURIComponent(a[2])
        : 'Document/DataDocTab.aspx?TableNo=' + a[0] + '&TimePeriod=' + a[1] + '&ID=' + encodeURIComponent(a[2]), 'MMDataDoc', 600, 400);
}
// A summary row's text cell clicked: its datasheet (its place in the whole list gives table[#]period[#]id[#]node).
function LanmetecOpenDataSheet(e) {
    var td = e.target, r, a;
    if (td.tagName != 'TD' || td.parentNode.parentNode.parentNode != this || td.children.length || !td.parentNode.rowIndex) return;
    r = LanmetecAjax('Ajax_OpenDataSheetPanel').Ajax_OpenDataSheetPanel(LanmetecValue('hdnTableNo'),
        (LanmetecValue('hdnCurPage') - 1) * LanmetecValue('hdnPageSize') + td.parentNode.rowIndex - 1);
    if (r.error) { alert(r.error.Message); return; }
    a = r.value.split('[#]');
    window.location.href = LanmetecRoot + 'Table/Editdatasheet.aspx?TableNo=' + a[0] + '&NodeNo=' + a[3] + '&TimePeriod=' + a[1] + '&ID=' + encodeURIComponent(a[2]);
}
// A new row: the datasheet that makes one from the table number.
function OpenNewTable() { window.location.href = LanmetecRoot + 'Table/TestforDatasheet.aspx?TableNo=' + LanmetecValue('hdnTableNo'); }

// Row documents (DataDocTabStrip, EditSheetDataDocTab): the clicked grid row (else row n) gives the document number.
function LanmetecDocNo(n) {
    var tr = window.event && window.event.target;
    while (tr && tr.tagName != 'TR') tr = tr.parentNode;
    return (tr || LanmetecControl('GridTab').rows[n]).cells[0].textContent.replace(/\s/g, '');
}
function openReadWindow(n) { LanmetecPopup('Document/DocumentTempalteDownload.aspx?DOCDATA=Y&DOC_NO=' + LanmetecDocNo(n), 'MMDocRead', 600, 400); }
function closeme(n) {
    var w = window.opener || window;
    w.location.href = LanmetecRoot + 'Document/DocumentProperties.aspx?RefNo=' + LanmetecDocNo(n);
    if (w != window) window.close();
}
function confirmation(n) { if (confirm('Open the properties of this document?')) closeme(n); }
// Adding a document from the datasheet: its entries are compared with the stored row first.
function CheckDataChangeInEditDataSheet() {
    var all = (LanmetecControl('controldiv') || document).getElementsByTagName('*'), arr = [], e, r;
    for (var i = 0; i < all.length; i++) {
        e = all[i];
        if (!/^(INPUT|SELECT|TEXTAREA)$/.test(e.tagName) || !/^\w+$/.test(e.id) || /button|hidden|image|submit/.test(e.type)) continue;
        if (/VALUE/i.test(e.id) && (e.value == '' || isNaN(e.value))) continue;
        arr.push([e.id, e.type == 'checkbox' ? (e.checked ? 'Y' : 'N') : e.value]);
    }
    r = LanmetecAjax('CheckDataChangeinDataSheet').CheckDataChangeinDataSheet(LanmetecValue('hdnTableNo'), LanmetecValue('hdntimeperiod'), LanmetecValue('hdnid'), arr);
    if (r.error) { alert(r.error.Message); return false; }
    if (r.value != 'Changed') return true;
    LanmetecControl('hdnDataChangedInDataSheet').value = 'Y';
    return confirm('The data sheet has changes that are not saved. Add the document anyway?');
}

// Calculation popup (Table/Calculation.aspx): items go into the expression at the cursor; Save hands it to the
// column definition page that opened it.
function insertAtCursor(id, text) {
    var a = document.getElementById(id), s = a.selectionStart, e = a.selectionEnd;
    a.value = a.value.substring(0, s) + text + a.value.substring(e);
    a.selectionStart = a.selectionEnd = s + text.length;
}
function TrasferObjects() {
    var c = window.opener && window.opener.LanmetecControl && window.opener.LanmetecControl('drpCalculation');
    if (c) c.value = document.getElementById('CalcArea').value;
    window.close();
}
// -- end data entry

// -- documents and reviews
// Reviewer list (Document/DocumentReviewApproval.aspx): each change goes to the page's shared table through its
// AjaxPro method, which gives the grid anew ("" when the reviewer is listed already).
function LanmetecReviewers(r) {
    if (r.error) alert(r.error.Message);
    else if (r.value) LanmetecControl('MMDocRvwApprovGrd').innerHTML = r.value;
}
// The tick box a grid check box's script was put on (its wrapper or the box itself).
function LanmetecBox(c) { return c.checked == null ? c.getElementsByTagName('input')[0] : c; }
// A user's [active Yes/No, forward user id, forward name]; a forward of an absent user is told.
function LanmetecUserStatus(code) {
    var r = LanmetecAjax('GetUserStatus').GetUserStatus(code), s;
    if (r.error) { alert(r.error.Message); return ['', '', '']; }
    s = r.value.split('##');
    if (s[1]) alert('This user is out of office: the work is forwarded to ' + s[2] + '.');
    return s;
}
function SelectStatusForGrid(id) {
    var c = document.getElementById(id);
    LanmetecRow(c).txtUserActive.value = LanmetecUserStatus(c.value)[0];
}
// A row's reviewer changed: the one first shown gives way to the one chosen.
function CheckUserCode(c) {
    var row = LanmetecRow(c), old = c.options[0].value;
    for (var i = 0; i < c.options.length; i++) if (c.options[i].defaultSelected) old = c.options[i].value;
    if (old != c.value) LanmetecReviewers(LanmetecAjax('UpdateGrdItemForReviewerCode').UpdateGrdItemForReviewerCode(old, c.value,
        c.options[c.selectedIndex].text, row.chkReview.checked, row.chkApprove.checked));
}
function LanmetecReviewFor(c, what) {
    c = LanmetecBox(c);
    LanmetecReviewers(LanmetecAjax('UpdateForReviewApprove').UpdateForReviewApprove(LanmetecRow(c).ddlUserCode.value, c.checked, what));
}
function UpdateApproveCol(c) { LanmetecReviewFor(c, 'A'); }
function UpdateReviewCol(c) { LanmetecReviewFor(c, 'R'); }
// The box's state is read when it is clicked.
function SaveReviewCol(c) { return true; }
function DeleteUserCode(c) {
    c = LanmetecBox(c);
    if (c.checked && confirm('Remove this reviewer?')) LanmetecReviewers(LanmetecAjax('DeleteValueTempTable').DeleteValueTempTable(LanmetecRow(c).ddlUserCode.value));
    else c.checked = false;
}
// The new reviewer row: its name and status shown, a reviewer listed already refused, then the row joins the grid.
function SelectStatusForNewRow(id) {
    var c = document.getElementById(id), none = c.value == '-1';
    LanmetecControl('txtNewRowActive').value = none ? '' : LanmetecUserStatus(c.value)[0];
    LanmetecControl('txtNewRowReviewerName').value = none ? '' : c.options[c.selectedIndex].text;
}
function CheckDuplicateDataForNewRow(id, value) {
    var all = LanmetecControl('MMDocRvwApprovGrd').getElementsByTagName('select');
    for (var i = 0; i < all.length; i++) if (all[i].value == value) {
        alert('This reviewer is in the list already.');
        document.getElementById(id).value = '-1';
        return SelectStatusForNewRow(id);
    }
}
function CreateNewRow(c) {
    var code = LanmetecControl('drpNewRowReviewerCode'), rv = LanmetecControl('chkNewRowReview'), ap = LanmetecControl('chkNewRowApprove');
    if (!code) return SaveToShareTableForNewRow(c);
    if (code.value == '-1') return;
    LanmetecReviewers(LanmetecAjax('DrawAjaxGrid').DrawAjaxGrid(code.value, LanmetecValue('txtNewRowReviewerName'),
        LanmetecValue('txtNewRowActive'), rv.checked, ap.checked, 'Pending'));
    code.value = '-1'; rv.checked = ap.checked = false;
    SelectStatusForNewRow(code.id);
}
// Review/approve needs a whole number of days for action.
function DaysForAction(id, value) {
    var t = LanmetecControl('txtDaysForAction');
    t.disabled = value != 'A' && value != 'R';
    if (t.disabled) t.value = '';
}
function ValidateDayForAction(value) {
    var a = LanmetecValue('drpAction'), v = value == null ? LanmetecValue('txtDaysForAction') : value;
    if ((a != 'A' && a != 'R') || /^\d+$/.test(v)) return true;
    alert('Enter the number of days for action.');
    return false;
}

// Review comments (Document/DocumentRejectionApproval.aspx): the new comment joins the grid once its type is chosen.
function SaveToShareTableForNewRow(c) {
    var type = LanmetecControl('drpNewRowType'), ids = ['txtNewRowPageTaskSection', 'txtNewRowReviewComment', 'txtNewRowAcceptRejectChange'];
    if (type.value == '-1') return;
    LanmetecReviewGrid(LanmetecAjax('DrawAjaxGrid').DrawAjaxGrid(LanmetecValue('hdnDOC_NO'), LanmetecValue('hdnUserID'),
        LanmetecControl('lblDocumentVersion').innerHTML, LanmetecValue('txtNewRowCommentNo'), LanmetecValue(ids[0]), type.value,
        LanmetecValue(ids[1]), LanmetecValue('drpNewRowStatus'), LanmetecValue('txtNewRowResponseBy'), LanmetecValue(ids[2]),
        LanmetecValue('hdnGridModeType')));
    type.value = '-1';
    for (var i = 0; i < ids.length; i++) LanmetecControl(ids[i]).value = '';
}
// The action chosen: the page gives the grid anew (read-only to approve or defer).
// An Approve or Defer makes the comment grid read only, as GridEnableDisable renders it (which, run through AjaxPro
// on a page object without its request's fields, can't); another action gives back the boxes the page enabled.
function SetGrid() {
    var ro = /^[AD]$/.test(LanmetecValue('drpAction')), all = LanmetecControl('MMDocRejectionApprovGrd').querySelectorAll('input,select,textarea');
    for (var i = 0; i < all.length; i++) {
        if (all[i].lanmetecLocked === undefined) all[i].lanmetecLocked = all[i].disabled;
        all[i].disabled = ro || all[i].lanmetecLocked;
    }
    return true;
}
// Rejecting needs a comment in the grid.
function RejectWithComment() {
    if (LanmetecValue('drpAction') != 'R' || LanmetecControl('MMDocRejectionApprovGrd').getElementsByTagName('textarea').length) return true;
    alert('Add a comment to reject the document with.');
    return false;
}
// The document this reviewer uploaded, in a popup.
function OpenNewWindowUploadedDocument() {
    LanmetecPopup('Document/DocumentTempalteDownload.aspx?DownloadFor=Y&DOC_NO=' + LanmetecValue('hdnDOC_NO') + '&VERSION=' +
        encodeURIComponent(LanmetecControl('lblDocumentVersion').innerHTML) + '&USER_ID=' + LanmetecValue('hdnUserID'), 'MMReviewDoc', 600, 400);
    return false;
}
function ShowAlertForCheckOut() { return confirm('Check out this document?'); }
// The page has loaded: no unsaved change yet (change_Text marks one).
function doLoad() { window.LanmetecChanged = false; }

// Document properties: a node is needed for a new reference or the template; the save needs the required fields.
function ValidateInput() {
    if (LanmetecValue('drpDocumentNode') != '') return true;
    alert('Please select the node for document.');
    return false;
}
function ValidateFormInput() {
    var need = [['txtDocumentReference', 'Enter document reference'], ['txtDocumentDescription', 'Enter document description'],
        ['txtNodeTypeCode', 'Enter Type Code'], ['txtDescription', 'Enter Description']];
    for (var i = 0; i < need.length; i++) {
        var c = LanmetecControl(need[i][0]);
        if (c && c.value.replace(/\s/g, '') == '') { alert(need[i][1]); return false; }
    }
    return true;
}
// -- end documents

// -- table definitions and layouts
// Table definition (Table/AddNewTableDefinition.aspx): start year for yearly tables, review period for indefinite ones;
// an external connection (ODBC, Project, Excel) is set in its link form, which hands the source back.
function ShowHideReviewPeriod() {
    var p = LanmetecValue('drpDataTimePeriod');
    LanmetecShow([LanmetecControl('drpStartYear')], p == 'Y');
    LanmetecShow([LanmetecControl('txtDefaultReviewPeriod')], p == 'I');
}
function ShowButtonsOnConnection() {
    var b = LanmetecControl('btnConType');
    b.style.visibility = LanmetecValue('drpType') == 'Null' ? 'hidden' : 'visible';
    b.value = b.value || 'Connection...';
}
function ShowConnectionWindows() {
    var page = { O: 'ODBCLinkForm', P: 'MSProjectLinkForm', S: 'ExcelLinkForm' }[LanmetecValue('drpType')], p = encodeURIComponent(LanmetecValue('hdnDATACONNECTPARAM'));
    if (!ValidateNode()) return;
    LanmetecPopup('Table/' + page + '.aspx?Table=' + (LanmetecValue('hdntblid') || 0) + '&Node=' + LanmetecValue('drpNode') + '&DocNo=' + p + '&hdnDATACONNECTPARAM=' + p, 'LinkForm', 420, 420);
}
function ValidateNode() {
    if (LanmetecValue('drpNode') != '') return true;
    alert('Select the node of the table.');
    return false;
}

// Column definition (Table/DataTableContentDefinition.aspx): the form edits one column of the page's column list
// (Ins_Temp gives the grid anew, FillColumnInfomation fills the form from a grid row), through the page's AjaxPro methods.
function LanmetecOptions(list, values, first) {
    list.options.length = 0;
    if (first) list.options.add(new Option(first, ''));
    for (var i = 0; i < values.length; i++) list.options.add(new Option(values[i], values[i]));
}
function LanmetecMeta() {
    var meta = LanmetecValue('txtMetaName') != '', s = meta ? LanmetecValue('drpMetaSpread') : 'N';
    LanmetecEnable(['txtMetaDesc', 'txtMetaGroup', 'drpMetaSpread', 'drpShowType', 'drpID3'], meta);
    LanmetecEnable(['drpUpLink'], /[UB]/.test(s));
    LanmetecEnable(['drpDownLink'], /[DB]/.test(s));
    LanmetecEnable(['drpID1'], /[UB]/.test(s) && LanmetecValue('drpUpLink') != '');
    LanmetecEnable(['drpID2'], /[DB]/.test(s) && LanmetecValue('drpDownLink') != '');
}
function disableMetaSpread() { LanmetecMeta(); }
function disableMetaUplink() { LanmetecMeta(); }
function disableMetaUplinkId() { LanmetecMeta(); }
function disableMetaDownlinkId() { LanmetecMeta(); }
function validateMetaname() {
    var m = LanmetecControl('txtMetaName');
    m.value = m.value.replace(/^\s+|\s+$/g, '');
    if (!/^\w*$/.test(m.value)) { alert('A meta name holds only letters, digits and _.'); m.value = LanmetecValue('hdnMetaName'); }
    LanmetecMeta();
}
function checkUnqMeta() {
    var m = LanmetecValue('txtMetaName'), r;
    if (m == '' || m == LanmetecValue('hdnMetaName')) return;
    r = LanmetecAjax('checkMetaname').checkMetaname(m, LanmetecValue('drpDataStore'), LanmetecValue('hdnTableNo'));
    if (r.error) alert(r.error.Message);
    else if (r.value[0] == 'False') alert('Meta name ' + m + ' is already used by column ' + r.value[1] + ' of table ' + r.value[2] + '.');
    else return;
    LanmetecControl('txtMetaName').value = LanmetecValue('hdnMetaName');
    LanmetecMeta();
}
function validateMetaGroup() {
    var g = LanmetecControl('txtMetaGroup');
    if (/^\d*$/.test(g.value)) return true;
    alert('The meta group is a whole number.');
    g.value = '';
    return false;
}
function visibleTextbox() { LanmetecControl('txtFormat').style.visibility = LanmetecValue('drpFormat') == 'Other' ? 'visible' : 'hidden'; }
function setEntryLabel() {
    var l = LanmetecControl('txtEntryLabel');
    if (l.value == '') l.value = LanmetecValue('txtColumnName').substring(0, 40);
}
function fillValidColumn() {
    var t = LanmetecValue('drpValidTable'), c = LanmetecControl('drpValidColumn'), r = t ? LanmetecAjax('FillValidColumn').FillValidColumn(t) : { value: [] };
    if (r.error) { alert(r.error.Message); return; }
    LanmetecOptions(c, r.value, '--Select--');
    c.disabled = !t;
}
function checkEntrylist() {
    var list = LanmetecValue('txtEntryList') != '', t = LanmetecControl('drpValidTable');
    if (list && t.value != '') { t.value = ''; fillValidColumn(); }
    t.disabled = list;
}
// The columns of the table's external source (hdnConnectType S: Excel range, P: Project plan, O: ODBC query).
function LoadDataSource() {
    var p = LanmetecValue('hdnParam'), s = LanmetecValue('hdnSelect'), sep = ',', r;
    switch (LanmetecValue('hdnConnectType')) {
        case 'S': r = LanmetecAjax('Ajax_CreateExcelDoc').Ajax_CreateExcelDoc(p, s); break;
        case 'P': r = LanmetecAjax('Ajax_CreateProjectDoc').Ajax_CreateProjectDoc(p); break;
        case 'O': r = LanmetecAjax('Ajax_MM_GetColumn').Ajax_MM_GetColumn(p, s); sep = '[##]'; break;
        default: return;
    }
    if (r.error) alert(r.error.Message);
    else if ((r.value || '').indexOf('Error[##]') == 0) alert(r.value.split('[##]')[1]);
    else LanmetecOptions(LanmetecControl('drpDataSource'), (r.value || '').split(sep));
}
var LanmetecColumnForm = ['hdnRowid', 'hdnExistcol', 'drpDataStore', 'txtColumnName', 'txtEntryLabel', 'txtMaxLength', 'drpCalculation',
    'txtMetaName', 'hdnMetaName', 'txtMetaDesc', 'hdnMetaDesc', 'txtMetaGroup', 'drpMetaSpread', 'drpUpLink', 'drpID1', 'drpDownLink', 'drpID2',
    'txtEntryList', 'drpDataSource', 'drpValidTable', 'drpValidColumn', 'hdnValidColumn', 'drpShowType', 'drpID3', 'drpFormat', 'txtFormat'];
function LanmetecColumnFill(values) {
    for (var i = 0; i < LanmetecColumnForm.length; i++) {
        var e = LanmetecControl(LanmetecColumnForm[i]);
        e.value = values[i];
        if (e.selectedIndex < 0) e.selectedIndex = 0;
    }
    visibleTextbox();
    checkEntrylist();
    LanmetecControl('drpValidColumn').disabled = LanmetecValue('drpValidTable') == '';
    LanmetecMeta();
}
function EmptyFormValues() {
    LanmetecColumnFill(['', '', '', '', '', '', '', '', '', '', '', '', 'N', '', '', '', '', '', '', '', '', '', '3', '', '', '']);
    LanmetecOptions(LanmetecControl('drpValidColumn'), [], '--Select--');
    LanmetecControl('chkMandatory').checked = LanmetecControl('chkDataFilter').checked = LanmetecControl('chkShowSummary').checked = true;
    return false;
}
// A grid row (its id: the column's data field) clicked: the column's settings in the form.
function GetRowId(tr) {
    var r = LanmetecAjax('FillColumnInfomation').FillColumnInfomation(LanmetecValue('hdnTableNo'), tr.id), v = r.value, ds = LanmetecControl('drpDataStore'), f;
    if (r.error) { alert(r.error.Message); return; }
    ds.value = v[1];
    if (ds.value != v[1]) ds.options.add(new Option(v[1], v[1]));
    LanmetecOptions(LanmetecControl('drpValidColumn'), v.slice(26), '--Select--');
    f = LanmetecControl('drpFormat');
    f.value = v[14];
    LanmetecColumnFill([tr.id, v[1], v[1], v[2], v[3], v[4], v[5], v[6], v[6], v[7], v[7], v[8], v[9], v[10], v[11], v[12], v[13], v[15], v[16],
        v[17], v[18], v[19], v[20], v[21], f.value == v[14] || !v[14] ? v[14] : 'Other', v[14]]);
    LanmetecControl('chkMandatory').checked = v[22] == 'Y';
    LanmetecControl('chkDataFilter').checked = v[23] == 'Y';
}
function Addnewrow() {
    var v = LanmetecValue, sel = function (id) { return v(id) == '--Select--' ? '' : v(id); }, yes = function (id) { return LanmetecControl(id).checked ? 'Y' : 'N'; };
    var row = document.getElementById('MainTable'), ds = LanmetecControl('drpDataStore'), r;
    if (v('txtColumnName') == '' || ds.value == '') { alert('Enter the column name and choose its data field.'); return; }
    r = LanmetecAjax('Ins_Temp').Ins_Temp(v('hdnRowid'), v('hdnTableNo'), ds.value, v('txtColumnName'), v('drpDataSource'), v('txtMetaName'), v('txtMetaDesc'),
        v('txtMetaGroup'), v('drpMetaSpread'), v('drpUpLink'), sel('drpID1'), v('drpDownLink'), sel('drpID2'), v('drpShowType'), sel('drpID3'),
        v('txtEntryLabel'), v('txtMaxLength'), v('drpFormat') == 'Other' ? v('txtFormat') : v('drpFormat'), v('txtEntryList'), v('drpValidTable'),
        v('drpValidColumn'), v('hdnValidColumn'), yes('chkMandatory'), v('drpCalculation'), yes('chkDataFilter'), yes('chkShowSummary'));
    if (r.error) { alert(r.error.Message); return; }
    if (!row) row = LanmetecControl('lblMssgForGrid');
    row.outerHTML = r.value;
    if (v('hdnRowid') == '') ds.remove(ds.selectedIndex);
    EmptyFormValues();
}
// The column shown in the form (picked in the list) is marked for removal in the page's column list; Save removes it.
function Removerow() {
    var id = LanmetecValue('hdnRowid'), r;
    if (id == '') { alert('Choose the column to remove in the list.'); return; }
    r = LanmetecAjax('Del_Temp').Del_Temp(id);
    if (r.error) { alert(r.error.Message); return; }
    document.getElementById(id).remove();
    EmptyFormValues();
}
// The calculation is checked by the page (ParseExpression) or built in the calculation popup.
function CalculationDef(mode, tableNo) {
    if (mode == 'wizard') { LanmetecPopup('Table/Calculation.aspx?TableNo=' + tableNo, 'Calculation', 520, 480); return; }
    var r = LanmetecAjax('ParseExpression').ParseExpression((LanmetecControl('CalcArea') || LanmetecControl('drpCalculation')).value);
    alert(r.error ? r.error.Message : r.value == 'True' ? 'The calculation is valid.' : r.value == 'False' ? 'The calculation is not valid.' : r.value);
}

// Table layout (Table/TableLayoutDefinition.aspx): a row's display group, group order and prompt number go to the
// page's shared layout (Ajax_UpdateGroup, Ajax_UpdateSharedTable, Ajax_UpdatePromptNo), which refuses a number taken.
function LanmetecLayout(method, box, a, b) {
    var r = LanmetecAjax(method)[method](LanmetecRow(box).txtColumnName.value, a, b);
    if (r.error) alert(r.error.Message);
    return !r.error && r.value != '0';
}
function ExistingValue(box) { LanmetecControl('hdnExistValue').value = box.value; }
function changeDisplay(drp) {
    var none = drp.value == '0';
    LanmetecRow(drp).txtGroupNo.value = none ? '' : drp.value;
    LanmetecLayout('Ajax_UpdateGroup', drp, none ? '' : drp.options[drp.selectedIndex].text, drp.value);
}
function updateSharedTable(box) {
    var old = LanmetecValue('hdnExistValue'), drp = LanmetecRow(box).drpDisplayGroup, name = drp.options[drp.selectedIndex].text, bad, all, i, j;
    if (box.value == old) return true;
    bad = drp.value == '0' ? 'Choose the display group first.' : !/^\d+$/.test(box.value) ? 'The group order is a whole number.' :
        !LanmetecLayout('Ajax_UpdateSharedTable', box, name, box.value) ? 'Group order ' + box.value + ' is used by another group.' : '';
    if (bad) { alert(bad); box.value = old; return false; }
    all = document.getElementsByTagName('select');
    for (i = 0; i < all.length; i++) for (j = 0; j < all[i].options.length; j++) if (all[i].options[j].text == name) {
        all[i].options[j].value = box.value;
        if (all[i].selectedIndex == j) LanmetecRow(all[i]).txtGroupNo.value = box.value;
    }
    return true;
}
function updatePromptNo(box) {
    var old = LanmetecValue('hdnExistValue');
    if (box.value == old) return true;
    if (/^\d*$/.test(box.value) && LanmetecLayout('Ajax_UpdatePromptNo', box, LanmetecRow(box).txtGroupNo.value || '0', box.value || '0')) return true;
    alert('Prompt number ' + box.value + ' is already used in the group.');
    box.value = old;
    return false;
}
// A new group: the group popup adds it for the row's column; the layout is shown anew once the popup closes.
function OpenGroupOrder(btn) {
    var w = LanmetecPopup('Table/GroupOrderNo.aspx?Item=' + encodeURIComponent(LanmetecRow(btn).txtColumnName.value), 'GroupOrderNo', 350, 200);
    var t = setInterval(function () {
        if (!w.closed) return;
        clearInterval(t);
        window.location.href = window.location.href.replace(/&newgroup=1/g, '') + '&newgroup=1';
    }, 500);
    return false;
}
// The group popup (Table/GroupOrderNo.aspx): the new group's name and order for the column in hdnItem; the popup closes once taken.
function SaveGroupOrder() {
    var name = LanmetecValue('txtGroupName'), order = LanmetecValue('txtGroupOrder'), r;
    if (name == '' || !/^\d+$/.test(order)) { alert('Enter the group name and a whole number for its order.'); return; }
    r = LanmetecAjax('Ajax_UpdateSharedTable').Ajax_UpdateSharedTable(LanmetecValue('hdnItem'), name, order);
    if (r.error) alert(r.error.Message);
    else if (r.value == '0') alert('Group order ' + order + ' is used by another group.');
    else window.close();
}
function validatedata() {
    var all = document.getElementsByTagName('input');
    for (var i = 0; i < all.length; i++) if (/txtGroupNo$|txtPromptOrder$/.test(all[i].id) && !/^\d*$/.test(all[i].value)) {
        alert('Group order and prompt numbers are whole numbers.');
        return false;
    }
    return true;
}
// Display columns of a valid table (TableLayoutDefinition.aspx?VTabNo=): the ticked ones go back to the column definition.
function checkSelectRow() {
    var all = document.getElementsByTagName('input'), cols = [];
    for (var i = 0; i < all.length; i++) if (all[i].type == 'checkbox' && all[i].checked && /Checkbox1(_\d+)?$/.test(all[i].id)) cols.push(all[i].value);
    if (!cols.length) { alert('Tick the columns to display.'); return false; }
    if (window.opener && window.opener.LanmetecControl) window.opener.LanmetecControl('hdnValidColumn').value = cols.join(',');
    window.close();
    return false;
}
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
    var b = document.getElementById(box.id.replace(/txtSearchString$/, 'btnSearch'));
    window.event.preventDefault();
    if (b) b.click();
}
function KeyCheck(code) {
    if (code != 13) return;
    window.event.preventDefault();
    document.getElementById('btnSearch').click();
}
function checkTable() { if (LanmetecControl('chkTablesData').checked) LanmetecControl('chkTables').checked = true; }
function checkTableData() { if (!LanmetecControl('chkTables').checked) LanmetecControl('chkTablesData').checked = false; }
function showDates(id) {
    if (typeof id != 'string') id = id.id;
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

// Link forms (Table/ODBCLinkForm, ExcelLinkForm, MSProjectLinkForm): a tested source goes to the table definition
// that opened the form (DATA_CONNECT_PARAM: connection, document number or file; DATA_CONNECT_SELECT: query or range),
// with the refresh interval in minutes and the refresh type (0 overwrite, 1 new rows, 2 merge, 3 merge and a new day table).
var FileName = '', LanmetecBuilder = null;
function LanmetecLink(param, select) {
    window.opener.LanmetecControl('hdnDATACONNECTPARAM').value = param;
    if (select != null) window.opener.LanmetecControl('hdnDATACONNECTSELECT').value = select;
    window.opener.LanmetecControl('hdnDATACONNECTREFRESHTIME').value = LanmetecValue('txtRefreshTime');
    window.opener.LanmetecControl('hdnDATACONNECTREFRESHTYPE').value = LanmetecValue('drpRefreshType');
    window.close();
}
// A link form opened again starts from what the table definition holds: its refresh interval and type, the ODBC
// log-on's password (a password box renders no value, the form hands it in hdnPwd), and the Excel and MS Project
// source (DocNo): the imported document selected, or the external file kept (a file box takes no value) and shown
// beside its radio, with Excel's range.
function LanmetecStoredLink() {
    var o = window.opener, p = LanmetecControl('hdnPwd'), d = LanmetecControl('drpImportedDocument'), x = LanmetecControl('radExternalProjectPlan');
    var r = LanmetecControl('drpRange'), s = o ? o.LanmetecValue('hdnDATACONNECTSELECT') : '';
    if (p) LanmetecControl('txtPassword').value = p.value;
    if (d) d.value = LanmetecQuery('DocNo');
    if (d && d.selectedIndex < 0) d.selectedIndex = 0;
    if (x && x.checked && LanmetecQuery('DocNo')) x.insertAdjacentText('afterend', ' ' + (FileName = LanmetecQuery('DocNo')) + ' ');
    if (r && s) r.options.add(new Option(s, s));
    if (!o || !o.LanmetecValue('hdnDATACONNECTREFRESHTIME')) return;
    LanmetecControl('txtRefreshTime').value = o.LanmetecValue('hdnDATACONNECTREFRESHTIME');
    LanmetecControl('drpRefreshType').value = o.LanmetecValue('hdnDATACONNECTREFRESHTYPE');
}
function LanmetecEnable(ids, on) {
    for (var i = 0; i < ids.length; i++) if (LanmetecControl(ids[i])) LanmetecControl(ids[i]).disabled = !on;
}
function EnableOptions() {
    var on = (LanmetecControl('radDataSource') || LanmetecControl('radImportedDocument')).checked;
    LanmetecEnable(['drpDataSource', 'btnRefresh', 'drpImportedDocument'], on);
    LanmetecEnable(['txtConnection', 'btnBuild', 'externalFile'], !on);
}
function ShowPanels(name) {
    LanmetecShow(['ConnectionPanel', 'RefreshPanel', 'FilterPanel'], false);
    LanmetecShow([name + 'Panel'], true);
}
// ODBC: the DSN or connection string with the log-on and catalog; the query is the query builder's, which opens on the
// stored one (else the stored one).
function LanmetecOdbcConn() {
    var c = LanmetecControl('radDataSource').checked ? 'DSN=' + LanmetecValue('drpDataSource') : LanmetecValue('txtConnection');
    var u = LanmetecValue('txtUserName'), p = LanmetecValue('txtPassword'), db = LanmetecValue('hdnDatabase');
    return c + (u ? ';UID=' + u : '') + (p ? ';PWD=' + p : '') + (db ? ';DATABASE=' + db : '');
}
function LanmetecOdbcSql() {
    var b = LanmetecBuilder, s = b && !b.closed && b.document.getElementById('sql');
    return s ? s.value : window.opener ? window.opener.LanmetecValue('hdnDATACONNECTSELECT') : '';
}
function LanmetecOdbcTest(method) {
    var r = LanmetecAjax(method)[method](LanmetecOdbcConn(), LanmetecOdbcSql());
    if (r.error) alert(r.error.Message);
    else if (r.value != 'True') alert('Test connection failed: check the data source, the log-on and the select query.');
    return !r.error && r.value == 'True';
}
function TestConnection1() { if (LanmetecOdbcTest('ODBCTestConnection')) alert('Test connection succeeded.'); }
function TestConnectionOK() { if (LanmetecOdbcTest('ODBCTestConnectionOK')) LanmetecLink(LanmetecOdbcConn(), LanmetecOdbcSql()); }
function BuildConnection() {
    var r = LanmetecAjax('ODBCGetConnString').ODBCGetConnString();
    if (r.error) alert(r.error.Message);
    else if (r.value) LanmetecControl('txtConnection').value = r.value;
}
function GetCatalogs() {
    var l = LanmetecControl('drpInitialCatalog'), r, n;
    if (l.options.length > 1) return;
    r = LanmetecAjax('ODBCCatalogConnection').ODBCCatalogConnection(LanmetecOdbcConn());
    if (r.error) { alert(r.error.Message); return; }
    l.options.length = 0;
    l.options.add(new Option('--Please Select--', '-1'));
    n = (r.value || '').split(',');
    for (var i = 0; i < n.length; i++) if (n[i]) l.options.add(new Option(n[i], n[i]));
}
function ForQueryBuilder() {
    var v = LanmetecValue('drpInitialCatalog');
    LanmetecControl('hdnDatabase').value = v == '-1' ? '' : v;
}
function CheckPage() {
    var p = ['UID', 'txtUserName', 'Pwd', 'txtPassword', 'Database', 'hdnDatabase'], q = ['SQL=' + encodeURIComponent(LanmetecOdbcSql())];
    if (LanmetecControl('radDataSource').checked) p.push('DSN', 'drpDataSource');
    for (var i = 0; i < p.length; i += 2) q.push(p[i] + '=' + encodeURIComponent(LanmetecValue(p[i + 1])));
    LanmetecBuilder = LanmetecPopup('Table/SqlQueryBuilder.aspx?' + q.join('&'), 'SqlQueryBuilder', 780, 520);
}
// Excel and MS Project: an imported document (its number) or an external file; Excel adds the named range.
// An external file's path (a browser's file box gives none), asked each time it is needed, offering the one held in
// FileName (the stored path on a reopened form, the last one typed otherwise) to keep or change; cancel keeps it.
function LanmetecExternalPath(what) { var p = prompt('Path of the ' + what + ':', FileName); return p == null ? '' : FileName = p; }
function SetRangeOnOptions() {
    var l = LanmetecControl('drpRange'), r, n;
    if (LanmetecControl('radImportedDocument').checked) r = LanmetecAjax('CreateExcelDoc').CreateExcelDoc(LanmetecValue('drpImportedDocument'));
    else {
        if (!LanmetecExternalPath('Excel workbook')) return;
        r = LanmetecAjax('GetRangeNamesForExtDoc').GetRangeNamesForExtDoc(FileName);
    }
    if (r.error) { alert(r.error.Message); return; }
    l.options.length = 0;
    n = (r.value || '').split(',');
    for (var i = 0; i < n.length; i++) if (n[i]) l.options.add(new Option(n[i], n[i]));
    if (!l.options.length) alert('The workbook has no named ranges.');
}
function LanmetecDocTest() {
    var excel = !!LanmetecControl('drpRange'), imp = LanmetecControl('radImportedDocument').checked, r;
    var doc = imp ? LanmetecValue('drpImportedDocument') : excel ? FileName : LanmetecExternalPath('MS Project plan');
    var m = excel ? (imp ? 'ExcelTestConnection' : 'TestExcelConnection') : (imp ? 'ProjectTestConnection' : 'ProjectTestExtDoc');
    r = excel ? LanmetecAjax(m)[m](doc, LanmetecValue('drpRange')) : LanmetecAjax(m)[m](doc);
    if (r.error) { alert(r.error.Message); return null; }
    if (/^(True|Test Connection Succeed)/.test(r.value)) return { doc: doc, range: excel ? LanmetecValue('drpRange') : null };
    alert('Test connection failed: choose a document' + (excel ? ' and a range.' : '.'));
    return null;
}
function TestConnection() { if (LanmetecDocTest()) alert('Test connection succeeded.'); }
function TestConnectionShow() {
    var t = LanmetecDocTest();
    if (t) LanmetecLink(t.doc, t.range);
}
function fillInfo() { TestConnectionShow(); }

// New DSN pages (AccessDSNForm, createnewDSN2): the data source needs a name.
function validate() {
    if (LanmetecValue('txtDSNname').replace(/\s/g, '') != '') return true;
    alert('Enter the data source name.');
    return false;
}

// Metrics: a chart (its id: display type_meta group_table) opens full size in the graph page; restore goes back to its node.
function handleclick(div) {
    if (/MMNodalGraph\.aspx/i.test(window.location.pathname)) return;
    var n = LanmetecValue('hdnNodeID') || LanmetecQuery('Nodal_ID');
    window.location.href = LanmetecRoot + 'Graph/MMNodalGraph.aspx?ID=' + encodeURIComponent(div.id) + '&Nodal_ID=' + encodeURIComponent(n);
}
function restore() {
    var n = LanmetecValue('hdnNodeId');
    window.location.href = LanmetecRoot + (n ? 'NodalDisplay.aspx?Nodal_ID=' + encodeURIComponent(n) : 'home.aspx');
}
// -- end searches
