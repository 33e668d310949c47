// Script of the SQL query builder (Table/SqlQueryBuilder.aspx): the query leaves its box without the
// white space around it.
function OnSQLBlur() {
    var s = document.getElementById('sql');
    s.value = s.value.replace(/^\s+|\s+$/g, '');
}
