// Scripts of the nodal display (NodalDisplay.aspx, MaxNodalDoc.aspx): its sections shown and hidden as on Home.
function MinimizeWindowNodal() { MinimizeWindow.apply(null, arguments); }
function FullWindowNodal() { FullWindow.apply(null, arguments); }
