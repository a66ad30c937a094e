// Drop-down menus of the navigation bar: bl.appstart writes linkset[n][i] (the items of menu n)
// and a <div id=popmenu>; each top-level link calls showmenu(event, n, ...) on mouse over.
var linkset = new Array();
var hidetimer = null;

function showmenu(e, which) {
	var menu = document.getElementById("popmenu");
	if (!menu || !linkset[which]) return;
	clearhidemenu();
	menu.innerHTML = linkset[which].join("");
	var src = e.target || e.srcElement;
	var r = src.getBoundingClientRect();
	menu.style.position = "absolute";
	menu.style.left = (r.left + window.pageXOffset) + "px";
	menu.style.top = (r.bottom + window.pageYOffset) + "px";
	menu.style.visibility = "visible";
}

function hidemenu() {
	var menu = document.getElementById("popmenu");
	if (menu) menu.style.visibility = "hidden";
}

function delayhidemenu() {
	hidetimer = setTimeout(hidemenu, 500);
}

function clearhidemenu() {
	if (hidetimer) clearTimeout(hidetimer);
	hidetimer = null;
}

function highlightmenu(e, state) {
	var src = e.target || e.srcElement;
	if (src && src.className == "menuitems")
		src.style.backgroundColor = state == "on" ? "#e0e8f0" : "";
}

function dynamichide(e) {
	var menu = document.getElementById("popmenu");
	var to = e.relatedTarget || e.toElement;
	if (menu && !menu.contains(to)) delayhidemenu();
}
