// Client functions called by the admin pages and by the scripts in StringResource.txt.

// Client phrases
var ewLanguage = {
	phrases: { EnterRequiredField: "Please enter required field" },
	Phrase: function(id) {
		return this.phrases.hasOwnProperty(id) ? this.phrases[id] : id;
	}
};

// Page object: each page replaces ValidateForm and sets ValidateRequired
function ew_Page(name) {
	this.Name = name;
	this.ValidateRequired = false;
}

// Trimmed text of a value
function ew_Trim(value) {
	return String(value === null || value === undefined ? "" : value).replace(/^\s+|\s+$/g, "");
}

// Whether a field, or any field of a group of same-named fields, has a value
function ew_HasValue(elm) {
	if (!elm)
		return false;
	if (!elm.nodeName) { // group of checkboxes or radio buttons
		for (var i = 0; i < elm.length; i++) {
			if (ew_HasValue(elm[i]))
				return true;
		}
		return false;
	}
	if (elm.type == "checkbox" || elm.type == "radio")
		return elm.checked;
	return ew_Trim(elm.value) != "";
}

// Show the message, focus the field and stop the submit
function ew_OnError(page, elm, msg) {
	alert(msg);
	var fld = (elm && !elm.nodeName) ? elm[0] : elm;
	if (fld && fld.focus)
		fld.focus();
	return false;
}

// Empty, or an integer with an optional sign
function ew_CheckInteger(value) {
	value = ew_Trim(value);
	return value == "" || /^[+-]?\d+$/.test(value);
}

function ew_GetForm(id) {
	return document.forms[id] || document.getElementById(id);
}

// Validate, then post the form; returns false so that a link does not navigate
function ew_SubmitForm(page, form) {
	if (form && page.ValidateForm(form))
		form.submit();
	return false;
}

// Nearest ancestor (or the element itself) with the tag name
function ew_Ancestor(elm, tag) {
	while (elm && elm.nodeName != tag)
		elm = elm.parentNode;
	return elm;
}

function ew_HasClass(elm, cls) {
	return (" " + elm.className + " ").indexOf(" " + cls + " ") > -1;
}

function ew_SetClass(elm, cls, on) {
	var has = ew_HasClass(elm, cls);
	if (on && !has)
		elm.className = ew_Trim(elm.className + " " + cls);
	else if (!on && has)
		elm.className = ew_Trim((" " + elm.className + " ").replace(" " + cls + " ", " "));
}

// Hidden field k<n>_action of a grid row, created in the row when missing
function ew_RowAction(form, row, n) {
	var act = form.elements["k" + n + "_action"];
	if (!act) {
		act = document.createElement("input");
		act.type = "hidden";
		act.name = act.id = "k" + n + "_action";
		act.value = "";
		(row.cells.length ? row.cells[0] : row).appendChild(act);
	}
	return act;
}

// Add a grid row: copy the template row (class ewTemplate, fields named with
// $rowindex$) as row key_count + 1 just above it
function ew_AddGridRow(link) {
	var grid = link;
	while (grid && grid.nodeName && !(grid.nodeName == "TABLE" && ew_HasClass(grid, "ewGrid")))
		grid = grid.parentNode;
	var rows = (grid && grid.nodeName ? grid : document).getElementsByTagName("tr"), tpl = null;
	for (var i = 0; i < rows.length && !tpl; i++) {
		if (ew_HasClass(rows[i], "ewTemplate"))
			tpl = rows[i];
	}
	var form = tpl && ew_Ancestor(tpl, "FORM");
	var keycnt = form && form.elements["key_count"];
	if (!keycnt)
		return false;
	var n = Number(keycnt.value) + 1;
	var row = tpl.cloneNode(false);
	row.innerHTML = tpl.innerHTML.split("$rowindex$").join(String(n));
	row.id = tpl.id.replace(/^r[^_]*_/, "r" + n + "_");
	row.setAttribute("data-rowindex", String(n));
	ew_SetClass(row, "ewTemplate", false);
	row.style.display = "";
	tpl.parentNode.insertBefore(row, tpl);
	keycnt.value = String(n);
	ew_RowAction(form, row, n).value = "insert";
	return false;
}

// Delete a grid row in the browser: mark k<n>_action and hide the row
function ew_DeleteGridRow(elm, n) {
	var row = ew_Ancestor(elm, "TR");
	while (row && row.getAttribute("data-rowindex") != String(n))
		row = ew_Ancestor(row.parentNode, "TR");
	var form = ew_Ancestor(elm, "FORM");
	if (!row || !form)
		return false;
	var act = ew_RowAction(form, row, n), list = form.elements["a_list"];
	var isnew = act.value == "insert" || (act.value == "" && list && list.value == "gridinsert");
	act.value = isnew ? "insertdelete" : "delete";
	row.style.display = "none";
	return false;
}

// Sort by a column header (left button only)
function ew_Sort(e, url, type) {
	if (e && e.button > 0)
		return;
	if (url)
		window.location.href = url;
}

// Class named by an attribute of the row's table
function ew_RowClass(row, attr) {
	var table = ew_Ancestor(row, "TABLE");
	return table ? table.getAttribute(attr) : null;
}

function ew_MouseOver(e, row) {
	var cls = ew_RowClass(row, "data-rowhighlightclass");
	if (cls && !row.edit)
		ew_SetClass(row, cls, true);
}

function ew_MouseOut(e, row) {
	var cls = ew_RowClass(row, "data-rowhighlightclass");
	if (cls)
		ew_SetClass(row, cls, false);
}

// Select or unselect a row that is not being edited
function ew_Click(e, row) {
	var cls = ew_RowClass(row, "data-rowselectclass");
	if (cls && !row.edit)
		ew_SetClass(row, cls, !ew_HasClass(row, cls));
}
