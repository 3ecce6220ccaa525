' Sets up, lays out and runs the settings area of the ground-polygon editor form, including its
' texture, backing-texture, material and line-type combo boxes. On load it reads saved window
' settings and fills the combos from listTexture and listMaterial. It then opens gpObj for editing
' or creation. On closing it writes the settings back, and on closed it clears the shared lists.
' ResizeDialog places the controls from the client size and font height, and runs again on each
' resize and after a texture change. Combo handlers copy selections into gpObj, rebuild geometry
' and redraw with NewBG, while the owner-draw handlers share iCB to show a preview tooltip for the
' highlighted item.
Option Infer On
Option Explicit On
Imports System.Math
Imports ASToFra.Coordinates
Imports SYRITIA_GroundPolys.Common
Imports Common = SYRITIA_GroundPolys.Common

Partial Friend Class GPEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs once when the form loads. Any exception in the setup is caught and reported as a single
    ''' "Problem opening GP Editor" message, so a failure part way through leaves the remaining
    ''' steps undone.
    ''' </summary>
    Private Sub Main_Panel_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim g As Graphics
        Dim gp_NamesList As List(Of String) = New List(Of String)
        Dim sDir As String

        Try

            ' With bNoShow set, the form is built but not shown, and the warning about unusable
            ' textures further down is also skipped.
            Visible = Not bNoShow

            Text = "SYRITIA-GP Ground Poly Editor (Version 2.2.23)"

            ' The label shows the fixed layer range 5 to 62.
            lblLayer.Text = "Layer (" & (5).ToString + " - " + (62).ToString + ")"

            tmrZoom.Stop()

            'Add scroll bars manually to leave a blank box in the lower right hand corner of pbData.
            pbData.Controls.AddRange(New System.Windows.Forms.Control() {sb_H})
            sb_H.Dock = System.Windows.Forms.DockStyle.Bottom
            pbData.Controls.AddRange(New System.Windows.Forms.Control() {sb_V})
            sb_V.Dock = System.Windows.Forms.DockStyle.Right

            'Set drawmode of comboboxes so colors can be used in Texture Tooltip
            cbTexture_Main.DrawMode = DrawMode.OwnerDrawFixed
            cbTexture_Back.DrawMode = DrawMode.OwnerDrawFixed
            cbLineType.DrawMode = DrawMode.OwnerDrawFixed

            'Set ownerdraw on Position tooltip
            tt.OwnerDraw = True

            ' The Textures folder under the application directory is created on first run so later
            ' reads and writes there have a target.
            sDir = Application.StartupPath & "\Textures"
            If Not FolderExists(sDir, False) Then
                My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\Textures")
            End If

            ' Outline polygons reuse the backing width and backing texture controls, so only their
            ' captions change by type.
            If gpObj.Type = GPType.Outline Then
                lblBackWidth.Text = "Outline Width (Ft)"
                lblTexture_Back.Text = "Outline Texture"
            Else
                lblBackWidth.Text = "Backing Width (Ft)"
                lblTexture_Back.Text = "Backing Texture"
            End If


            'Get items from SYRITIA-GP.ini
            GetIniFile()

            'Populate Texture Combo Box
            gp_NamesList.Clear()
            ' Each kept line of Texture_Def.txt is cut to the text before its first "|", trimmed.
            ' For example "Grass | 64" becomes "Grass".
            ReadTextFile_List(Application.StartupPath & "\Texture_Def.txt", gp_NamesList)

            Dim i As Integer
            Dim j As Integer

            i = 0
            ' i advances only when a line is kept. RemoveAt shifts the next line into slot i, so
            ' no line is skipped. A line with no "|", or with "|" as its first character (IndexOf
            ' 0), is dropped.
            Do Until i >= gp_NamesList.Count
                j = gp_NamesList.Item(i).IndexOf("|")
                If j > 0 Then
                    gp_NamesList.Item(i) = gp_NamesList.Item(i).Substring(0, j).Trim
                    i += 1
                Else
                    gp_NamesList.RemoveAt(i)
                End If
            Loop

            ' One Graphics object from pbData measures the texture and material names. The widest
            ' widths are stored for AdjustWidthToText, and the object is disposed after both
            ' loops.
            g = pbData.CreateGraphics
            nWidth_TextureName_Max = 0
            sizeTextureImage_P = New Size(0, 0)
            sizeTexture_M = New Size(0, 0)
            ptTexture = New Point(pbData.Width \ 2, pbData.Height \ 2)

            ' cbTexture_Main receives one item per listTexture entry, in the same order. Later
            ' handlers rely on that by using the combo's SelectedIndex directly as an index into
            ' listTexture.
            For Each Tex As Texture In listTexture
                Dim sName As String = Tex.Name
                ' The " (No Def)" suffix is only a display marker. The selection and draw handlers
                ' strip it again before building a bitmap path.
                If Not Tex.DefOK Then sName &= " (No Def)"
                cbTexture_Main.Items.Add(sName)

                j = g.MeasureString(sName, cbTexture_Main.Font).Width
                If nWidth_TextureName_Max < j Then
                    nWidth_TextureName_Max = j
                End If

                ' Only uniform textures with a nonzero metric size go into the backing combo, so
                ' its indices do not match listTexture. Its handler therefore works from the item
                ' text.
                If Tex.Uniform And (Tex.Size_M <> New SizeF(0, 0)) Then
                    cbTexture_Back.Items.Add(sName)
                End If
            Next

            'Populate Material Combo Box
            GetMaterials(cbMaterial)

            nWidth_MaterialName_Max = 0

            ' A blank material is replaced by "Default" before the search below, so a "Default"
            ' entry in the list gets selected for it.
            If gpObj.Material = "" Then gpObj.Material = "Default"

            Dim t As Integer = listMaterial.Count - 1

            i = 0
            ' This loop assumes cbMaterial holds the materials in listMaterial order, because the
            ' matching index i is used directly as the combo's SelectedIndex. Entries with an
            ' empty name are skipped. If nothing matches, the selection is left as it was.
            Do While i <= t
                If Not listMaterial.Item(i).Name = "" Then
                    j = g.MeasureString(listMaterial.Item(i).Name, cbMaterial.Font).Width
                    If nWidth_MaterialName_Max < j Then
                        nWidth_MaterialName_Max = j
                    End If
                    ' The material name is matched without regard to case.
                    If listMaterial.Item(i).Name.Equals(gpObj.Material, StringComparison.OrdinalIgnoreCase) Then
                        cbMaterial.SelectedIndex = i
                    End If
                End If
                i += 1
            Loop

            If gpObj.Material = "" Then gpObj.Material = "Default"

            g.Dispose()

            ' This runs after GetIniFile, so the form always opens in decimal UV mode whatever the
            ' ini file held.
            rbUV_Decimal.Checked = True
            bUndimensionedLine = False

            'Inform user of textures that are not usable for GPs
            If bNoShow = False And bNot24Bit Then
                MsgBox("One or more textures in your SYRITIA\Textures_Dpy folder are not 24-bit format and are not useable.")
            End If

            ' bEdit chooses between loading an existing object and creating a new one. The undo
            ' list is cleared afterwards so neither setup can be undone.
            If bEdit Then
                EditSYRITIAObject()
            Else
                CreateSYRITIAObject()
            End If

            listUndo.Clear()

            ResizeDialog()

            ClearFunctions()

            EnableControls()

        Catch ex As Exception
            ExMessage("Problem opening GP Editor", "", ex.Message, True)
        End Try

    End Sub

    ''' <summary>
    ''' Settings are applied only when the ini file yields at least one line. Radio buttons fall
    ''' back to metres and pixel UVs unless the stored value is "True" (any case).
    ''' </summary>
    Private Sub GetIniFile()
        Dim sLine As New List(Of String)
        Dim nCenter_X As Integer = -1
        Dim nCenter_Y As Integer = -1

        If ReadTextFile_List(Application.StartupPath & "\SYRITIA-GP.ini", sLine) > 0 Then

            rbFt.Checked = GetIniVar(INI_DIM_FT, sLine).Equals("True", StringComparison.OrdinalIgnoreCase)
            If rbFt.Checked = False Then rbM.Checked = True

            rbUV_Decimal.Checked = GetIniVar(INI_UV_DECIMAL, sLine).Equals("True", StringComparison.OrdinalIgnoreCase)
            If rbUV_Decimal.Checked = False Then rbUV_Pixels.Checked = True

            Integer.TryParse(GetIniVar(INI_STARTUP_X, sLine), nCenter_X)
            Integer.TryParse(GetIniVar(INI_STARTUP_Y, sLine), nCenter_Y)
            Integer.TryParse(GetIniVar(INI_WIDTH, sLine), nClientWidth)
            Integer.TryParse(GetIniVar(INI_HEIGHT, sLine), nClientHeight)

            Integer.TryParse(GetIniVar(INI_DEFAULT_LAYER, sLine), nDefaultLayer)

            ' The saved position and size are used only if the rectangle they form is in view. The
            ' position also needs both coordinates non-negative, and the size needs both sides
            ' larger than MIN_CLIENT_SIZE.
            If RectInView(New Rectangle(nCenter_X, nCenter_Y, nClientWidth, nClientHeight)) Then
                If nCenter_X >= 0 And nCenter_Y >= 0 Then Location = New Point(nCenter_X, nCenter_Y)
                If nClientWidth > MIN_CLIENT_SIZE And nClientHeight > MIN_CLIENT_SIZE Then ClientSize = New Size(nClientWidth, nClientHeight)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The existing ini lines are read first so that keys this form does not write are kept. The
    ''' seven values are updated in place, and the whole list is written back.
    ''' </summary>
    Private Sub SaveIniFile()
        Dim sLine As New List(Of String)

        ReadTextFile_List(Application.StartupPath & "\SYRITIA-GP.ini", sLine)

        UpdateIniFile(INI_DIM_FT, rbFt.Checked.ToString, sLine)
        UpdateIniFile(INI_UV_DECIMAL, rbUV_Decimal.Checked.ToString, sLine)
        UpdateIniFile(INI_STARTUP_X, Location.X.ToString, sLine)
        UpdateIniFile(INI_STARTUP_Y, Location.Y.ToString, sLine)
        UpdateIniFile(INI_WIDTH, ClientSize.Width.ToString, sLine)
        UpdateIniFile(INI_HEIGHT, ClientSize.Height.ToString, sLine)
        UpdateIniFile(INI_DEFAULT_LAYER, nDefaultLayer.ToString, sLine)

        WriteTextFile_List(Application.StartupPath & "\SYRITIA-GP.ini", sLine)
        sLine.Clear()
    End Sub

    ''' <summary>
    ''' Settings are saved on FormClosing, while Location and ClientSize still describe the live
    ''' window.
    ''' </summary>
    Private Sub Form_Closing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        SaveIniFile()
    End Sub

    ''' <summary>
    ''' Clears the shared lists and releases the scroll bars and timers. frmGPEditor is then set to
    ''' Nothing so the shared reference no longer points to the closed form.
    ''' </summary>
    Private Sub Form_Closed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        listTexture.Clear()

        listTriangle.Clear()
        listUndo.Clear()
        PosnFromSYRITIA.Clear()

        sb_H.Dispose()
        sb_V.Dispose()

        tmrStartUp.Dispose()
        tmrZoom.Dispose()

        MyBase.Dispose()

        frmGPEditor.Dispose()
        frmGPEditor = Nothing
    End Sub

    Private Sub Mybase_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ResizeDialog()
    End Sub

    ''' <summary>
    ''' Lays out the controls from scratch, using FontHeight as the spacing unit nBorder. It returns
    ''' at once while the client area is 0 x 0, such as when the window is minimised.
    ''' </summary>
    Private Sub ResizeDialog()
        Dim nBorder As Integer = FontHeight

        Dim nEdge As Integer
        Dim nWidth_Poly_U As Integer
        Dim nRight_Edge As Integer
        Dim nSpacing As Integer
        Dim nOffset As Integer
        Dim nLeft_P As Integer
        Dim nWidth_LineColumn As Integer

        If ClientSize = New Size(0, 0) Then Exit Sub

        nRight_Edge = ClientSize.Width - nBorder

        'Layer
        nWidth_Poly_U = tbLayer.Width + nBorder \ 2 + btnDefaultLayer.Width
        ' The layer label is centred over the combined width of the layer text box, a half-border
        ' gap and the default-layer button.
        lblLayer.Location = New Point(nBorder + (nWidth_Poly_U - lblLayer.Width) \ 2, nBorder)
        tbLayer.Location = New Point(nBorder, nBorder + nBorder + nBorder \ 2)
        btnDefaultLayer.Location = New Point(tbLayer.Location.X + tbLayer.Width + nBorder \ 2, tbLayer.Location.Y - 2)
        'End Layer

        '==================================================================================================================================================================================
        'Top Row

        nLeft_P = nRight_Edge - System.Math.Max(cbTexture_Back.Width, lblTexture_Back.Width)
        ' The backing-texture label and combo are right-aligned to nRight_Edge. The backing-width
        ' label sits immediately to their left, and each text box or combo is centred under its
        ' label.
        lblTexture_Back.Location = New Point(nLeft_P + (cbTexture_Back.Width - lblTexture_Back.Width) \ 2, lblLayer.Location.Y)
        lblBackWidth.Location = New Point(nLeft_P - lblBackWidth.Width, lblLayer.Location.Y)

        tbBackWidth.Location = New Point(lblBackWidth.Location.X - (tbBackWidth.Width - lblBackWidth.Width) \ 2, tbLayer.Location.Y)

        cbTexture_Back.Location = New Point(lblTexture_Back.Location.X - (cbTexture_Back.Width - lblTexture_Back.Width) \ 2, tbLayer.Location.Y)
        'End Top Row

        '==================================================================================================================================================================================
        'Top Row

        nWidth_LineColumn = System.Math.Min(lblGroup.Width + tbGroup.Width, lblLineWidth.Width + tbLineWidth.Width) + Me.FontHeight \ 4

        nLeft_P = btnDefaultLayer.Location.X + btnDefaultLayer.Width
        ' The free width between the default-layer button and the backing-width label is split
        ' into four equal gaps. These come before the group/line-width column, after it, after the
        ' material combo and after the texture combo, so the line-type combo ends at the
        ' backing-width label. For example, 200 spare pixels give nSpacing = 50.
        nSpacing = (lblBackWidth.Location.X - nLeft_P - nWidth_LineColumn - cbTexture_Main.Width - cbLineType.Width - cbMaterial.Width) \ 4

        lblLineWidth.Location = New Point(nLeft_P + nSpacing, tbLayer.Location.Y + (tbLineWidth.Height - lblLineWidth.Height) \ 2)

        tbLineWidth.Location = New Point(lblLineWidth.Location.X + lblLineWidth.Width + Me.FontHeight \ 4, lblLineWidth.Location.Y - (tbLineWidth.Height - lblLineWidth.Height) \ 2)
        ' The group box sits two font heights above the line-width box, on the same x, with its
        ' label aligned to the line-width label.
        tbGroup.Location = New Point(tbLineWidth.Location.X, tbLineWidth.Location.Y - Me.FontHeight * 2)
        lblGroup.Location = New Point(tbLineWidth.Location.X - lblLineWidth.Width - Me.FontHeight \ 4, tbGroup.Location.Y + (tbLineWidth.Height - lblLineWidth.Height) \ 2)

        'column 3
        cbMaterial.Location = New Point(nLeft_P + nWidth_LineColumn + nSpacing + nSpacing, tbLayer.Location.Y)

        cbTexture_Main.Location = New Point(cbMaterial.Location.X + cbMaterial.Width + nSpacing, tbLayer.Location.Y)
        cbLineType.Location = New Point(cbTexture_Main.Location.X + cbTexture_Main.Width + nSpacing, tbLayer.Location.Y)

        lblMaterial.Location = New Point(cbMaterial.Location.X + (cbMaterial.Width - lblMaterial.Width) \ 2, lblLayer.Location.Y)
        lblTexture_Main.Location = New Point(cbTexture_Main.Location.X + (cbTexture_Main.Width - lblTexture_Main.Width) \ 2, lblLayer.Location.Y)
        lblLineType.Location = New Point(cbLineType.Location.X + (cbLineType.Width - lblLineType.Width) \ 2, lblLayer.Location.Y)

        'End Top Row

        '==================================================================================================================================================================================
        ' Drag/Resize/Rotate/Flip
        nEdge = tbLayer.Location.Y + tbLayer.Height + nBorder
        ' Seven items share the row: six group boxes plus the Select All button. That leaves six
        ' gaps, and gbZoom is pinned to the right edge on its own. The extra -1 keeps the
        ' integer-divided gaps from pushing gbColor into gbZoom.
        nSpacing = (nRight_Edge - nBorder - gbDrag.Width - gbResize.Width - btnSelectAll.Width - gbRotate.Width - gbFlip.Width - gbColor.Width - gbZoom.Width) \ 6 - 1

        gbDrag.Location = New Point(nBorder, nEdge)
        gbResize.Location = New Point(gbDrag.Location.X + gbDrag.Width + nSpacing, nEdge)
        ' The button is centred vertically in the space below a group box's caption, which takes
        ' about half a border.
        btnSelectAll.Location = New Point(gbResize.Location.X + gbResize.Width + nSpacing, nEdge + nBorder \ 2 + (gbResize.Height - nBorder \ 2 - btnSelectAll.Height) \ 2)
        gbRotate.Location = New Point(btnSelectAll.Location.X + btnSelectAll.Width + nSpacing, nEdge)
        gbFlip.Location = New Point(gbRotate.Location.X + gbRotate.Width + nSpacing, nEdge)
        gbColor.Location = New Point(gbFlip.Location.X + gbFlip.Width + nSpacing, nEdge)
        gbZoom.Location = New Point(nRight_Edge - gbZoom.Width, nEdge)
        ' End Drag/Resize/Rotate/Flip

        ' Data Box Location & Size
        pbData.Location = New Point(nBorder, nEdge + gbZoom.Height + nBorder)

        ' U/V
        '==================================================================================================================================================================================
        nOffset = tb_U.Height
        ' The label is moved down by half the height difference to line it up with the taller text
        ' box, for example (23 - 13) \ 2 = 5 pixels.
        nOffset = nOffset - lbl_U.Height
        nEdge = nBorder + nOffset \ 2

        lbl_U.Location = New Point(nBorder \ 2, nEdge)
        tb_U.Location = New Point(lbl_U.Location.X + lbl_U.Width + nBorder \ 4, nBorder)

        lbl_V.Location = New Point(tb_U.Location.X + tb_U.Width + nBorder, nEdge)
        tb_V.Location = New Point(lbl_V.Location.X + lbl_V.Width + nBorder \ 4, nBorder)

        nOffset = tb_U.Height - rbUV_Decimal.Height
        nEdge = nBorder + nOffset \ 2
        rbUV_Decimal.Location = New Point(tb_V.Location.X + tb_V.Width + nBorder, nEdge)
        rbUV_Pixels.Location = New Point(rbUV_Decimal.Location.X + rbUV_Decimal.Width + nBorder \ 2, nEdge)
        ' The group box is sized to end one left margin past the pixels radio button, so both
        ' sides have equal margins.
        gbUV.Size = New Size(rbUV_Pixels.Location.X + rbUV_Pixels.Width + lbl_U.Location.X, nBorder + tb_U.Height + nBorder \ 2)

        'Dimension radio Buttons
        rbFt.Location = New Point(nBorder \ 2, nEdge)
        rbM.Location = New Point(rbFt.Location.X + rbFt.Width + nBorder \ 2, nEdge)
        gbDim.Size = New Size(rbM.Location.X + rbM.Width + nBorder \ 2, gbUV.Height)

        ' Reset | Save | Cancel

        nEdge = ClientSize.Height - btnReset.Height - nBorder
        btnReset.Location = New Point(nBorder, nEdge)
        btnSave.Location = New Point((nRight_Edge - btnSave.Width - btnCancel.Width) \ 2, nEdge)
        btnCancel.Location = New Point(btnSave.Location.X + btnSave.Width + nBorder, nEdge)
        'End Reset | Save | Cancel

        btnUndo.Location = New Point(nRight_Edge - btnUndo.Width, nEdge)
        'End Data Box Location & Size

        nEdge = nEdge - (nBorder + gbUV.Height)
        pbData.Size = New Size(nRight_Edge - nBorder, nEdge - nBorder \ 2 - pbData.Location.Y)

        'gbUVchoices
        gbUV.Location = New Point(nBorder, nEdge)

        nLeft_P = gbUV.Location.X + gbUV.Width

        ' Texture Size
        gbDim.Location = New Point(nRight_Edge - gbDim.Width, gbUV.Location.Y)

        ' Three equal gaps share the width between the UV group and the dimension group. The fixed
        ' gaps inside the row add up to 3.5 borders (a quarter, one, a quarter and two), which VB
        ' evaluates as (nBorder * 7) \ 2.
        nSpacing = (gbDim.Location.X - nLeft_P - lblTextureSize.Width - tbTextureSize_X.Width - lblTextureSize_Y.Width - tbTextureSize_Y.Width - chkTile.Width - nBorder * 7 \ 2) \ 3

        lblTextureSize.Location = New Point(nLeft_P + nSpacing, gbUV.Location.Y + nBorder)
        tbTextureSize_X.Location = New Point(lblTextureSize.Location.X + lblTextureSize.Width + nBorder \ 4, lblTextureSize.Location.Y - (tbTextureSize_X.Height - lblTextureSize.Height) \ 2)
        lblTextureSize_Y.Location = New Point(tbTextureSize_X.Location.X + tbTextureSize_X.Width + nBorder, lblTextureSize.Location.Y)
        tbTextureSize_Y.Location = New Point(lblTextureSize_Y.Location.X + lblTextureSize_Y.Width + nBorder \ 4, tbTextureSize_X.Location.Y)
        chkTile.Location = New Point(tbTextureSize_Y.Location.X + tbTextureSize_Y.Width + nBorder + nBorder, lblTextureSize.Location.Y)
        ' End Texture Size
        'End gbUVchoices

        If pbData.Size.Width < MIN_CLIENT_SIZE Then
            ClientSize = New Size(nClientWidth, ClientSize.Height)
        ElseIf pbData.Size.Height < MIN_CLIENT_SIZE Then
            ClientSize = New Size(ClientSize.Width, nClientHeight)
        Else
            nClientWidth = ClientSize.Width
            nClientHeight = ClientSize.Height
            NewBG()
        End If
    End Sub

    Private Sub cbMaterial_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbMaterial.SelectedIndexChanged
        gpObj.Material = cbMaterial.Items.Item(cbMaterial.SelectedIndex).ToString
    End Sub

    ''' <summary>
    ''' Pressing Enter moves focus to pbData, which makes the combo's LostFocus handler validate any
    ''' typed color.
    ''' </summary>
    Private Sub cbTextures_KeyDown(sender As Object, e As KeyEventArgs) Handles cbTexture_Main.KeyDown, cbTexture_Back.KeyDown
        If e.KeyCode = Keys.Enter Then pbData.Focus()
    End Sub

    ''' <summary>
    ''' A texture entry written as "&lt;r,g,b,a&gt;" sets a solid color instead of a named texture.
    ''' Text not starting with "&lt;" only refreshes the combo. Text starting with "&lt;" but not
    ''' ending with "&gt;" is left unchanged.
    ''' </summary>
    Private Sub cbTextures_LostFocus(sender As Object, e As EventArgs) Handles cbTexture_Main.LostFocus, cbTexture_Back.LostFocus
        Dim colorDlg = New ColorDialog
        Dim cbType As ComboBox

        Dim p As Color = New Color

        cbType = DirectCast(sender, ComboBox)

        If Not cbType.Text.StartsWith("<") Then
            cbType.Refresh()
            Return
        End If

        If Not cbType.Text.EndsWith(">") Then Exit Sub

        ' The loop repeats only when an entry is invalid and the user accepts the color dialog.
        ' Text is then set to "<>", and the next pass opens the dialog.
        Do
            Dim nRed As Integer
            Dim nGreen As Integer
            Dim nBlue As Integer
            Dim nAlpha As Integer
            Dim sColor() As String

            ' Exactly "<>" opens the color dialog. Cancelling it leaves p empty, which leads to
            ' the error prompt below.
            If cbType.Text.Length = 2 Then
                If colorDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                    p = colorDlg.Color
                    ' ToArgb packs alpha, red, green and blue from the high byte down. Each shift
                    ' by 8 exposes the next byte. Because the shift is arithmetic on a signed
                    ' value, the final And 255 is what removes the sign bits. For example,
                    ' 0xFF102030 gives blue 48, green 32, red 16 and alpha 255.
                    nAlpha = p.ToArgb
                    nBlue = nAlpha And 255
                    nAlpha = nAlpha >> 8
                    nGreen = nAlpha And 255
                    nAlpha = nAlpha >> 8
                    nRed = nAlpha And 255
                    nAlpha = (nAlpha >> 8) And 255
                End If
            Else
                ' The text between the angle brackets is split on commas. It must give exactly
                ' four integers from 0 to 255 for p to be set.
                sColor = Split(cbType.Text.Substring(1, cbType.Text.Length - 2), ",")

                If sColor.Count = 4 Then
                    If Integer.TryParse(sColor(0).Trim, nRed) And Integer.TryParse(sColor(1).Trim, nGreen) And Integer.TryParse(sColor(2).Trim, nBlue) And Integer.TryParse(sColor(3).Trim, nAlpha) Then
                        If nRed >= 0 And nRed <= 255 And nGreen >= 0 And nGreen <= 255 And nBlue >= 0 And nBlue <= 255 And nAlpha >= 0 And nAlpha <= 255 Then
                            p = Color.FromArgb(nAlpha, nRed, nGreen, nBlue)
                        End If
                    End If
                End If
            End If

            ' An empty Color means neither the dialog nor the parsed text gave a value.
            If p <> New Color Then
                ' The combo background uses the color fully opaque. The text is black when the
                ' weighted brightness 0.299R + 0.587G + 0.114B is above 127, and white otherwise.
                ' For example, (200,200,200) gives 200 and black text, while (0,0,255) gives about
                ' 29 and white text.
                cbType.BackColor = Color.FromArgb(255, nRed, nGreen, nBlue)
                If (((nRed * 0.299) + (nGreen * 0.587) + (nBlue * 0.114)) > 127) Then
                    cbType.ForeColor = Color.Black
                Else
                    cbType.ForeColor = Color.White
                End If

                ' The entry is rewritten in a canonical form without spaces. For example "< 10, 20
                ' ,30,255>" becomes "<10,20,30,255>", and that string is stored as the main or
                ' backing texture.
                cbType.Text = "<" & p.R.ToString & "," & p.G & "," & p.B & "," & p.A & ">"
                If sender Is cbTexture_Main Then
                    gpObj.Texture = cbType.Text
                Else
                    gpObj.BackTexture = cbType.Text
                End If
                Exit Do

            Else
                If MsgBox("RGBA format error.  Entry must be in the format ""< red , green, blue, alpha >"" and each component must be an integer 0-255. Do you wish to use the Color Dialog", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Do
                cbType.Text = "<>"
            End If
        Loop

    End Sub

    ''' <summary>
    ''' Loads the display bitmap for the selected texture, records whether it has a fixed metric
    ''' size, and shows its pixel size on the pixels radio button.
    ''' </summary>
    Private Sub cbTextures_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTexture_Main.SelectedIndexChanged
        Dim sText As String
        Dim g As Graphics
        Dim nTextLength As Integer
        Dim bTextureChanged As Boolean

        If cbTexture_Main.SelectedIndex >= 0 Then

            sText = cbTexture_Main.Items.Item(cbTexture_Main.SelectedIndex).ToString
            If sText.EndsWith(" (No Def)") Then sText = sText.Substring(0, sText.Length - " (No Def)".Length)

            imageTexture = New Bitmap(Application.StartupPath & "/Textures_Dpy/" & sText & ".bmp")

            ' SelectedIndex indexes listTexture directly, which relies on the main combo being
            ' filled in listTexture order.
            bFixedCoverage = listTexture.Item(cbTexture_Main.SelectedIndex).Size_M <> New Size(0, 0)
            If bFixedCoverage Then sizeTexture_M = listTexture(cbTexture_Main.SelectedIndex).Size_M

            rbUV_Pixels.Text = "Pixels (" & imageTexture.Width.ToString & " x " & imageTexture.Height.ToString & ")"

            ' For line polygons the line-type list is rebuilt from this texture's LineDefs. If
            ' there are none, the stored line type is cleared.
            If gpObj.Type = GPType.Line Then
                cbLineType.SelectedIndex = -1
                cbLineType.Items.Clear()

                If listTexture.Item(cbTexture_Main.SelectedIndex).LineDefs.Count > 0 Then
                    g = pbData.CreateGraphics
                    nWidth_LineTypeName_Max = 0
                    For Each ld As LineDef In listTexture.Item(cbTexture_Main.SelectedIndex).LineDefs
                        cbLineType.Items.Add(ld.Style)
                        nTextLength = g.MeasureString(ld.Style, pbData.Font).Width
                        If nWidth_LineTypeName_Max < nTextLength Then nWidth_LineTypeName_Max = nTextLength
                    Next
                    ' When creating a new object, the line-type list opens at once so a style can
                    ' be picked next.
                    If bEdit = False Then cbLineType.DroppedDown = True
                    g.Dispose()
                Else
                    gpObj.LineType = ""
                    cbLineType.Text = ""
                End If

            End If

            If Not bEdit Then
                ' The geometry is reset only when creating a new object. Choosing the first
                ' texture, or one whose name differs ignoring case, converts lat/lon to XY again.
                ' Re-selecting the same texture only passes True to InitializeVertices.
                bTextureChanged = (gpObj.Texture = "") Or (Not sText.Equals(gpObj.Texture, StringComparison.OrdinalIgnoreCase))
                gpObj.Texture = sText
                If bTextureChanged Then LatLon2XY()
                InitializeVertices(Not bTextureChanged)
                UpdateUVs()
                NewBG()
            End If

            UpdateUVtbs()
            ResizeDialog()
            EnableControls()

        End If

        ' A named texture clears any background color left from a "<r,g,b,a>" entry.
        If Not cbTexture_Main.Text.StartsWith("<") Then
            cbTexture_Main.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' The backing texture is stored by item text, because this combo's indices do not line up with
    ''' listTexture. No selection stores an empty name.
    ''' </summary>
    Private Sub cbTexture_Back_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbTexture_Back.SelectedIndexChanged
        If cbTexture_Back.SelectedIndex >= 0 Then
            gpObj.BackTexture = cbTexture_Back.Items.Item(cbTexture_Back.SelectedIndex).ToString
        Else
            gpObj.BackTexture = ""
        End If

        If Not cbTexture_Main.Text.StartsWith("<") Then
            cbTexture_Main.BackColor = Color.White
        End If
    End Sub

    ''' <summary>
    ''' Before a list opens, its drop-down is widened to the widest name measured earlier. A
    ''' vertical scroll bar's width is added when there are more items than MaxDropDownItems. A
    ''' stored width of 0 means nothing was measured, and the width is left as it is.
    ''' </summary>
    Private Sub AdjustWidthToText(sender As Object, e As EventArgs) Handles cbTexture_Main.DropDown, cbLineType.DropDown, cbMaterial.DropDown
        Dim cb As ComboBox = DirectCast(sender, ComboBox)
        Dim nScrollBar As Integer

        If cb.Items.Count > cb.MaxDropDownItems Then
            nScrollBar = System.Windows.Forms.SystemInformation.VerticalScrollBarWidth
        Else
            nScrollBar = 0
        End If

        If sender Is cbMaterial And nWidth_MaterialName_Max > 0 Then
            cbMaterial.DropDownWidth = nWidth_MaterialName_Max + nScrollBar
        ElseIf sender Is cbTexture_Main And nWidth_TextureName_Max > 0 Then
            cbTexture_Main.DropDownWidth = nWidth_TextureName_Max + nScrollBar
        ElseIf sender Is cbLineType And nWidth_LineTypeName_Max > 0 Then
            cbLineType.DropDownWidth = nWidth_LineTypeName_Max + nScrollBar
        End If
    End Sub

    ''' <summary>
    ''' A style given as a non-negative integer is returned as is. Otherwise the first texture with
    ''' this exact (case-sensitive) name is searched from its last LineDef down, for a style
    ''' matching ignoring case. If none matches, the loop counter finishes at -1, which is also the
    ''' result when that texture has no LineDefs.
    ''' </summary>
    Private Shared Function GetStyleIndex(ByVal sName_Texture As String, ByVal sName_Style As String) As Integer
        Dim nIndex As Integer = -1

        If Integer.TryParse(sName_Style, nIndex) Then
            If nIndex >= 0 Then Return nIndex
        End If

        For Each tex As Texture In listTexture
            If tex.Name.Equals(sName_Texture) Then
                For nIndex = tex.LineDefs.Count - 1 To 0 Step -1
                    If tex.LineDefs.Item(nIndex).Style.Equals(sName_Style, StringComparison.OrdinalIgnoreCase) Then Exit For
                Next
                Exit For
            End If
        Next
        Return nIndex
    End Function

    ''' <summary>
    ''' Clearing the line-type text removes the line type and rebuilds the default line and its
    ''' vertices.
    ''' </summary>
    Private Sub cbLineType_LostFocus(sender As Object, e As EventArgs) Handles cbLineType.LostFocus

        If cbLineType.Text.Trim = "" Then
            gpObj.LineType = ""
            MakeBaseLine()
            InitializeVertices(False)
        End If
    End Sub

    Private Sub cbLineType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbLineType.SelectedIndexChanged

        ' Line-type changes rebuild geometry only while creating a line polygon that has a texture
        ' selected.
        If Not bEdit And cbTexture_Main.SelectedIndex >= 0 And gpObj.Type = GPType.Line Then

            If cbLineType.SelectedIndex >= 0 Then
                gpObj.LineType = CStr(IIf(cbLineType.SelectedIndex >= 0, cbLineType.Text, "")).ToString
                nScale_M = -1 'indicates nscale_m not calculated
                MakeStraightLine(cbTexture_Main.SelectedIndex)
            ElseIf Not gpObj.LineType = "" Then
                gpObj.LineType = ""
                ' Deselecting rebuilds the base line only if a line type was set before.
                MakeBaseLine()
            End If
            NewBG()

        End If

        pbData.Focus()

    End Sub

    ''' <summary>
    ''' Closing any of these drop-downs hides that combo's preview tooltip and returns focus to the
    ''' data box.
    ''' </summary>
    Private Sub cbTexture_DropDownClosed(sender As Object, e As EventArgs) Handles cbTexture_Main.DropDownClosed, cbTexture_Back.DropDownClosed, cbLineType.DropDownClosed
        tt.Hide(DirectCast(sender, ComboBox))
        pbData.Focus()
    End Sub

    ''' <summary>
    ''' Owner-draws each entry. For the highlighted entry it loads that texture's preview image and
    ''' shows the tooltip beside the list.
    ''' </summary>
    Private Sub cbTexture_DrawItem(sender As Object, e As DrawItemEventArgs) Handles cbTexture_Main.DrawItem, cbTexture_Back.DrawItem
        Dim cb As ComboBox = DirectCast(sender, ComboBox)
        Dim brushText As New SolidBrush(e.ForeColor)

        If e.Index >= 0 Then
            e.DrawBackground()
            e.Graphics.DrawString(cb.GetItemText(cb.Items.Item(e.Index)), e.Font, brushText, e.Bounds)

            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then

                ' iCB remembers the last previewed index, shared by both draw handlers, so
                ' redrawing the same highlighted item does not load the bitmap again. A draw with
                ' Index below 0 resets it to -1.
                If e.Index <> iCB Then
                    sTTImage_TextureName = cb.GetItemText(cb.Items.Item(e.Index))
                    If sTTImage_TextureName.EndsWith(" (No Def)") Then sTTImage_TextureName = sTTImage_TextureName.Substring(0, sTTImage_TextureName.Length - " (No Def)".Length)
                    Try
                        SetImageTT(LoadBitmapCopy(Application.StartupPath & "\Textures_Dpy\" & sTTImage_TextureName & ".bmp"))
                        ' The preview is centred on the item's row, but never above 25 pixels
                        ' down. For example, index 10 with ItemHeight 15 and a 128-pixel image
                        ' (not above MAX_PREVIEW_SIZE) gives 25 + 150 - 64 = 111.
                        Dim nPosnY As Integer = 25 + Max(0, e.Index * cbTexture_Main.ItemHeight - Min(imageTT.Height, MAX_PREVIEW_SIZE) \ 2)
                        If sender Is cbTexture_Main Then
                            ' The main combo's preview goes to the right of its drop-down, and the
                            ' backing combo's goes 266 pixels to its left.
                            tt.Show("*", cb, cb.DropDownWidth + 10, nPosnY)
                        Else
                            tt.Show("*", cb, -266, nPosnY)
                        End If

                        iCB = e.Index
                    Catch ex As Exception
                        tt.Hide(cb)
                        Beep()
                    End Try
                End If
                e.DrawFocusRectangle()

            End If
        Else
            iCB = -1
        End If
    End Sub

    ''' <summary>
    ''' Draws line-type entries in the same way. For the highlighted one it stores the style name in
    ''' sTTImage_LineType and shows the owner-drawn tooltip, with iCB again preventing repeats.
    ''' </summary>
    Private Sub cbLineType_DrawItem(sender As Object, e As DrawItemEventArgs) Handles cbLineType.DrawItem
        Dim brushText As New SolidBrush(e.ForeColor)

        If e.Index >= 0 Then
            e.DrawBackground()
            e.Graphics.DrawString(cbLineType.GetItemText(cbLineType.Items.Item(e.Index)), e.Font, brushText, e.Bounds)

            If (e.State And DrawItemState.Selected) = DrawItemState.Selected Then
                If e.Index <> iCB Then
                    sTTImage_LineType = cbLineType.GetItemText(cbLineType.Items.Item(e.Index))
                    tt.Show("*", cbLineType, cbLineType.DropDownWidth + 10, 25 + (e.Index * cbLineType.ItemHeight))
                    iCB = e.Index
                End If
                e.DrawFocusRectangle()
            End If
        Else
            iCB = -1
        End If

    End Sub

End Class
