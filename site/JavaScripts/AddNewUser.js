// Client functions of ~/User/AddNewUser.aspx, whose own script (in its markup) is not in the repository.
// A text box left: its leading and trailing blanks go, as the page drops them when it saves.
function CheckText(box) { box.value = box.value.replace(/^\s+|\s+$/g, ''); }
function CheckText1(box) { CheckText(box); }
