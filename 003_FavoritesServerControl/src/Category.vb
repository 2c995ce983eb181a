Imports System.Web.UI
Imports System.Xml

''' <summary>
''' Builds one folder of the tree from an XML node and renders it, together with everything beneath
''' it, as table rows. The constructor reads the CatID, CatName, Favorite and Category children of
''' the node. It recurses for each subfolder with the depth plus one, and takes each folder's open
''' state from a per-folder cookie. Render writes the folder row and, when editable, a row of action
''' icons followed by an extra row holding their target span. Only while IsExpanded does it go on to
''' write its favorites and then its subfolders. ParentControl supplies colours, image paths, unique
''' names and postback references throughout.
''' </summary>
Public Class Category
    Private Name As String
    ''' <summary>
    ''' Stays Nothing until the first subfolder node is read, then grows by one per node, in
    ''' document order.
    ''' </summary>
    Friend Categories() As Category
    Private Favorites() As Favorite
    ''' <summary>
    ''' Set from the cookie when CatID is read; when False, Render skips every child row.
    ''' </summary>
    Friend IsExpanded As Boolean
    ''' <summary>
    ''' Taken from CatID and stays 0 if the node has none; it is part of every element ID, cookie
    ''' name and postback argument built here.
    ''' </summary>
    Friend ID As Long
    Private Depth As Long
    Private Const PIXEL_INDENT As Integer = 10

    Friend Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter, ByRef ParentControl As FavoritesServerControl, ByVal IsReadOnly As Boolean)
        'begin the row for the category
        writer.RenderBeginTag(HtmlTextWriterTag.Tr)

        'begin the td for the category
        writer.AddAttribute("CatID", CStr(ID))
        If IsReadOnly = False Then
            writer.AddAttribute("ondragenter", "CancelDefault()")
            writer.AddAttribute("ondragover", "CancelDefault()")
            writer.AddAttribute("ondrop", "HandleDrop('" & ParentControl.UniqueID & "')")
        End If
        writer.AddAttribute(HtmlTextWriterAttribute.Bgcolor, ParentControl._BackColor)
        writer.RenderBeginTag(HtmlTextWriterTag.Td)

        'render the spacer image
        writer.AddAttribute("CatID", CStr(ID))
        writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("1ptrans.gif"))
        writer.AddAttribute(HtmlTextWriterAttribute.Height, "1")
        ' Uses the same 10-pixel-per-level indent as Favorite: a folder at depth 2 gets a 20-pixel
        ' spacer, and its favorites, at depth 3, get 30 pixels.
        writer.AddAttribute(HtmlTextWriterAttribute.Width, CStr(Depth * PIXEL_INDENT))
        writer.RenderBeginTag(HtmlTextWriterTag.Img)
        writer.RenderEndTag()
        '/img

        'begin the link for expanding/collapsing the contents of the category
        If IsExpanded = True Then
            writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("folderopen.gif"))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, "Click to collapse the contents of this folder")
        Else
            writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("folder.gif"))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, "Click to expand the contents of this folder")
        End If
        writer.AddAttribute("CatID", CStr(ID))
        writer.AddAttribute("hspace", "5")
        writer.AddAttribute(HtmlTextWriterAttribute.Align, "absmiddle")
        writer.AddAttribute("onmouseover", "this.style.cursor='hand'")
        ' This ID joins UniqueID and Cat directly rather than going through UniqueName, unlike the
        ' span and cookie names.
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ParentControl.UniqueID & "Cat" & ID)
        writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "javascript:" & ParentControl.Page.GetPostBackEventReference(ParentControl, "FlipCat&" & ID))
        writer.RenderBeginTag(HtmlTextWriterTag.Img)
        writer.RenderEndTag()
        '/img

        'begin the span for the label
        writer.AddAttribute("CatID", CStr(ID))
        ' StartRenameCat below is given this same CatSpan name, so the two must stay in step.
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ParentControl.UniqueName("CatSpan" & ID))
        writer.RenderBeginTag(HtmlTextWriterTag.Span)
        writer.WriteEncodedText(Name)

        'end the category span
        writer.RenderEndTag()

        'end the category td
        writer.RenderEndTag()

        If IsReadOnly = False Then
            'begin the td for the category options
            writer.AddAttribute(HtmlTextWriterAttribute.Bgcolor, ParentControl._BackColor)
            writer.RenderBeginTag(HtmlTextWriterTag.Td)

            'render the add folder icon
            writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("addfolder.gif"))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, "Click to create a new folder")
            writer.AddAttribute("hspace", "5")
            writer.AddAttribute("onmouseover", "this.style.cursor='hand'")
            ' Both add actions pass the _ExCat_ span name to client script; that span is written
            ' in the extra row below, so the names must match.
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "StartNewCat('" & ParentControl.UniqueName("_ExCat_" & ID) & "', '" & ID & "', '" & ParentControl.UniqueID & "')")
            writer.RenderBeginTag(HtmlTextWriterTag.Img)
            writer.RenderEndTag()
            '/img

            'render the allow the new link
            writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("addurl.gif"))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, "Click to add a new Favorite in this folder.")
            writer.AddAttribute("hspace", "5")
            writer.AddAttribute("onmouseover", "this.style.cursor='hand'")
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "StartNewFavorite('" & ParentControl.UniqueName("_ExCat_" & ID) & "', '" & ID & "', '" & ParentControl.UniqueID & "')")
            writer.RenderBeginTag(HtmlTextWriterTag.Img)
            writer.RenderEndTag()
            '/img

            'render the category delete icon
            writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("icon_delete16.gif"))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, "Click to delete this folder.")
            writer.AddAttribute("hspace", "5")
            writer.AddAttribute("onmouseover", "this.style.cursor='hand'")
            ' Delete posts DeleteCategory&ID back to ParentControl, the same way favorites are
            ' deleted.
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, ParentControl.Page.GetPostBackEventReference(ParentControl, "DeleteCategory&" & ID))
            writer.RenderBeginTag(HtmlTextWriterTag.Img)
            writer.RenderEndTag()

            'render the rename category icon
            writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("icon_rename16.gif"))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, "Click to rename this folder.")
            writer.AddAttribute("hspace", "5")
            writer.AddAttribute("onmouseover", "this.style.cursor='hand'")
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "StartRenameCat('" & ParentControl.UniqueName("CatSpan" & ID) & "', '" & ParentControl.UniqueID & "', '" & ID & "')")
            writer.RenderBeginTag(HtmlTextWriterTag.Img)
            writer.RenderEndTag()
            '/img

            'end the category options table cell
            writer.RenderEndTag()

            'end the category table row
            writer.RenderEndTag()

            'begin the row for the new link
            writer.RenderBeginTag(HtmlTextWriterTag.Tr)

            'create an empty cell
            writer.AddAttribute(HtmlTextWriterAttribute.Bgcolor, ParentControl._BackColor)
            ' Spans both cells and holds only an empty span carrying the _ExCat_ ID; this row is
            ' written for every editable folder, whether expanded or not.
            writer.AddAttribute(HtmlTextWriterAttribute.Colspan, "2")
            writer.RenderBeginTag(HtmlTextWriterTag.Td)
            writer.AddAttribute(HtmlTextWriterAttribute.Id, ParentControl.UniqueName("_ExCat_" & ID))
            writer.RenderBeginTag(HtmlTextWriterTag.Span)
            writer.RenderEndTag()

            'end the td and the row
            writer.RenderEndTag()
            writer.RenderEndTag()
        Else
            'end the row for the category
            writer.RenderEndTag()
        End If

        ' Children are written only while expanded, recursively through the same writer, so a
        ' collapsed folder hides its whole subtree.
        If IsExpanded = True Then
            'render the favorites first, because the folders are going to be squeezed in at the very beginning
            If Not Favorites Is Nothing Then
                Dim fav As Favorite
                For Each fav In Favorites
                    fav.Render(writer, ParentControl, IsReadOnly)
                Next
            End If

            'render the categories now
            If Not Categories Is Nothing Then
                Dim cat As Category
                For Each cat In Categories
                    cat.Render(writer, ParentControl, IsReadOnly)
                Next
            End If
        End If
    End Sub

    Friend Sub New(ByVal Node As XmlNode, ByVal CatDepth As Long, ByRef ParentControl As FavoritesServerControl)
        ' Depth is set first because the Favorite and Category children created in the loop use
        ' Depth + 1.
        Depth = CatDepth
        Dim n As XmlNode
        ' Children are handled in document order and unknown names are ignored. A Favorite node
        ' must contain FavID, FavName and FavURI; if one is missing, SelectSingleNode returns
        ' Nothing and reading InnerText throws.
        For Each n In Node.ChildNodes
            'find out what type of node this is
            If n.Name = "CatID" Then
                'category ID
                ID = CType(n.InnerText, Long)

                'we try to store the state of each category in a cookie, so when the user
                'clicks on a folder and refreshes the page he can still see the sub items
                If ParentControl.Page.Request.Cookies.Item(ParentControl.UniqueName("_CatExpanded_" & CType(ID, String))) Is Nothing Then
                    'cookie does not exist, default for that situation is to show the folder expanded
                    IsExpanded = True
                Else
                    'cookie exists, determine state
                    If CType(ParentControl.Page.Request.Cookies.Item(ParentControl.UniqueName("_CatExpanded_" & CType(ID, String))).Value, Boolean) = True Then
                        ' Reached when the cookie value converts to True; a value that is neither
                        ' a Boolean word nor a number makes the conversion throw.
                        IsExpanded = True
                    Else
                        IsExpanded = False
                    End If
                End If
            ElseIf n.Name = "CatName" Then
                'category name
                Name = n.InnerText
            ElseIf n.Name = "Favorite" Then
                'favorite and its metadata
                Dim f As New Favorite(CType(n.SelectSingleNode("FavID").InnerText, Long), n.SelectSingleNode("FavName").InnerText, n.SelectSingleNode("FavURI").InnerText, Depth + 1)
                ' The array grows one slot per favorite: with two entries (upper bound 1), ReDim
                ' Preserve to bound 2 gives three slots, and the new one lands at Length - 1,
                ' which is 2.
                If Favorites Is Nothing Then
                    'this is the first favorite we're adding here
                    ReDim Favorites(0)
                Else
                    'already have favorites, redim the array
                    ReDim Preserve Favorites(Favorites.Length)
                End If
                Favorites(Favorites.Length - 1) = f
            ElseIf n.Name = "Category" Then
                'this is a category node, create a new category object with this data
                Dim c As New Category(n, Depth + 1, ParentControl)
                ' The subfolder is built in full, recursively, before it is appended, so cookies
                ' for its whole subtree are read during this constructor.
                If Categories Is Nothing Then
                    'this is the first sub-category we're adding
                    ReDim Categories(0)
                Else
                    'already have subcategories, redim them
                    ReDim Preserve Categories(Categories.Length)
                End If
                Categories(Categories.Length - 1) = c
            End If
        Next
    End Sub
End Class
