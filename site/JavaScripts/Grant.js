// Client functions of ~/Common/Grant.aspx, whose own script (in its markup) is not in the repository. The grid of
// grants is drawn and changed through the page's AjaxPro methods (Common_Grant.*), which keep the rows until Save.
var GrantRef = '', GrantType = '', GrantUser = '', GrantOld = '';

function GrantShow(r) {
    if (r.error) { alert(r.error.Message); return; }
    LanmetecControl('MMGrantGrid1').innerHTML = r.value;
}
function LoadControl(gref, gtype, uid) {
    GrantRef = gref; GrantType = gtype; GrantUser = uid;
    GrantShow(Common_Grant.DrawControl(gref, gtype, uid));
}
// The controls of the grid row holding c, by their server id (ddlusercode, drpdownlevel, txtGrant_Set, ...).
function GrantRow(c) {
    var tr = c.parentNode, row = {}, all;
    while (tr.tagName != 'TR') tr = tr.parentNode;
    all = tr.getElementsByTagName('*');
    for (var i = 0; i < all.length; i++) if (all[i].id) row[all[i].id.replace(/^ctl\d+_ctl\d+_/, '').replace(/_\d+$/, '')] = all[i];
    return row;
}
function GrantCode(row) { return (row.txtGrant_Set.value.indexOf('D') >= 0 ? row.ddlDepttCode : row.ddlusercode).value; }

// A row's user or department changed: the old grant goes, the new one takes its place.
function Save(c) { GrantOld = c.value; }
function CheckUserCode(c) {
    var row = GrantRow(c), set = row.txtGrant_Set.value;
    GrantShow(Common_Grant.ModifyTempTable(GrantOld, c.value, c.options[c.selectedIndex].text, row.drpdownlevel.value,
        row.drpdownflow.value, GrantRef, GrantType, set, set));
}
// A row's level or flow-down changed.
function SaveLevel(c) { LanmetecControl('drplevel').value = c.value; }
function SaveFlow(c) { LanmetecControl('drpflow').value = c.value; }
function ModifyTempLevel(c) {
    var row = GrantRow(c), code = GrantCode(row), set = row.txtGrant_Set.value;
    GrantShow(Common_Grant.ModifyTempTable(code, code, row.txtusername.value, row.drpdownlevel.value, row.drpdownflow.value,
        GrantRef, GrantType, set, set));
}
function ModifyTempFlow(c) { ModifyTempLevel(c); }
function DeleteUserCode(c) {
    if (c.checked) GrantShow(Common_Grant.DeleteValueTempTable(GrantCode(GrantRow(c))));
}

// The new row: a user or a department, a level and a flow-down; once all are chosen the grant joins the grid.
function abc(id, value) {
    var user = id.indexOf('ddlusercode1') >= 0, c = document.getElementById(id);
    LanmetecControl(user ? 'ddlDepttCode1' : 'ddlusercode1').selectedIndex = 0;
    LanmetecControl('txtusername1').value = c.options[c.selectedIndex].text;
    LanmetecControl('TextBox1').value = user ? 'U' : 'D';
}
function Validate() {
    var u = LanmetecControl('ddlusercode1'), d = LanmetecControl('ddlDepttCode1'), l = LanmetecControl('ddlGrantLevel1'),
        f = LanmetecControl('ddlFlowDown1'), who = u.value != '-1' ? u : d.value != '-Select-' ? d : null;
    if (!who || l.value == '-1' || f.value == '-1') return true;
    GrantShow(Common_Grant.DrawAjaxGrid(who.value, who.options[who.selectedIndex].text, l.value, f.value, GrantUser,
        GrantRef, GrantType, who == u ? 'U' : 'D'));
    u.selectedIndex = 0; d.selectedIndex = 0; l.value = '-1'; f.value = '-1';
    LanmetecControl('txtusername1').value = ''; LanmetecControl('TextBox1').value = '';
    return true;
}
function ValidateSave() { return true; }
