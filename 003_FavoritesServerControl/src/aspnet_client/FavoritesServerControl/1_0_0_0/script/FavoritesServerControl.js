// Client script of FavoritesServerControl's edit mode. Each action puts the fields that
// FavoritesServerControl.LoadPostData reads into the inputHolder span, with a field named after
// the control so that ASP.NET hands the post to it; the OK buttons and a drop post the form.

// The FavID of the favorite being dragged; false while none is.
var gsInFavCtrlDrag = false;

// Puts the command, its fields (name, value, ...) and the field named after the control into the
// inputHolder span, and returns the span.
function PutCommand(controlId, command, fields) {
    var html = '<input type="hidden" name="FavoritesServerControlCommand" value="' + command + '">';
    for (var i = 0; i < fields.length; i += 2)
        html += '<input type="hidden" name="' + fields[i] + '" value="' + fields[i + 1] + '">';
    var holder = document.getElementById('inputHolder');
    holder.innerHTML = html + '<input type="hidden" name="' + controlId + '">';
    return holder;
}

function StartNewCat(spanId, catId, controlId) {
    PutCommand(controlId, 'AddCategory', ['ParentID', catId]);
    document.getElementById(spanId).innerHTML =
        'Folder name: <input name="NewFavoritesCategoryName"> <input type="submit" value="OK">';
}

function StartNewFavorite(spanId, catId, controlId) {
    PutCommand(controlId, 'AddFavorite', ['ParentID', catId]);
    document.getElementById(spanId).innerHTML =
        'Name: <input name="FriendlyName"> Address: <input name="FavoritesNewURI" value="http://"> <input type="submit" value="OK">';
}

function StartRenameCat(spanId, controlId, catId) {
    PutCommand(controlId, 'RenameCategory', ['CategoryID', catId]);
    var span = document.getElementById(spanId);
    var name = span.textContent;
    span.innerHTML = '<input name="NewCategoryName"> <input type="submit" value="OK">';
    span.firstChild.value = name;
}

function StartRename(anchorId, controlId, favId) {
    PutCommand(controlId, 'RenameFavorite', ['FavoriteID', favId]);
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
    var form = PutCommand(controlId, e.ctrlKey ? 'CopyFavorite' : 'MoveFavorite',
        ['FavID', parseInt(gsInFavCtrlDrag, 10), 'CatID', parseInt(e.target.getAttribute('CatID'), 10)]);
    gsInFavCtrlDrag = false;
    while (form.tagName != 'FORM') form = form.parentNode;
    form.submit();
}
