// Script of the node structure page (Nodes/DDNode.aspx), called by the control's own script: SET_DHTML makes
// the nodes it names draggable, dd.elements places and shows them. A node dropped on another asks whether that
// one becomes its parent (Change Parents), one more parent (Joint Parents) or its sibling; the page's AjaxPro
// methods save it and the page shows the structure anew.
var CURSOR_HAND = 'pointer', TRANSPARENT = 0, SCROLL = 0;
var RelationArray = [], BaseArray = [], dd = { elements: {} }, DDFrom = '', DDTo = '';

// Page coordinates to the element's own (those of its positioned container).
function DDPlace(el, x, y) {
    var box = el.offsetParent || document.body, r = box.getBoundingClientRect();
    el.style.left = (x - r.left - window.pageXOffset + box.scrollLeft) + 'px';
    el.style.top = (y - r.top - window.pageYOffset + box.scrollTop) + 'px';
}
function DDElement(div) {
    this.moveTo = function (x, y) { div.style.left = x + 'px'; div.style.top = y + 'px'; }; // in the node container
    this.setZ = function (z) { div.style.zIndex = z; };
    this.show = function () { div.style.visibility = 'visible'; };
    div.style.cursor = CURSOR_HAND;
    div.onmousedown = function (e) { return DDDrag(div, e); };
}
function SET_DHTML() {
    for (var i = 0; i < arguments.length; i++) {
        var div = typeof arguments[i] == 'string' && document.getElementById(arguments[i]);
        if (div) dd.elements[arguments[i]] = new DDElement(div);
    }
    if (window.SetRelationsInDiv) SetRelationsInDiv();
}
function DDDrag(div, e) {
    if (e.target.tagName == 'IMG') return true;
    var dx = e.pageX - div.getBoundingClientRect().left - window.pageXOffset, dy = e.pageY - div.getBoundingClientRect().top - window.pageYOffset, z = div.style.zIndex;
    div.style.zIndex = 1000;
    document.onmousemove = function (m) { DDPlace(div, m.pageX - dx, m.pageY - dy); return false; };
    document.onmouseup = function (u) {
        document.onmousemove = document.onmouseup = null;
        div.style.zIndex = z;
        for (var id in dd.elements) {
            var r = document.getElementById(id).getBoundingClientRect();
            if (id != div.id && u.clientX >= r.left && u.clientX <= r.right && u.clientY >= r.top && u.clientY <= r.bottom) DDAsk(div.id, id, u);
        }
    };
    return false;
}
function DDAsk(from, to, e) {
    var hasParent = false;
    for (var i = 0; i < RelationArray.length; i++) if (RelationArray[i][0] == from && RelationArray[i][2] == 'C') hasParent = true;
    DDFrom = from; DDTo = to;
    var box = document.getElementById(hasParent ? 'ChangeParentDiv1' : 'ChangeParentDiv2');
    box.style.zIndex = 2000;
    DDPlace(box, e.pageX, e.pageY);
    box.style.visibility = 'visible';
}
function DDDone(r) {
    if (r.error) alert(r.error.Message);
    else if (r.value == 'NoChange') alert('The node already stands there.');
    window.location.reload();
}
function ChangeParent() { DDDone(Nodes_DDNode.AjaxChangeParents(DDFrom, DDTo)); }
function JoinParents() { DDDone(Nodes_DDNode.AjaxJoinParents(DDFrom, DDTo)); }
function JoinSiblings() { DDDone(Nodes_DDNode.AjaxAddSibling(DDFrom, DDTo)); }
function Minimize(body, node) { document.getElementById(body).style.display = 'none'; document.getElementById(node).style.height = 'auto'; }
function Maximize(body, node) { document.getElementById(body).style.display = ''; document.getElementById(node).style.height = ''; }
function ShowProperties(id) { window.location.href = 'NodesProperties.aspx?nodeid=' + id; }
function hotKeys(id) { return true; }
