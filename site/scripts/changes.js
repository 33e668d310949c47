// Pages that load it mark a change of their fields (onchange="javascript:change_Text()").
var LanmetecChanged = false;
function change_Text() { LanmetecChanged = true; }
