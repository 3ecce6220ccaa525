''' <summary>
''' Modal dialog for editing textures, writing to Texture_Def.txt and Lines_Def.txt in the
''' application folder. The user picks a texture, sets its size, uniform flag and list position, and
''' can add, change or delete a named line style. Shared fields hold the working values: the text
''' boxes parse into them when they lose focus, and EnableControls reads them to decide whether Go
''' is allowed. Choosing a texture loads its sizes, pixel dimensions and style list, and choosing a
''' style loads start, width and orientation. Go or Delete rewrites the files, rebuilds the combo
''' box and reselects the edited texture.
''' </summary>
Public Class TextureEditor

    Const LINEDEF_NONE As String = "None"

    ''' <summary>
    ''' Set only by Open, which replaces it with a fresh form on each call.
    ''' </summary>
    Private Shared frmTextureEditor As TextureEditor = Nothing ' invalid value
    ''' <summary>
    ''' Texture names from Texture_Def.txt in file order, with everything from the first "|"
    ''' removed; used to tell which textures have a definition and to bound list positions.
    ''' </summary>
    Private Shared listTextureDef As New List(Of String)

    Private Shared iTextureDef As Integer = -1

    ''' <summary>
    ''' Divisor from metres to the displayed unit: the displayed value is metres / kSize, and a
    ''' typed value times kSize gives metres again.
    ''' </summary>
    Private Shared kSize As Single = 1

    ''' <summary>
    ''' Pixel size of the selected texture's display bitmap; one of the two becomes
    ''' nPixels_LineDef_Max, depending on orientation.
    ''' </summary>
    Private Shared nTextureWidth_Pixels As Integer = 0
    Private Shared nTextureHeight_Pixels As Integer = 0
    ''' <summary>
    ''' Sizes are always held in metres, whatever unit is displayed.
    ''' </summary>
    Private Shared nTextureWidth_M As Single = 0
    Private Shared nTextureHeight_M As Single = 0
    ''' <summary>
    ''' Pixel offset and width (or height) of the current line style, checked against
    ''' nPixels_LineDef_Max.
    ''' </summary>
    Private Shared nPixels_Start As Integer = 0
    Private Shared nPixels_WH As Integer = 0
    ''' <summary>
    ''' Limit for start plus width: the texture height when horizontal orientation is checked, the
    ''' width otherwise; also written as the last field of a Lines_Def.txt row.
    ''' </summary>
    Private Shared nPixels_LineDef_Max As Integer = 0
    ''' <summary>
    ''' 1-based position among this texture's line styles; 0 means no style is chosen.
    ''' </summary>
    Private Shared nInsert_Line As Integer
    ''' <summary>
    ''' 1-based row in Texture_Def.txt where Go inserts the texture.
    ''' </summary>
    Private Shared nInsert_Texture As Integer
    ''' <summary>
    ''' Number of well-formed rows in Texture_Def.txt at the last reload; caps the default list
    ''' position.
    ''' </summary>
    Private Shared nTextures_Defined As Integer = 0

    ''' <summary>
    ''' open the Texture Editor as a modal dialog
    ''' </summary>
    Friend Shared Function Open() As Boolean

        ' ShowDialog blocks until the form closes, and then the form is disposed; no value is
        ' assigned, so the Boolean result is False.
        frmTextureEditor = New TextureEditor
        frmTextureEditor.ShowDialog()
        frmTextureEditor.Dispose()

    End Function

    ''' <summary>
    ''' initialize values on opening Texture Editor
    ''' </summary>
    Private Sub Main_Panel_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Raw rows of Texture_Def.txt, used only for the existence check at the end of Load.
        Dim ListTextureLineDef As New List(Of String) ' list of texture line def

        Text = "SYRITIA-GP (Version 2.2.23) Texture Editor"

        ' The combo box is filled first so that defined names can be compared with its items
        ' below.
        LoadTextureCB()

        ReadTextFile_List(Application.StartupPath & "\Texture_Def.txt", ListTextureLineDef)

        ' With None selected and no texture chosen, EnableControls leaves only the texture combo
        ' usable; checking feet also fires rbDim_CheckedChanged, which sets kSize.
        cbStyle.Text = LINEDEF_NONE
        rbDim_Ft.Checked = True
        EnableControls()

        For Each line_def As String In ListTextureLineDef
            Dim iSeparator As Integer = line_def.IndexOf("|")
            ' Rows with no "|" or a leading "|" are ignored. Combo items carry " (No Def)" only
            ' for undefined names, so an exact name match fails only when a defined texture is
            ' absent from the list; Exit For shows the message once.
            If iSeparator > 0 AndAlso cbTexture.Items.IndexOf(line_def.Substring(0, iSeparator).Trim) < 0 Then
                MsgBox("One or more textures defined in Textures_Def.txt do not exist in the Textures and/or Textures_Dpy folders") : Exit For
            End If
        Next

    End Sub

    ''' <summary>
    ''' create a new combo box for the texture editor
    ''' </summary>
    Private Sub LoadTextureCB()

        ' Set by MakeTextureList; a True value triggers the message about non-24-bit files.
        Dim bAllTexturesOk As Boolean = False ' "true" => there are file not 24-bits
        Dim sTextureName As String
        Dim iLineDef As Integer
        Dim iSeparator As Integer

        'create new list of textures
        MakeTextureList(listTexture, True, bAllTexturesOk)

        ' handle 8-bit textures (display only error message)
        If bAllTexturesOk Then
            MsgBox("One or more textures in your SYRITIA\Textures_Dpy folder are not 24-bit format and are not included.")
        End If

        ' Append LineDefs
        GetLineDefs(listTexture)

        ' clear list
        listTextureDef.Clear()

        ' Load list from file (with line orientation stored)
        ReadTextFile_List(Application.StartupPath & "\Texture_Def.txt", listTextureDef)

        ' Remove orientation info and place back in list
        iLineDef = 0
        ' The index advances only when a row is kept; after RemoveAt the next row slides into the
        ' same index, so no row is skipped.
        While iLineDef < listTextureDef.Count
            iSeparator = listTextureDef(iLineDef).IndexOf("|")

            If iSeparator > 0 Then
                ' Keeps only the trimmed name: "Grass | 10F | 5F | True" becomes "Grass".
                listTextureDef(iLineDef) = listTextureDef(iLineDef).Substring(0, iSeparator).Trim
                iLineDef += 1
            Else
                listTextureDef.RemoveAt(iLineDef)
            End If

        End While

        ' Malformed rows were dropped, so this counts only well-formed definitions.
        nTextures_Defined = listTextureDef.Count

        ' populate the combo box with textures' names
        cbTexture.Items.Clear()

        ' Items follow listTexture one-for-one, so cbTexture.SelectedIndex indexes listTexture
        ' directly in the other handlers.
        For Each Texture As Texture In listTexture
            sTextureName = Texture.Name

            ' The match is exact and case-sensitive; names not found get the " (No Def)" suffix,
            ' which the position, Go and Delete handlers strip again.
            If listTextureDef.IndexOf(sTextureName) < 0 Then
                sTextureName += " (No Def)"
            End If

            cbTexture.Items.Add(sTextureName)

        Next

    End Sub

    ''' <summary>
    ''' Turn on or off the relevant controls.
    '''  This logic is hairy, possibly some of it is counter intuitive, but seems to work !
    ''' </summary>
    Private Sub EnableControls()
        ' bAll starts as "a texture is chosen" and is narrowed further below.
        Dim bAll As Boolean = cbTexture.SelectedIndex >= 0

        gbUniform.Enabled = bAll
        gbDim.Enabled = bAll
        lblWidth.Enabled = bAll
        tbWidth.Enabled = bAll
        lblHeight.Enabled = bAll
        tbHeight.Enabled = bAll

        lblListPosn_Texture.Enabled = bAll
        tbListPosn_Texture.Enabled = bAll

        lblPatternDef.Enabled = bAll
        cbStyle.Enabled = bAll

        ' Style-specific controls need both a texture and a style other than None.
        bAll = bAll And Not cbStyle.Text.Equals(LINEDEF_NONE)
        lblStart.Enabled = bAll
        tbStart.Enabled = bAll
        lblWH.Enabled = bAll
        tbWH.Enabled = bAll
        lblListPosn_Line.Enabled = bAll
        tbListPosn_Line.Enabled = bAll
        gbOrient.Enabled = bAll

        ' Go needs a texture, a position from 1 to listTexture.Count, and, when a style is named,
        ' start of 0 or more, width above 0, start plus width at most the limit, and a line
        ' position. Example: on 64 px, start 60 with width 4 passes; width 5 does not.
        btnGo.Enabled = (cbTexture.SelectedIndex >= 0 AndAlso nInsert_Texture > 0 And
            nInsert_Texture <= listTexture.Count) AndAlso
            (cbStyle.Text.Equals(LINEDEF_NONE) OrElse (nPixels_Start >= 0 And nPixels_WH > 0 And nPixels_Start + nPixels_WH <= nPixels_LineDef_Max And nInsert_Line > 0))

        ' Delete needs only a texture; cbStyle decides whether a texture or a line style is
        ' deleted.
        btnDelete.Enabled = cbTexture.SelectedIndex >= 0
    End Sub


    ''' <summary>
    ''' the user chooses a texture from the list and the controls are loaded with the values (if line defined)
    ''' </summary>
    Private Sub cbTextures_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbTexture.SelectedIndexChanged

        ' SelectedIndex is -1 when the list is cleared or reset after Go or Delete, and only the
        ' controls are refreshed then.
        If cbTexture.SelectedIndex >= 0 Then
            Dim tx As Texture = listTexture(cbTexture.SelectedIndex)

            ' handle width and orientation
            nTextureWidth_M = tx.Size_M.Width

            ' The Using block releases the bitmap file once its pixel width has been read.
            Using bmp As New System.Drawing.Bitmap(Application.StartupPath & "/Textures_Dpy/" & tx.Name & ".bmp")
                nTextureWidth_Pixels = bmp.Width
            End Using
            ' Example: 3.04801 m with feet selected shows as 10.
            tbWidth.Text = (nTextureWidth_M / kSize).ToString

            ' handle height and orientation
            nTextureHeight_M = tx.Size_M.Height
            ' The same file is opened again to read the pixel height.
            Using bmp As New System.Drawing.Bitmap(Application.StartupPath & "/Textures_Dpy/" & tx.Name & ".bmp")
                nTextureHeight_Pixels = bmp.Height
            End Using

            tbHeight.Text = (nTextureHeight_M / kSize).ToString

            ' Set the uniform / non-uniform selection
            rbUniform_Yes.Checked = tx.Uniform
            rbUniform_No.Checked = Not tx.Uniform

            '' handle listpos of texture
            nInsert_Texture = Math.Min(cbTexture.SelectedIndex, nTextures_Defined) + 1
            tbListPosn_Texture.Text = nInsert_Texture.ToString

            ' Item 0 is always None, so style item k corresponds to LineDefs(k - 1).
            cbStyle.Items.Clear()
            cbStyle.Items.Add(LINEDEF_NONE)

            ' Populates cbStyle with line orientation
            If tx.LineDefs.Count > 0 Then ' Texture has line defs
                For Each line_def As LineDef In listTexture(cbTexture.SelectedIndex).LineDefs
                    cbStyle.Items.Add(line_def.Style) ' populates combo box
                Next
            End If

            ' Starting at None with no line position means Go saves only the texture until a style
            ' is chosen.
            cbStyle.Text = LINEDEF_NONE
            nInsert_Line = 0
        End If

        EnableControls()

    End Sub

    Private Sub rbDim_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbDim_Ft.CheckedChanged, rbDim_M.CheckedChanged

        ' Both radio buttons route here, so kSize always follows whichever one is checked.
        If rbDim_Ft.Checked Then
            kSize = 0.304801
        ElseIf rbDim_M.Checked Then
            kSize = 1.0
        End If
        ' The stored metres are converted again, so switching units changes only the display: 1 m
        ' shows as 1.0 in metres and 3.281 in feet. Empty boxes stay empty.
        If Not tbWidth.Text = "" Then tbWidth.Text = (nTextureWidth_M / kSize).ToString("0.0##")
        If Not tbHeight.Text = "" Then tbHeight.Text = (nTextureHeight_M / kSize).ToString("0.0##")

    End Sub

    Private Sub tbDim_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbWidth.LostFocus, tbHeight.LostFocus

        Dim tb As TextBox = sender

        ' TryParse writes straight into the metres field, and multiplying by kSize turns the typed
        ' display value into metres: 10 typed in feet gives 3.04801. A failed parse leaves the
        ' field at 0 and reaches the message.
        If sender Is tbWidth AndAlso Single.TryParse(tbWidth.Text, nTextureWidth_M) AndAlso nTextureWidth_M >= 0 Then
            nTextureWidth_M = nTextureWidth_M * kSize

        ElseIf sender Is tbHeight AndAlso Single.TryParse(tbHeight.Text, nTextureHeight_M) AndAlso nTextureHeight_M >= 0 Then
            nTextureHeight_M = nTextureHeight_M * kSize
        Else
            ' Focus goes back to the box that lost it so the entry can be corrected.
            MsgBox("Invalid entry.  Must be 0 or positive.") : tb.Focus()
        End If

        EnableControls()

    End Sub

    Private Sub tbDim_Enter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbWidth.KeyDown, tbHeight.KeyDown, tbStart.KeyDown
        ' Moving focus away with Enter triggers the LostFocus validation of the box.
        If e.KeyCode = Keys.Enter Then cbTexture.Focus()

    End Sub

    Private Sub cbStyle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStyle.SelectedIndexChanged

        ' Reset on every change; only choosing a real style switches the label to the line-style
        ' wording.
        btnDelete.Text = "Delete Texture"

        If cbStyle.SelectedIndex >= 0 Then
            Dim LineDef As LineDef
            If cbStyle.Text.Equals(LINEDEF_NONE) Then
                LineDef = New LineDef
                nInsert_Line = 0
                tbListPosn_Line.Text = ""
            Else
                ' Minus one because item 0 is None.
                LineDef = listTexture(cbTexture.SelectedIndex).LineDefs(cbStyle.SelectedIndex - 1)
                nInsert_Line = cbStyle.SelectedIndex
                tbListPosn_Line.Text = nInsert_Line.ToString
                btnDelete.Text = "Delete Line Style"
            End If

            ' Orientation comes from the signs of UV.Y and UV.X. Horizontal takes the start from Y
            ' and is bounded by the texture height; vertical takes it from X and is bounded by the
            ' width.
            rbOrient_H.Checked = LineDef.UV.Y >= 0
            rbOrient_V.Checked = LineDef.UV.X >= 0

            If rbOrient_H.Checked Then
                nPixels_Start = LineDef.UV.Y
                nPixels_LineDef_Max = nTextureHeight_Pixels
            Else
                nPixels_Start = LineDef.UV.X
                nPixels_LineDef_Max = nTextureWidth_Pixels
            End If

            tbStart.Text = nPixels_Start.ToString
            ' Width (or height) of the line style, in pixels.
            nPixels_WH = LineDef.Width
            tbWH.Text = nPixels_WH.ToString


        End If

        EnableControls()
    End Sub

    Private Sub cbStyle_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStyle.TextChanged
        ' Typing a new style name changes Text without selecting an item, so enablement is
        ' refreshed on each keystroke.
        EnableControls()
    End Sub

    Private Sub cbStyle_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbStyle.LostFocus

        ' A typed name not in the list leaves SelectedIndex at -1, and its defaults are filled in.
        ' nInsert_Line keeps its earlier value, so after None, Go waits for a line position entry.
        If cbStyle.SelectedIndex < 0 Then ' new entry....
            rbOrient_H.Checked = False
            rbOrient_V.Checked = True
            nPixels_Start = 0
            tbStart.Text = nPixels_Start.ToString
            nPixels_WH = 1
            tbWH.Text = nPixels_WH.ToString
            tbListPosn_Line.Text = ""

            ' Vertical was just checked, so the limit becomes the texture width.
            If rbOrient_H.Checked Then
                nPixels_LineDef_Max = nTextureHeight_Pixels
            Else
                nPixels_LineDef_Max = nTextureWidth_Pixels
            End If
        End If

        EnableControls()

    End Sub

    Private Sub cbPattern_Enter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles cbStyle.KeyDown

        ' Moving focus away fires cbStyle_LostFocus, which sets up a newly typed style.
        If e.KeyCode = Keys.Enter Then cbTexture.Focus()

    End Sub

    Private Sub tbWH_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbStart.LostFocus, tbWH.LostFocus

        Dim tb As TextBox = sender
        Dim sError As String = ""

        ' Checks run in order: parse and sign, then the limit, then the combined sum. Or evaluates
        ' both sides, and a failed parse stores 0. On 64 px, start 63 passes and 64 fails, while
        ' width must keep start plus width at 64 or less.
        If (sender Is tbStart AndAlso (Not Integer.TryParse(tbStart.Text, nPixels_Start) Or nPixels_Start < 0)) _
            OrElse (sender Is tbWH AndAlso (Not Integer.TryParse(tbWH.Text, nPixels_WH) Or nPixels_WH <= 0)) Then

            ' " or 0" is added only for the start box, where 0 is allowed.
            sError = "Invalid entry.  Must be a positive integer" & IIf(sender Is tbStart, " or 0", _
                "").ToString & "."

        ElseIf (sender Is tbStart AndAlso nPixels_Start >= nPixels_LineDef_Max) OrElse _
                (sender Is tbWH AndAlso nPixels_WH + nPixels_Start > nPixels_LineDef_Max) Then
            sError = "Invalid entry.  Must be less than the texture " & IIf(rbOrient_H.Checked, "height", "width").ToString & "."

        ElseIf Not DimsOK() Then
            sError = "*" ' to suppress following dialog ("DimsOK" already generated one)
        End If

        ' The "*" case came from DimsOK, which has already warned if the sum is too large.
        If Not sError = "*" Then MsgBox(sError)

        EnableControls()

    End Sub

    Private Sub tbWH_Enter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbStart.KeyDown, tbWH.KeyDown

        ' Moving focus away with Enter runs the LostFocus range checks.
        If e.KeyCode = Keys.Enter Then cbStyle.Focus()

    End Sub

 
    ''' <summary>
    ''' Switching orientation swaps the limit and checks the current values again, warning only.
    ''' Example: a 128x64 texture with start 60 and width 10 warns under horizontal (limit 64) but
    ''' not under vertical (limit 128).
    ''' </summary>
    Private Sub rbOrient_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbOrient_H.Click, rbOrient_V.Click

        If rbOrient_H.Checked Then
            nPixels_LineDef_Max = nTextureHeight_Pixels
        Else
            nPixels_LineDef_Max = nTextureWidth_Pixels
        End If
        DimsOK()

        EnableControls()

    End Sub

    ''' <summary>
    ''' Warns when start plus width exceeds the limit. It has no Return, so it yields False on every
    ''' path; tbWH_LostFocus relies on that to set "*" and skip its own message box when the entry
    ''' is otherwise valid.
    ''' </summary>
    Private Function DimsOK() As Boolean

        If nPixels_WH + nPixels_Start > nPixels_LineDef_Max Then
            MsgBox("The sum of the Start Pixel offset and the Width / Height exceeds the texture size")
        End If

    End Function

    Private Sub tbListPosn_Texture_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
         Handles tbListPosn_Texture.LostFocus

        Dim sName As String = cbTexture.Text
        ' The suffix is removed so the name can be looked up in listTextureDef.
        If sName.EndsWith(" (No Def)") Then sName = sName.Substring(0, sName.Length - " (No Def)".Length)

        ' A blank entry skips the checks and keeps the previous nInsert_Texture. The upper bound
        ' is the defined count, plus one if the texture is not yet defined: with 5 rows, a defined
        ' texture may take 1 to 5 and a new one 1 to 6.
        If Not tbListPosn_Texture.Text = "" AndAlso
            (Not Integer.TryParse(tbListPosn_Texture.Text, nInsert_Texture) Or nInsert_Texture <= 0 Or
                nInsert_Texture > nTextures_Defined + CInt(IIf(listTextureDef.IndexOf(sName) < 0, 1, 0))) Then

            MsgBox("Invalid entry.  Must be a positive integer less than or equal to the number of entries in ""Texture_Def.txt"" plus one (if not already in that file).")
            tbListPosn_Texture.Focus()

        End If

        EnableControls()

    End Sub

    Private Sub tbListPosn_Line_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles tbListPosn_Line.LostFocus

        Dim tb As TextBox = sender

        ' If cbStyle.Text is an existing item, the bound is Items.Count - 1 (None excluded); a new
        ' name may go one past. Example: None plus 3 styles allows 1 to 3 for an existing style
        ' and 1 to 4 for a new one.
        If Not tbListPosn_Line.Text = "" AndAlso (Not Integer.TryParse(tbListPosn_Line.Text, nInsert_Line) Or
             nInsert_Line <= 0 Or nInsert_Line > cbStyle.Items.Count + CInt(IIf(cbStyle.Items.IndexOf(cbStyle.Text) < 0, 0, -1))) Then
            MsgBox("Invalid entry.  Must be a positive integer less than or equal to the number of entries in the list plus one (if new).")
            tbListPosn_Line.Focus()

        End If

        EnableControls()

    End Sub

    Private Sub tbListPosn_Enter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles tbListPosn_Texture.KeyDown, tbListPosn_Line.KeyDown

        ' Focus moves to Cancel without clicking it, so only the LostFocus validation runs.
        If e.KeyCode = Keys.Enter Then btnCancel.Focus()

    End Sub

    ''' <summary>
    ''' Shared by Go and Delete and told apart by sender; both paths end by reloading the list and
    ''' reselecting the texture.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click, btnDelete.Click

        Dim sListDef As New List(Of String)
        Dim sFields() As String
        Dim sToken As String
        Dim i As Integer
        Dim iSep As Integer
        Dim iLine As Integer

        Dim cSizeUnits As Char
        Dim sOrientation As String

        Dim nInsert_Line_Save As Integer
        Dim sOfText As String

        Dim sTextureName As String = cbTexture.Text
        If sTextureName.EndsWith(" (No Def)") Then sTextureName = sTextureName.Substring(0, sTextureName.Length - " (No Def)".Length)

        ' **********
        ' GO button
        ' **********

        If sender Is btnGo Then

            ' The unit letter is stored after each size so the file records the unit it was typed
            ' in.
            If rbDim_Ft.Checked Then
                cSizeUnits = "F"
            Else
                cSizeUnits = "M"
            End If

            ' retrieve file and strip off blank lines (no need to retain those)
            If ReadTextFile_List(Application.StartupPath & "\Texture_Def.txt", sListDef) > 0 Then

                ' Scans from the bottom, dropping blank rows as it goes, and stops at the last row
                ' whose name matches case-insensitively; i ends at that row or -1.
                i = sListDef.Count - 1
                While i >= 0
                    If Not sListDef(i) = "" Then
                        iSep = sListDef(i).IndexOf("|")
                        If iSep > 0 AndAlso sTextureName.Equals(sListDef(i).Substring(0, iSep).Trim, System.StringComparison.OrdinalIgnoreCase) Then Exit While
                    Else
                        sListDef.RemoveAt(i)
                    End If
                    i -= 1
                End While

                ' The old row is removed so the texture is replaced instead of listed twice.
                If i >= 0 Then sListDef.RemoveAt(i)
                ' Removing the old entry first shifts later rows up by one, so inserting at the
                ' requested position minus one places it there. Example: old entry at index 1 and
                ' position 4 requested: it is reinserted at index 3 and becomes the fourth row.
                i = nInsert_Texture - 1
                ' Row format: name|width+unit|height+unit|uniform flag, e.g.
                ' "Grass|10.0F|5.0F|True".
                sListDef.Insert(i, sTextureName & "|" & tbWidth.Text & cSizeUnits & "|" & tbHeight.Text & cSizeUnits & _
                    "|" & rbUniform_Yes.Checked.ToString)
                ' Lines_Def.txt is touched only after Texture_Def.txt is written.
                If WriteTextFile_List(Application.StartupPath & "\Texture_Def.txt", sListDef) Then

                    ' at this point no need to update (and save) the Lines_Def file if LineDef list is empty
                    If Not cbStyle.Text.Equals(LINEDEF_NONE) Then

                        sListDef.Clear()
                        If ReadTextFile_List(Application.StartupPath & _
                                 "\Lines_Def.txt", sListDef) > 0 Then

                            ' Same bottom-up search, matching the style in the first field and the
                            ' texture in the second; the one row found is removed so the edit
                            ' replaces it.
                            i = sListDef.Count - 1
                            While i >= 0
                                iSep = sListDef(i).IndexOf("|")
                                If iSep > 0 AndAlso cbStyle.Text.Equals(sListDef(i).Substring(0, iSep).Trim, System.StringComparison.OrdinalIgnoreCase) Then
                                    sToken = sListDef(i).Substring(iSep + 1).Trim
                                    iSep = sToken.IndexOf("|")
                                    If iSep > 0 AndAlso sTextureName.Equals(sToken.Substring(0, iSep).Trim, System.StringComparison.OrdinalIgnoreCase) Then Exit While
                                End If
                                i -= 1
                            End While

                            If i >= 0 Then sListDef.RemoveAt(i)
                            ' A horizontal line stores its start as "V=", a vertical one as "U=".
                            If rbOrient_H.Checked Then
                                sOrientation = "V="
                            Else
                                sOrientation = "U="
                            End If
                            ' iLine is one more than the number of rows of this texture passed so
                            ' far.
                            iLine = 1
                            i = 0
                            ' Advances past the first nInsert_Line - 1 entries belonging to this
                            ' texture. Example: nInsert_Line = 3 stops just after its second
                            ' entry; nInsert_Line = 1 inserts at the top of the file. The scan
                            ' never goes beyond the end of the list.
                            While iLine < nInsert_Line And i < sListDef.Count
                                ' Takes the second "|" field (the texture name); a row without
                                ' separators is compared whole.
                                sToken = sListDef(i)
                                iSep = sToken.IndexOf("|")
                                If iSep >= 0 Then sToken = sToken.Substring(iSep + 1)
                                iSep = sToken.IndexOf("|")
                                If iSep >= 0 Then sToken = sToken.Substring(0, iSep).Trim
                                If sToken.Equals(sTextureName, System.StringComparison.OrdinalIgnoreCase) Then
                                    iLine += 1
                                End If
                                i += 1
                            End While

                            ' Row format: style | texture | V= or U= start | width | limit, e.g.
                            ' "Edge | Grass | V=60 | 4 | 64".
                            sListDef.Insert(i, cbStyle.Text & " | " & sTextureName & " | " & sOrientation _
                                & tbStart.Text & " | " & tbWH.Text & " | " & nPixels_LineDef_Max.ToString)
                            WriteTextFile_List(Application.StartupPath & _
                                 "\Lines_Def.txt", sListDef)

                        End If
                    End If
                End If
            End If ' successful read of texture_def.txt

        Else  ' also delete line definition/texture
            '*************
            ' DELETE button
            ' ************
            If cbStyle.Text.Equals(LINEDEF_NONE) Then
                sOfText = "texture """ & sTextureName & """ and all its line style definitions (if any)"
            Else
                sOfText = "line style definition """ & cbStyle.Text & """"
            End If
            ' Cancel leaves the files and bitmaps untouched.
            If MsgBox("Please confirm you wish to delete " & sOfText & ".", vbOKCancel) = vbOK Then


                If cbStyle.Text.Equals(LINEDEF_NONE) Then
                    ' Only a texture deletion removes the bitmap files; deleting a line style
                    ' leaves them.
                    DeleteFile(Application.StartupPath & "\Textures\" & sTextureName & ".bmp", True) 'throw away errors
                    DeleteFile(Application.StartupPath & "\Textures_Dpy\" & sTextureName & ".bmp", True) 'throw away errors

                    If ReadTextFile_List(Application.StartupPath & "\Texture_Def.txt", sListDef) > 0 Then

                        ' Unlike Go, this removes every matching row and keeps blank rows.
                        i = sListDef.Count - 1
                        While i >= 0
                            sFields = Split(sListDef(i), "|")
                            If sFields.Count >= 1 AndAlso sFields(0).Trim.Equals(sTextureName, System.StringComparison.OrdinalIgnoreCase) Then

                                sListDef.RemoveAt(i)
                            End If


                            i -= 1
                        End While

                        ' The file is rewritten even when nothing matched.
                        WriteTextFile_List(Application.StartupPath & "\Texture_Def.txt", sListDef)

                    End If
                End If

                ' also delete line style definition/s

                sListDef.Clear()
                ' Runs for both kinds of deletion, removing either all of the texture's styles or
                ' the chosen one.
                If ReadTextFile_List(Application.StartupPath & _
                    "\Lines_Def.txt", sListDef) > 0 Then

                    i = sListDef.Count - 1
                    While i >= 0

                        sFields = Split(sListDef(i), "|")
                        If sFields.Count >= 2 Then
                            ' With no style chosen, every line style of the texture is removed;
                            ' otherwise every entry of this texture whose style name matches is
                            ' removed.
                            If (cbStyle.Text.Equals(LINEDEF_NONE) AndAlso sFields(1).Trim.Equals(sTextureName, System.StringComparison.OrdinalIgnoreCase)) OrElse (
                                (Not cbStyle.Text.Equals(LINEDEF_NONE) AndAlso (sFields(0).Trim.Equals(cbStyle.Text, System.StringComparison.OrdinalIgnoreCase)) AndAlso sFields(1).Trim.Equals(sTextureName, System.StringComparison.OrdinalIgnoreCase))) Then

                                sListDef.RemoveAt(i)
                            End If
                        End If
                        i -= 1
                    End While
                    WriteTextFile_List(Application.StartupPath & _
                        "\Lines_Def.txt", sListDef)


                End If
            End If
        End If

        ' Saved because reselecting the texture runs cbTextures_SelectedIndexChanged, which resets
        ' nInsert_Line to 0.
        nInsert_Line_Save = nInsert_Line
        ' The reload recomputes the " (No Def)" suffixes and the defined count from the rewritten
        ' file.
        LoadTextureCB()

        cbTexture.SelectedIndex = Math.Min(nInsert_Texture - 1, cbTexture.Items.Count - 1)

        ' Case-sensitive search by name from the end; a deleted texture is not found, leaving i at
        ' -1.
        i = listTexture.Count - 1
        While i >= 0
            If listTexture(i).Name.Equals(sTextureName) Then Exit While
            i -= 1
        End While
        ' Clearing to -1 first makes the next assignment a real change, so the handler reloads the
        ' fields even if the index is the same.
        cbTexture.SelectedIndex = -1
        If i >= 0 Then
            cbTexture.SelectedIndex = i
            ' The style is restored by position and clamped to the last item. Example: saved 3
            ' with only two styles (3 items) selects index 2.
            cbStyle.SelectedIndex = Math.Min(nInsert_Line_Save, cbStyle.Items.Count - 1)
        End If


    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click

        ' Closes without saving; only Go and Delete write the files.
        Me.Close()

    End Sub

End Class
