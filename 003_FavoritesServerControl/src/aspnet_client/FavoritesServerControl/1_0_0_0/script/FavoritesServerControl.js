// Client script of FavoritesServerControl's edit mode. Each action puts the fields that
// FavoritesServerControl.LoadPostData reads into the inputHolder span, with a field named after
// the control so that ASP.NET hands the post to it; the OK buttons and a drop post the form.

// The FavID of the favorite being dragged; false while none is.
var gsInFavCtrlDrag = false;

function StartNewCat(spanId, catId, controlId) {
    document.getElementById('inputHolder').innerHTML =
        '<input type="hidden" name="FavoritesServerControlCommand" value="AddCategory">' +
        '<input type="hidden" name="ParentID" value="' + catId + '">' +
        '<input type="hidden" name="' + controlId + '">';
    document.getElementById(spanId).innerHTML =
        'Folder name: <input name="NewFavoritesCategoryName"> <input type="submit" value="OK">';
}

function StartNewFavorite(spanId, catId, controlId) {
    document.getElementById('inputHolder').innerHTML =
        '<input type="hidden" name="FavoritesServerControlCommand" value="AddFavorite">' +
        '<input type="hidden" name="ParentID" value="' + catId + '">' +
        '<input type="hidden" name="' + controlId + '">';
    document.getElementById(spanId).innerHTML =
        'Name: <input name="FriendlyName"> Address: <input name="FavoritesNewURI" value="http://"> <input type="submit" value="OK">';
}

function StartRenameCat(spanId, controlId, catId) {
    document.getElementById('inputHolder').innerHTML =
        '<input type="hidden" name="FavoritesServerControlCommand" value="RenameCategory">' +
        '<input type="hidden" name="CategoryID" value="' + catId + '">' +
        '<input type="hidden" name="' + controlId + '">';
    var span = document.getElementById(spanId);
    var name = span.textContent;
    span.innerHTML = '<input name="NewCategoryName"> <input type="submit" value="OK">';
    span.firstChild.value = name;
}

function StartRename(anchorId, controlId, favId) {
    document.getElementById('inputHolder').innerHTML =
        '<input type="hidden" name="FavoritesServerControlCommand" value="RenameFavorite">' +
        '<input type="hidden" name="FavoriteID" value="' + favId + '">' +
        '<input type="hidden" name="' + controlId + '">';
    var anchor = document.getElementById(anchorId);
    var span = document.createElement('span');
    span.innerHTML = '<input name="NewFavoriteName"> <input type="submit" value="OK">';
    span.firstChild.value = anchor.textContent;
    anchor.parentNode.replaceChild(span, anchor);
}

// ondragstart of a favorite's icon.
function HandleDrag() {
    var e = window.event;
    gsInFavCtrlDrag = e.target.getAttribute('FavID');
    e.dataTransfer.setData('Text', gsInFavCtrlDrag);
    e.dataTransfer.effectAllowed = 'copyMove';
}

// ondragenter and ondragover of a folder's cell: lets it take a favorite; Ctrl copies.
function CancelDefault() {
    var e = window.event;
    if (gsInFavCtrlDrag) {
        e.dataTransfer.dropEffect = e.ctrlKey ? 'copy' : 'move';
        e.preventDefault();
    }
}

// ondrop of a folder's cell: moves the dragged favorite into the folder, or copies it with Ctrl.
function HandleDrop(controlId) {
    var e = window.event;
    e.preventDefault();
    if (!gsInFavCtrlDrag) return;
    var holder = document.getElementById('inputHolder');
    holder.innerHTML =
        '<input type="hidden" name="FavoritesServerControlCommand" value="' + (e.ctrlKey ? 'CopyFavorite' : 'MoveFavorite') + '">' +
        '<input type="hidden" name="FavID" value="' + parseInt(gsInFavCtrlDrag, 10) + '">' +
        '<input type="hidden" name="CatID" value="' + parseInt(e.target.getAttribute('CatID'), 10) + '">' +
        '<input type="hidden" name="' + controlId + '">';
    gsInFavCtrlDrag = false;
    var form = holder;
    while (form.tagName != 'FORM') form = form.parentNode;
    form.submit();
}
