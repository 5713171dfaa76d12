// The submenus of the vertical menu (002 Navigation.DynamicMenu, whose loader calls buildsubmenus
// when the page has loaded): each nested list under the menu's top list (id menu__tree) is hidden
// and opens while the pointer is over its item.
function buildsubmenus() {
    var tree = document.getElementById("menu__tree");
    if (!tree) return;
    var lists = tree.getElementsByTagName("ul");
    for (var i = 0; i < lists.length; i++) {
        lists[i].style.display = "none";
        lists[i].parentNode.onmouseover = function () { this.getElementsByTagName("ul")[0].style.display = "block"; };
        lists[i].parentNode.onmouseout = function () { this.getElementsByTagName("ul")[0].style.display = "none"; };
    }
}
