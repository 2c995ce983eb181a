Imports System.Web.UI

''' <summary>
''' Holds one saved link's ID, display text, address and nesting depth, and writes it as a single
''' table row into the HTML stream of the owning FavoritesServerControl. Render draws an indent
''' spacer, a link icon and the link text in the first cell. When editing is allowed, it also
''' attaches drag handlers to the icon and adds a second cell with delete and rename icons. Image
''' paths, colours, element IDs and postback references all come from ParentControl. Render emits
''' only a tr, so the caller must already have a table open.
''' </summary>
Public Class Favorite
    Private Const PIXEL_INDENT As Integer = 10
    Private FriendlyName As String
    Private URI As String
    Private ID As Long
    Private Depth As Long

    Friend Sub Render(ByVal writer As System.Web.UI.HtmlTextWriter, ByRef ParentControl As FavoritesServerControl, ByVal IsReadOnly As Boolean)
        'begin the row for the favorite
        writer.AddAttribute(HtmlTextWriterAttribute.Title, "Favorite")
        writer.RenderBeginTag(HtmlTextWriterTag.Tr)

        'begin the first td
        writer.AddAttribute(HtmlTextWriterAttribute.Bgcolor, ParentControl._BackColor)
        writer.RenderBeginTag(HtmlTextWriterTag.Td)

        'render the spacer image
        writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("1ptrans.gif"))
        writer.AddAttribute(HtmlTextWriterAttribute.Height, "1")
        ' The indent grows by PIXEL_INDENT pixels per level, so a favorite at depth 3 gets a
        ' transparent spacer 30 pixels wide.
        writer.AddAttribute(HtmlTextWriterAttribute.Width, CStr(Depth * PIXEL_INDENT))
        writer.RenderBeginTag(HtmlTextWriterTag.Img)
        writer.RenderEndTag()
        '/img

        'render the favorite icon
        writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("html.gif"))
        writer.AddAttribute("hspace", "5")
        writer.AddAttribute(HtmlTextWriterAttribute.Align, "absmiddle")
        ' FavID and the drag handlers are emitted only when editable, so read-only rows carry no
        ' ID for the client script to move or copy.
        If IsReadOnly = False Then
            writer.AddAttribute("FavID", CStr(ID))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, "drag icon to move favorite, ctrl+drag to copy favorite")
            writer.AddAttribute("onmouseover", "this.style.cursor='hand'")
            writer.AddAttribute("ondragstart", "HandleDrag()")
            writer.AddAttribute("ondragend", "javascript:gsInFavCtrlDrag = false")
        End If
        writer.RenderBeginTag(HtmlTextWriterTag.Img)
        writer.RenderEndTag()
        '/ img

        'render the favorite link
        writer.AddAttribute(HtmlTextWriterAttribute.Id, ParentControl.UniqueName("_FavAnchor_" & ID))
        writer.AddAttribute(HtmlTextWriterAttribute.Target, "_blank")
        ' An address with a script scheme gets no href at all, leaving a text-only anchor; any
        ' other address is written as given.
        If Not IsScriptUri(URI) Then
            writer.AddAttribute(HtmlTextWriterAttribute.Href, URI)
        End If
        writer.RenderBeginTag(HtmlTextWriterTag.A)
        writer.WriteEncodedText(FriendlyName)
        writer.RenderEndTag()
        '/a

        'end the first td
        writer.RenderEndTag()

        If IsReadOnly = False Then
            'begin the second td for the delete, align it to the right
            writer.AddAttribute(HtmlTextWriterAttribute.Align, "right")
            writer.AddAttribute(HtmlTextWriterAttribute.Bgcolor, ParentControl._BackColor)
            writer.RenderBeginTag(HtmlTextWriterTag.Td)

            'render the delete favorite icon
            writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("icon_delete16.gif"))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, "Click to delete this favorite.")
            writer.AddAttribute("hspace", "5")
            writer.AddAttribute("onmouseover", "this.style.cursor='hand'")
            ' Delete posts back to ParentControl with the favorite's ID appended to the argument,
            ' e.g. DeleteFavorite&42, while rename below starts in client script instead.
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, ParentControl.Page.GetPostBackEventReference(ParentControl, "DeleteFavorite&" & ID))
            writer.RenderBeginTag(HtmlTextWriterTag.Img)
            writer.RenderEndTag()
            '/img

            'render the rename favorite icon
            writer.AddAttribute(HtmlTextWriterAttribute.Src, ParentControl.ImagePath("icon_rename16.gif"))
            writer.AddAttribute(HtmlTextWriterAttribute.Title, "Click to rename this favorite.")
            writer.AddAttribute("hspace", "5")
            writer.AddAttribute("onmouseover", "this.style.cursor='hand'")
            ' StartRename is given the same anchor ID built for the link above, so both UniqueName
            ' calls must keep the same _FavAnchor_ prefix.
            writer.AddAttribute(HtmlTextWriterAttribute.Onclick, "StartRename('" & ParentControl.UniqueName("_FavAnchor_" & ID) & "', '" & ParentControl.UniqueID & "', '" & ID & "')")
            writer.RenderBeginTag(HtmlTextWriterTag.Img)
            writer.RenderEndTag()
            '/img

            'end td 2
            writer.RenderEndTag()
        End If

        'end the row
        writer.RenderEndTag()
        '/tr
    End Sub

    ''' <summary>
    ''' Drops every whitespace and control character, lowercases the rest, then tests for a
    ''' javascript: or vbscript: prefix; e.g. " Java Script:x" becomes "javascript:x" and matches.
    ''' Nothing returns False.
    ''' </summary>
    Private Shared Function IsScriptUri(ByVal value As String) As Boolean
        If value Is Nothing Then Return False
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In value
            If Not Char.IsWhiteSpace(ch) AndAlso Not Char.IsControl(ch) Then sb.Append(ch)
        Next
        Dim s As String = sb.ToString().ToLowerInvariant()
        Return s.StartsWith("javascript:") OrElse s.StartsWith("vbscript:")
    End Function

    ''' <summary>
    ''' Category creates these with its own depth plus one as FavDepth.
    ''' </summary>
    Friend Sub New(ByVal FavID As Long, ByVal FavFriendlyName As String, ByVal FavURI As String, ByVal FavDepth As Long)
        ID = FavID
        FriendlyName = FavFriendlyName
        URI = FavURI
        Depth = FavDepth
    End Sub
End Class
