' Handles the inputs of the editor form for a ground (Type 0) or line (Type 1) object held in
' gpObj: text boxes for layer, group, line width, back width, UV and texture size, radio buttons
' for units and UV format, and the undo, reset, save, cancel, drag and resize buttons. The width,
' layer, UV and texture-size handlers validate the entry, convert display units to meters through
' kDim, save an undo snapshot, and update gpObj or the texture placement (ptTexture,
' sizeTextureImage_P, sizeTexture_M). Where the picture changes they redraw through NewBG and
' RefreshData. EnableControls and EnableFunctions re-gate the controls from the object's content
' and from the selected vertices, which are those with Flag -1. The drag, resize and rotate flags
' are kept mutually exclusive through ClearFunctions, and fSaved and data carry the outcome back
' when the form closes.
Partial Friend Class GPEditor
    Inherits Form

#Region "Load"

    Private Sub NewBG()

        ' Draws the background including the texture image, tiled if requested.
        ' Scale reference lines are drawn if a scale is defined and the line is not undimensioned.

        Dim pn1 As Pen = Nothing
        Dim sb1 As SolidBrush = Nothing

        ' Nothing is redrawn while bEdit or bMaximumZoom is set; the non-short-circuit And
        ' evaluates all three tests even when the first fails.
        If frmGPEditor IsNot Nothing And bEdit = False And bMaximumZoom = False Then

            ' The previous bitmap is kept so it can be disposed only after pbData has been pointed
            ' at the new one.
            Dim bmpOld As Image = bmpBG
            bmpBG = New Bitmap(pbData.Width, pbData.Height)

            Dim x, y As Single

            Using gBG As Graphics = Graphics.FromImage(bmpBG)
                Try
                    sb1 = New SolidBrush(colorBACKGROUND)
                    gBG.FillRectangle(sb1, pbData.DisplayRectangle)

                    pn1 = New Pen(colorREFLINES)
                    sb1.Dispose()
                    sb1 = New SolidBrush(colorREFLINES)

                    ' The texture and the scale arrows are only drawn when a texture image is
                    ' loaded and selected; otherwise the bitmap holds just the background fill.
                    If imageTexture IsNot Nothing AndAlso cbTexture_Main.SelectedIndex >= 0 Then

                        ' First draw the texture image.

                        If chkTile.Checked Then
                            ' Tile the texture.
                            x = ptTexture.X
                            ' This steps left by whole tile widths until the first column starts
                            ' at or left of the panel edge. For example, with a width of 100 and
                            ' ptTexture.X = 250, x runs 150, 50, -50. Tiling relies on a positive
                            ' tile size, because each loop steps by it.
                            Do While x > 0
                                x -= sizeTextureImage_P.Width
                            Loop
                            Do While x < pbData.Width
                                ' ptTexture.Y marks the bottom edge of a tile, which is why each
                                ' draw uses y minus the height as its top. With a height of 100
                                ' and ptTexture.Y = 350, y steps 250, 150, 50, so the tops start
                                ' at -50 and rows continue until y passes the panel height plus
                                ' one tile.
                                y = ptTexture.Y - sizeTextureImage_P.Height
                                Do While y > sizeTextureImage_P.Height
                                    y -= sizeTextureImage_P.Height
                                Loop
                                Do While y < pbData.Height + sizeTextureImage_P.Height
                                    gBG.DrawImage(imageTexture, x, y - sizeTextureImage_P.Height, sizeTextureImage_P.Width, sizeTextureImage_P.Height)
                                    y += sizeTextureImage_P.Height
                                Loop
                                x += sizeTextureImage_P.Width
                            Loop
                        Else
                            ' An untiled texture is drawn once, with its lower-left corner at
                            ' ptTexture.
                            gBG.DrawImage(imageTexture, ptTexture.X, ptTexture.Y - sizeTextureImage_P.Height, sizeTextureImage_P.Width, sizeTextureImage_P.Height)
                        End If

                        ' Draw scale reference lines now if scale is defined and ground is not undimensioned.

                        If nScale_M > 0 And bUndimensionedLine = False Then

                            ' Arrowheads go on the far end of each line, so each pair of lines
                            ' points out to both edges of the panel.
                            pn1.EndCap = Drawing2D.LineCap.ArrowAnchor

                            Dim nDistance As Integer
                            Dim sDistance As String
                            Dim nPosn1, nPosn2 As Integer

                            ' Horizontal

                            If sizeTexture_M.Width > 0 Then

                                ' The panel width in pixels times nScale_M gives meters, and
                                ' dividing by kDim gives display units. For example, 800 px at
                                ' 0.05 gives 40 M., or 40 / 0.304801 ≈ 131 Ft.
                                nDistance = CInt(pbData.Width * nScale_M / kDim)
                                If nDistance > 0 Then
                                    sDistance = nDistance.ToString
                                Else
                                    ' A span that rounds to zero is labelled "< 1" instead of "0".
                                    sDistance = "< 1"
                                End If
                                sDistance &= sDim
                                ' nDistance is reused from here on as half the label's width, so
                                ' the label can be centred and the lines stop clear of it.
                                nDistance = CInt(gBG.MeasureString(sDistance, Font).Width) \ 2

                                nPosn1 = pbData.Width \ 2
                                ' The label sits one and a half font heights above the bottom, and
                                ' is raised further by the horizontal scrollbar's height when that
                                ' bar is visible.
                                nPosn2 = pbData.Height - FontHeight - FontHeight \ 2
                                If sb_H.Visible Then nPosn2 -= sb_H.Height

                                gBG.DrawString(sDistance, Font, sb1, nPosn1 - nDistance, nPosn2)
                                ' The lines run at mid-text height, from one font height beyond
                                ' each side of the label out to 4 px from the right edge and 5 px
                                ' from the left.
                                nPosn1 += nDistance + FontHeight
                                nPosn2 += FontHeight \ 2

                                gBG.DrawLine(pn1, nPosn1, nPosn2, pbData.Width - 4, nPosn2)
                                nPosn1 = pbData.Width \ 2 - nDistance - FontHeight
                                gBG.DrawLine(pn1, nPosn1, nPosn2, 5, nPosn2)

                            End If

                            ' Vertical

                            If sizeTexture_M.Height > 0 Then

                                ' The vertical span is labelled in the same way as the horizontal
                                ' one, but from the panel height.
                                nDistance = CInt(pbData.Height * nScale_M / kDim)
                                If nDistance > 0 Then
                                    sDistance = nDistance.ToString
                                Else
                                    sDistance = "< 1"
                                End If
                                sDistance &= sDim
                                nDistance = CInt(gBG.MeasureString(sDistance, Font).Width) \ 2

                                nPosn1 = pbData.Width - FontHeight - FontHeight \ 2
                                If sb_V.Visible Then nPosn1 -= sb_V.Width
                                nPosn2 = pbData.Height \ 2

                                ' The origin is moved to the lower end of the centred label and
                                ' rotated -90 degrees, so the text reads upward. The transform
                                ' must be reset before the lines are drawn in panel coordinates.
                                gBG.TranslateTransform(nPosn1, nPosn2 + nDistance)
                                gBG.RotateTransform(-90)
                                gBG.DrawString(sDistance, Font, sb1, 0, 0)
                                gBG.ResetTransform()
                                nPosn1 += FontHeight \ 2
                                ' The lower line starts one font height below the label and the
                                ' upper one one font height above it, both along the text's centre
                                ' column.
                                nPosn2 += nDistance + FontHeight

                                gBG.DrawLine(pn1, nPosn1, nPosn2, nPosn1, pbData.Height - 4)
                                nPosn2 = pbData.Height \ 2 - nDistance - FontHeight
                                gBG.DrawLine(pn1, nPosn1, nPosn2, nPosn1, 5)

                            End If

                            pn1.EndCap = Drawing2D.LineCap.NoAnchor

                        End If

                        ' Show image.

                        pbData.BackgroundImage = bmpBG

                    End If

                Catch ex As Exception
                    ' Any drawing failure is passed to LimitZoom and not raised; the cleanup below
                    ' still runs.
                    LimitZoom()
                Finally
                    If pn1 IsNot Nothing Then pn1.Dispose()
                    If sb1 IsNot Nothing Then sb1.Dispose()
                    gBG.Dispose()
                End Try
            End Using

            ' pbData is assigned the new bitmap even when no texture was drawn or drawing failed,
            ' so the old bitmap can be disposed afterwards.
            pbData.BackgroundImage = bmpBG
            If bmpOld IsNot Nothing Then bmpOld.Dispose()

            UpdateDisplay()

        End If

    End Sub


    ''' <summary>
    ''' The gates narrow in stages, each stage adding a condition to bPoly: the object has polys,
    ''' then (for a line) the width text is positive, then a real texture is chosen, and last the
    ''' line type list has entries.
    ''' </summary>
    Private Sub EnableControls()

        ' Enable or disable controls based on current content.

        Dim bPoly As Boolean = gpObj.Poly.Count > 0

        lblLayer.Enabled = bPoly
        tbLayer.Enabled = bPoly
        lblGroup.Enabled = bPoly
        tbGroup.Enabled = bPoly
        gbColor.Enabled = bPoly
        gbZoom.Enabled = bPoly
        gbDim.Enabled = bPoly
        btnCancel.Enabled = bPoly

        ' Line width only applies to line objects (Type 1).
        lblLineWidth.Enabled = bPoly And gpObj.Type = 1
        tbLineWidth.Enabled = bPoly And gpObj.Type = 1
        Dim nLinewidth As Single

        ' VB's And binds tighter than OrElse, so a ground object passes here, and a line passes
        ' only if the width text parses to a positive number.
        bPoly = bPoly And (gpObj.Type <> 1 OrElse Single.TryParse(tbLineWidth.Text, nLinewidth) And nLinewidth > 0)

        lblTexture_Main.Enabled = bPoly
        cbTexture_Main.Enabled = bPoly
        lblTexture_Back.Enabled = bPoly
        cbTexture_Back.Enabled = bPoly
        lblBackWidth.Enabled = bPoly
        tbBackWidth.Enabled = bPoly

        gbDrag.Enabled = bPoly
        gbResize.Enabled = bPoly
        gbRotate.Enabled = bPoly
        gbFlip.Enabled = bPoly

        ' A texture name beginning with "<" is treated as having no real texture image, so the UV
        ' and dimension groups stay disabled.
        bPoly = bPoly And cbTexture_Main.Text <> "" And gpObj.Texture.StartsWith("<") = False

        gbUV.Enabled = bPoly
        ' gbDim was set earlier from bPoly alone; this later assignment is the one that remains.
        gbDim.Enabled = bPoly

        Dim bDimensioned As Boolean = bPoly And bUndimensionedLine = False
        lblTextureSize.Enabled = bDimensioned
        ' The texture size boxes are also locked while bFixedCoverage is set, although their
        ' labels stay enabled.
        tbTextureSize_X.Enabled = bDimensioned And bFixedCoverage = False
        lblTextureSize_Y.Enabled = bDimensioned
        tbTextureSize_Y.Enabled = bDimensioned And bFixedCoverage = False

        btnReset.Enabled = bPoly
        ' Saving needs a layer (invalid layer entries are stored as 0), a texture, and, for lines,
        ' a positive stored width.
        btnSave.Enabled = bPoly And gpObj.Layer > 0 And gpObj.Texture <> "" And (gpObj.Type = 0 Or gpObj.LineWidth_M > 0)
        btnUndo.Enabled = bPoly And listUndo.Count > 0

        ' The line type combo needs the selected texture index to be within listTexture and that
        ' texture to define at least one line.
        bPoly = bPoly AndAlso gpObj.Type = 1 AndAlso cbTexture_Main.SelectedIndex >= 0 AndAlso listTexture.Count > cbTexture_Main.SelectedIndex AndAlso listTexture(cbTexture_Main.SelectedIndex).LineDefs.Count > 0

        lblLineType.Enabled = bPoly
        cbLineType.Enabled = bPoly

        EnableFunctions()

    End Sub


    Private Sub EnableFunctions()

        Dim nLayer As Integer
        Dim b1stVertexPairFound, b2ndVertexPairFound As Boolean
        Dim y1stLat, y1stLon As Single

        ' Enable button to set a layer default if the current layer differs from the existing one.

        Integer.TryParse(tbLayer.Text, nLayer)
        ' TryParse leaves nLayer at 0 on bad text, which keeps the button disabled.
        btnDefaultLayer.Enabled = nLayer > 0 And nLayer <> nDefaultLayer

        ' Enable movement functions if a vertex has been selected and resize if two different vertices have been selected.

        b1stVertexPairFound = False
        b2ndVertexPairFound = False

        ' The polys are scanned from last to first and their vertices in order, stopping as soon
        ' as two selected vertices at different X/Y positions are found. Selected vertices sharing
        ' one position, such as a corner shared by two polys, count as one.
        For p As Integer = gpObj.Poly.Count - 1 To 0 Step -1

            For v As Integer = 0 To gpObj.Poly(p).Vertex.Count - 1
                If gpObj.Poly(p).Vertex(v).Flag = -1 Then

                    If b1stVertexPairFound = False Then
                        ' These two variables hold the vertex's X and Y, whatever their names
                        ' suggest.
                        y1stLat = gpObj.Poly(p).Vertex(v).X
                        y1stLon = gpObj.Poly(p).Vertex(v).Y
                        b1stVertexPairFound = True

                    ElseIf gpObj.Poly(p).Vertex(v).X <> y1stLat Or gpObj.Poly(p).Vertex(v).Y <> y1stLon Then
                        b2ndVertexPairFound = True
                        Exit For

                    End If
                End If
            Next

            ' Exit For above only leaves the vertex loop, so the poly loop is left here.
            If b2ndVertexPairFound = True Then Exit For

        Next

        ' Dragging needs one selected position; resizing, rotating and flipping need two distinct
        ' ones so there is an extent to work on.
        btnDrag.Enabled = b1stVertexPairFound
        btnDrag_H.Enabled = b1stVertexPairFound
        btnDrag_V.Enabled = b1stVertexPairFound
        btnResize.Enabled = b2ndVertexPairFound
        btnResize_H.Enabled = b2ndVertexPairFound
        btnResize_V.Enabled = b2ndVertexPairFound
        btnRotate_Freehand.Enabled = b2ndVertexPairFound
        btnRotate_90CW.Enabled = b2ndVertexPairFound
        btnRotate_90CCW.Enabled = b2ndVertexPairFound
        btnRotate_180.Enabled = b2ndVertexPairFound
        btnFlip_H.Enabled = b2ndVertexPairFound
        btnFlip_V.Enabled = b2ndVertexPairFound

        ' The active mode's button is shown in LightCoral; every other button reverts to the
        ' system colour.
        If bDrag = True Then btnDrag.BackColor = Color.LightCoral Else btnDrag.BackColor = SystemColors.Control
        If bDrag_H = True Then btnDrag_H.BackColor = Color.LightCoral Else btnDrag_H.BackColor = SystemColors.Control
        If bDrag_V = True Then btnDrag_V.BackColor = Color.LightCoral Else btnDrag_V.BackColor = SystemColors.Control
        If bResize = True Then btnResize.BackColor = Color.LightCoral Else btnResize.BackColor = SystemColors.Control
        If bResize_H = True Then btnResize_H.BackColor = Color.LightCoral Else btnResize_H.BackColor = SystemColors.Control
        If bResize_V = True Then btnResize_V.BackColor = Color.LightCoral Else btnResize_V.BackColor = SystemColors.Control
        If bRotate = True Then btnRotate_Freehand.BackColor = Color.LightCoral Else btnRotate_Freehand.BackColor = SystemColors.Control

    End Sub


    ''' <summary>
    ''' A right-click on the combo opens the material editor; other buttons fall through to the
    ''' combo's normal behaviour.
    ''' </summary>
    Private Sub OpenMaterialEditor(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cbMaterial.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then MaterialEditor.Open()
    End Sub


    Private Sub OpenTextureEditor(ByVal sender As Object, ByVal e As MouseEventArgs) Handles cbTexture_Main.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then TextureEditor.Open()
    End Sub

#End Region

#Region "Layer"

    ''' <summary>
    ''' Enter moves focus to pbData, which fires the box's LostFocus handler and so commits and
    ''' validates the entry.
    ''' </summary>
    Private Sub tbBackwidth_Enter(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbGroup.KeyDown, tbLayer.KeyDown, tbLineWidth.KeyDown, tbBackWidth.KeyDown, tb_U.KeyDown, tb_V.KeyDown
        If e.KeyCode = Keys.Enter Then pbData.Focus()
    End Sub


    Private Sub btnDefaultLayer_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDefaultLayer.Click
        ' CInt throws if the text is not numeric.
        nDefaultLayer = CInt(tbLayer.Text)
        EnableControls()
    End Sub


    Private Sub tbGroup_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbGroup.LostFocus
        ' TryParse writes 0 on failure, so non-numeric text and 0 are both stored as 0 and shown
        ' as "Auto".
        Integer.TryParse(tbGroup.Text, gpObj.Group)
        If gpObj.Group = 0 Then
            tbGroup.Text = "Auto"
        Else
            tbGroup.Text = gpObj.Group.ToString
        End If
    End Sub

#End Region

#Region "Zoom"

    Private Sub tbLineWidth_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbLineWidth.TextChanged
        ' Each keystroke saves an undo snapshot and re-gates the controls, so the texture and
        ' transform groups disable while the width text is not positive.
        SaveVerticesForUndo()
        EnableControls()
    End Sub


    Private Sub tbLineWidth_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbLineWidth.LostFocus

        ' A valid new linewidth rebuilds the line vertices and redraws the background.

        Dim listTemp As List(Of Poly)
        Dim nLineWidth As Single

        If tbLineWidth.Text <> "" Then
            SaveVerticesForUndo()
            ' The previous width is kept so the straight-line branch can tell whether the width
            ' really changed.
            nLineWidth = gpObj.LineWidth_M
            If Single.TryParse(tbLineWidth.Text, gpObj.LineWidth_M) AndAlso gpObj.LineWidth_M > 0 Then
                ' The entry is parsed straight into the object in display units and then converted
                ' to meters. For example, 10 Ft. becomes 10 × 0.304801 = 3.048 m.
                gpObj.LineWidth_M *= kDim

                If bUndimensionedLine = True Then

                    ' Undimensioned line.
                    ' Reset the vertex Lat and Lons such that when the initial zoom % is calculated it will be accurate.

                    listTemp = MakeLinePolys(gpObj.LinePosn, gpObj.LineWidth_M)
                    ' Only poly 0's existing vertices receive the new Lat/Lon; the rebuilt list
                    ' must have at least as many.
                    For j As Integer = 0 To gpObj.Poly(0).Vertex.Count - 1
                        gpObj.Poly(0).Vertex(j).Lat = listTemp(0).Vertex(j).Lat
                        gpObj.Poly(0).Vertex(j).Lon = listTemp(0).Vertex(j).Lon
                    Next

                ElseIf gpObj.LineType = "" Then

                    ' Dimensioned line, base.

                    MakeBaseLine()
                    ' A line with no line type is rebuilt as a base line, and its vertices are
                    ' re-initialised.
                    InitializeVertices(False)

                ElseIf Math.Abs(gpObj.LineWidth_M - nLineWidth) > 0.005 Then
                    ' A styled line is only rebuilt when the width moved by more than 0.005 m,
                    ' which ignores rounding from the unit conversion.
                    MakeStraightLine(cbTexture_Main.SelectedIndex)

                End If

                NewBG()

            Else
                ' After a rejected entry, LineWidth_M holds 0 or the non-positive value, which
                ' keeps Save disabled for lines.
                MsgBox("Invalid entry.  Must be positive.")
                tbLineWidth.Focus()
            End If
        End If

        EnableControls()

    End Sub


    Private Sub tbBackWidth_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbBackWidth.LostFocus
        ' This also runs when the box was cleared while a back width existed, so that the back
        ' width can be removed.
        If tbBackWidth.Text <> "" Or gpObj.BackWidth_M > 0 Then
            SaveVerticesForUndo()
            If tbBackWidth.Text <> "" Then
                If Single.TryParse(tbBackWidth.Text, gpObj.BackWidth_M) AndAlso gpObj.BackWidth_M >= 0 Then
                    gpObj.BackWidth_M *= kDim
                    ' A valid width with no back texture chosen opens the back texture list as a
                    ' prompt.
                    If cbTexture_Back.SelectedIndex < 0 Then cbTexture_Back.DroppedDown = True
                Else
                    gpObj.BackWidth_M = 0
                    MsgBox("Invalid entry.  Must be 0 or positive.")
                    tbBackWidth.Focus()
                End If
            Else
                gpObj.BackWidth_M = 0
            End If
            ' A zero width, whether typed, cleared or rejected, drops the back texture and empties
            ' the box.
            If gpObj.BackWidth_M = 0 Then
                cbTexture_Back.SelectedIndex = -1
                tbBackWidth.Text = ""
            End If
        End If
    End Sub


    Private Sub tbLayer_lostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbLayer.LostFocus
        If tbLayer.Text <> "" Then
            SaveVerticesForUndo()
            ' Bad text and any value outside 5 to 62 are stored as 0, which keeps Save disabled.
            If Integer.TryParse(tbLayer.Text, gpObj.Layer) = False OrElse gpObj.Layer < 5 Or gpObj.Layer > 62 Then
                gpObj.Layer = 0
                MsgBox("Invalid entry.  Must be an integer between 5 and 62.")
                tbLayer.Focus()
            End If
        End If
    End Sub

#End Region

#Region "UV"

    Private Sub tbUV_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tb_U.LostFocus, tb_V.LostFocus

        ' Textbox for U or V has had a new entry.
        ' First verify the character of entry.
        ' Then adjust for actual coordinates if necessary.
        ' Then change vertex X and Y coordinates.

        Dim tb As TextBox = DirectCast(sender, TextBox)
        Dim n As Single

        ' UV entry needs a real texture, because the value is measured against its tile.
        If tb.Text.Trim <> "" And cbTexture_Main.Text <> "" And cbTexture_Main.Text.StartsWith("<") = False Then
            If Single.TryParse(tb.Text, n) Then
                SaveVerticesForUndo()
                If rbUV_Decimal.Checked Then
                    If sender Is tb_U Then
                        ' Decimal mode takes U or V as a fraction of one displayed tile; for
                        ' example, 0.25 on a 200 px tile is 50 px.
                        n *= sizeTextureImage_P.Width
                    Else
                        n *= sizeTextureImage_P.Height
                    End If
                Else
                    If sender Is tb_U Then
                        ' Pixel mode counts texture image pixels, scaled to display pixels. For
                        ' example, U = 64 on a 256 px image shown at 512 px gives 128.
                        n *= sizeTextureImage_P.Width / imageTexture.Width
                    Else
                        n *= sizeTextureImage_P.Height / imageTexture.Height
                    End If
                End If

                For Each p As Poly In gpObj.Poly
                    For Each v As Vertex In p.Vertex
                        If v.Flag <> 0 Then
                            ' Every vertex with a non-zero Flag is moved so that its coordinate
                            ' matches the entry. U is measured right from ptTexture.X and V upward
                            ' from ptTexture.Y, the tile's bottom edge.
                            If sender Is tb_U Then v.X = ptTexture.X + n Else v.Y = ptTexture.Y - n
                        End If
                    Next
                Next

                UpdateUVs()
                CalcScrollBars()
                NewBG()
            Else
                MsgBox("Invalid entry.  Must be a number.")
                tb.Focus()
            End If
        End If

        ' The display is refreshed even when the entry was empty or rejected.
        RefreshData()

    End Sub


    Private Sub tbUV_Enter(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tb_U.KeyDown, tb_V.KeyDown
        If e.KeyCode = Keys.Enter Then
            pbData.Focus()
        Else
            ' ModifierKeys tells which of the keys are held.
            Dim bCTRL As Boolean = (Control.ModifierKeys And Keys.Control) = Keys.Control
            Dim bSHIFT As Boolean = (Control.ModifierKeys And Keys.Shift) = Keys.Shift

            ' Ctrl+Z in a UV box calls the same undo as the Undo button.
            If bCTRL And e.KeyCode = Keys.Z Then
                btnUndo_Click(Nothing, Nothing)
            End If
        End If
    End Sub


    Private Sub tbTextureSize_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbTextureSize_X.LostFocus, tbTextureSize_Y.LostFocus

        ' Textbox for texture X or Y size has had a new entry.
        ' Deselect any line style, if applicable.
        ' Verify input value.
        ' Adjust X or Y dimension depending on sender.
        ' Compensate X/Y such that the texture stays centered.

        Dim tb As TextBox = DirectCast(sender, TextBox)
        Dim nTextureSize As Single
        Dim sizeOld As SizeF = sizeTextureImage_P

        If tb.Text <> "" Then
            If Single.TryParse(tb.Text, nTextureSize) AndAlso nTextureSize > 0 Then

                ' Sizes are typed in display units and kept in meters.
                nTextureSize *= kDim ' meters

                ' AndAlso binds tighter than OrElse. With no line type the change always proceeds
                ' without asking. With a line type the user is only asked when the size differs by
                ' more than 0.01 m; an unchanged size does nothing.
                If gpObj.LineType = "" OrElse (((sender Is tbTextureSize_X) And Math.Abs(nTextureSize - sizeTexture_M.Width) > 0.01) Or ((sender Is tbTextureSize_Y) And Math.Abs(nTextureSize - sizeTexture_M.Height) > 0.01)) AndAlso MsgBox("If you change texture size you will lose your line style index. Perhaps you should zoom instead.  Proceed?", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                    gpObj.LineType = ""

                    If sender Is tbTextureSize_X Then
                        ' The displayed tile scales in proportion to the meter size. For example,
                        ' 2 m shown at 100 px and changed to 3 m becomes 150 px. With no previous
                        ' meter size the pixel size is left as it is.
                        If sizeTexture_M.Width > 0 Then sizeTextureImage_P.Width = sizeTextureImage_P.Width * (nTextureSize / sizeTexture_M.Width)
                        sizeTexture_M.Width = nTextureSize
                        ' Moving the left edge back by half the growth (25 px in the example)
                        ' keeps the tile centred.
                        ptTexture.X = ptTexture.X - (sizeTextureImage_P.Width - sizeOld.Width) / 2
                    Else
                        If sizeTexture_M.Height > 0 Then sizeTextureImage_P.Height = sizeTextureImage_P.Height * (nTextureSize / sizeTexture_M.Height)
                        sizeTexture_M.Height = nTextureSize
                        ' ptTexture.Y is the bottom edge, so it moves down by half the growth to
                        ' keep the centre fixed.
                        ptTexture.Y = ptTexture.Y + (sizeTextureImage_P.Height - sizeOld.Height) / 2
                    End If

                    UpdateUVs()

                    UpdateUVtbs()
                    NewBG()
                    RefreshData()
                End If

            Else
                MsgBox("Invalid entry.  Texture size must be a positive number.")
                tb.Focus()
            End If
        End If

    End Sub


    Private Sub tbTextureSize_Enter(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbTextureSize_X.KeyDown, tbTextureSize_Y.KeyDown
        If e.KeyCode = Keys.Enter Then pbData.Focus()
    End Sub

#End Region

#Region "Other"

    Private Sub rbUV_Format_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbUV_Decimal.CheckedChanged, rbUV_Pixels.CheckedChanged
        UpdateUVtbs()
        ResizeDialog()
    End Sub


    Private Sub rbDim_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbM.CheckedChanged, rbFt.CheckedChanged

        Dim i As Integer

        If rbFt.Checked Then
            ' kDim is meters per display unit; dividing a meter value by it gives the display
            ' value.
            kDim = 0.304801
            sDim = "Ft."
        ElseIf rbM.Checked Then
            kDim = 1
            sDim = "M."
        End If

        ' Stored meter values are re-shown in the new unit; empty boxes are left empty.
        If tbBackWidth.Text <> "" Then tbBackWidth.Text = (gpObj.BackWidth_M / kDim).ToString("0.0#")
        If tbLineWidth.Text <> "" Then tbLineWidth.Text = (gpObj.LineWidth_M / kDim).ToString("0.0#")

        If tbTextureSize_X.Text <> "" Then tbTextureSize_X.Text = FormatDist(sizeTexture_M.Width)
        If tbTextureSize_Y.Text <> "" Then tbTextureSize_Y.Text = FormatDist(sizeTexture_M.Height)

        i = lblLineWidth.Text.IndexOf("(")
        ' Each label must contain "(": the text up to and including it is kept, and the unit and
        ' closing parenthesis replace the rest.
        lblLineWidth.Text = lblLineWidth.Text.Substring(0, i + 1) & sDim & ")"
        i = lblBackWidth.Text.IndexOf("(")
        lblBackWidth.Text = lblBackWidth.Text.Substring(0, i + 1) & sDim & ")"
        i = lblTextureSize.Text.IndexOf("(")
        lblTextureSize.Text = lblTextureSize.Text.Substring(0, i + 1) & sDim & "):  X"

        ' The redraw relabels the scale arrows in the new unit.
        NewBG()

    End Sub


    Private Sub btnSelectAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSelectAll.Click

        For Each p As Poly In gpObj.Poly
            For Each v As Vertex In p.Vertex
                ' -1 is the selected state that EnableFunctions looks for.
                v.Flag = -1
            Next
        Next

        UpdateUVtbs()
        RefreshData()
        EnableControls()

    End Sub

#End Region

#Region "Undo"

    Private Sub btnUndo_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnUndo.Click

        ' Replace the current object with the one most recently saved.
        ' Undo cannot change texture or line style.

        If listUndo.Count > 0 Then

            ' The newest snapshot itself becomes the current object and is removed from the list.
            gpObj = listUndo(listUndo.Count - 1)

            listUndo.RemoveAt(listUndo.Count - 1)


            For i As Integer = 0 To gpObj.Poly.Count - 1
                For j As Integer = 0 To gpObj.Poly(i).Vertex.Count - 1
                    ' Each restored vertex is offset by the current ptTexture, so restored
                    ' positions follow the texture origin as it now stands.
                    gpObj.Poly(i).Vertex(j).X += ptTexture.X
                    gpObj.Poly(i).Vertex(j).Y += ptTexture.Y
                Next
            Next

            tbLayer.Text = gpObj.Layer.ToString
            ' The handler is detached while the text is set, because tbLineWidth_TextChanged would
            ' otherwise save a new snapshot and push it straight back onto the list.
            RemoveHandler tbLineWidth.TextChanged, AddressOf tbLineWidth_TextChanged
            tbLineWidth.Text = (gpObj.LineWidth_M / kDim).ToString
            AddHandler tbLineWidth.TextChanged, AddressOf tbLineWidth_TextChanged
            tbBackWidth.Text = (gpObj.BackWidth_M / kDim).ToString

            If Not (cbLineType.Text.Equals(gpObj.LineType) And cbTexture_Main.Text.Equals(gpObj.Texture)) Then

                ' The object texture or pattern/style has been changed since this action.
                ' A new one will remain but this messages will inform the user that it must be changed manually.

                gpObj.Texture = cbTexture_Main.Text
                ' The texture and line type shown in the combos are kept and copied into the
                ' restored object, so undo never changes either.
                gpObj.LineType = cbLineType.Text
                MsgBox("Texture and/or Line Pattern/Style changes cannot be undone. They must be restore manually.")

            End If

            RefreshData()
            EnableControls()

        End If

    End Sub

#End Region

#Region "Other"

    Private Sub pbData_Keydown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles pbData.KeyDown
        If e.Control = True And e.KeyCode = Keys.Z Then
            btnUndo_Click(Nothing, Nothing)
        ElseIf e.KeyCode = Keys.ControlKey Then
            ' bCTRL stays set until any key is released on pbData.
            bCTRL = True
        End If
    End Sub


    Private Sub pbData_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles pbData.KeyUp
        bCTRL = False
    End Sub

#End Region

#Region "Process"

    Private Sub btnReset_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnReset.Click

        ' Ignoring any changes made, the object is reset to the one provide initially.

        Dim sLineType As String = ""

        ' For ground, only the first PosnFromSYRITIA.Count vertices of poly 0 are reset, and any
        ' other polys or vertices are left untouched.
        If gpObj.Type = 0 Then

            ' Ground.
            ' Only Lat and Lon are being used so delete all second-level content.

            For i As Integer = 0 To PosnFromSYRITIA.Count - 1
                ' Only the first PosnFromSYRITIA.Count vertices of poly 0 are reset, so it must have
                ' at least that many. X, Y, U and V are cleared to start again from positions.
                gpObj.Poly(0).Vertex(i).Lat = PosnFromSYRITIA(i).Lat
                gpObj.Poly(0).Vertex(i).Lon = PosnFromSYRITIA(i).Lon
                gpObj.Poly(0).Vertex(i).X = 0
                gpObj.Poly(0).Vertex(i).Y = 0
                gpObj.Poly(0).Vertex(i).U = 0
                gpObj.Poly(0).Vertex(i).V = 0
            Next

        Else

            ' Line work.
            ' Reconstruct object from posn list.

            gpObj.LinePosn.Clear()
            ' Line objects are rebuilt from the stored positions, using the current LineWidth_M
            ' rather than the width the object started with.
            gpObj.Poly.Clear()
            For Each posn As Geography.LatLon In PosnFromSYRITIA
                ' New LatLon objects keep later edits out of PosnFromSYRITIA.
                gpObj.LinePosn.Add(New Geography.LatLon(posn.Lat, posn.Lon))
            Next
            gpObj.Poly = MakeLinePolys(gpObj.LinePosn, gpObj.LineWidth_M)

            sLineType = gpObj.LineType

        End If

        ' Show new texture image, then the initial line pattern/style index.
        ' Show new bg.

        cbTexture_Main.Text = gpObj.Texture
        ' The texture handler is called directly so the texture image and its size are reloaded
        ' before the line type is reapplied.
        cbTextures_SelectedIndexChanged(Nothing, Nothing)

        If sLineType <> "" Then
            cbLineType.Text = sLineType
            cbLineType_SelectedIndexChanged(Nothing, Nothing)
            ' The list is closed again after the line type handler has run.
            cbLineType.DroppedDown = False
        End If

        NewBG()

    End Sub


    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click

        ' Set data to be passed back to ADEfull and exit program.
        ' First verify the object has valid UVs.

        If ValidatePolyUVs(gpObj.Poly(0)) Then

            ' Only poly 0's UVs are checked before saving. fSaved = 1 and the string array are
            ' what the caller reads after Close.
            fSaved = 1
            data = gpObj.toStringArray
            Me.Close()

        Else
            MsgBox("You must correct the texture issues before saving")
        End If

    End Sub


    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' -1 tells the caller the edit was cancelled.
        fSaved = -1
        Me.Close()
    End Sub


    Private Sub UpdateUVtbs()

        ' Enter UV values of selected points into their textboxes.
        ' This is needed any time new vertices are selected and also for any UV format change.

        Dim x, y As Single
        ' -1 means no selected vertex has been seen yet, 1 means every selected vertex so far
        ' shares the first one's coordinate, and 0 means they differ. Only a 1 puts a value in the
        ' box.
        Dim nBaseU As Integer = -1
        Dim nBaseV As Integer = -1
        Dim sFormat As String = ""

        If cbTexture_Main.Text <> "" And cbTexture_Main.Text.StartsWith("<") = False Then
            For p As Integer = 0 To gpObj.Poly.Count - 1
                For v As Integer = 0 To gpObj.Poly(p).Vertex.Count - 1
                    If gpObj.Poly(p).Vertex(v).Flag <> 0 Then
                        If nBaseU < 0 And nBaseV < 0 Then
                            x = gpObj.Poly(p).Vertex(v).X
                            y = gpObj.Poly(p).Vertex(v).Y
                            nBaseU = 1
                            nBaseV = 1
                        End If
                        ' Any vertex with a non-zero Flag counts here, and U and V are tracked
                        ' separately, so one box can show a value while the other is blank.
                        If nBaseU > 0 And gpObj.Poly(p).Vertex(v).X <> x Then nBaseU = 0 ' At least one U is different.
                        If nBaseV > 0 And gpObj.Poly(p).Vertex(v).Y <> y Then nBaseV = 0 ' At least one V is different.
                    End If
                Next
            Next
        End If

        Dim xScale, yScale As Single

        ' Decimal mode shows the fraction of a tile to three places. For example, X 150 with
        ' ptTexture.X 100 on a 200 px tile gives 0.250.
        If rbUV_Decimal.Checked Then
            xScale = sizeTextureImage_P.Width
            yScale = sizeTextureImage_P.Height
            sFormat = "0.000"
        ElseIf imageTexture IsNot Nothing Then
            ' Pixel mode shows image pixels as an integer: the same 50 px on a 256 px image shown
            ' at 200 px gives 50 / 0.78125 = 64.
            xScale = sizeTextureImage_P.Width / imageTexture.Width
            yScale = sizeTextureImage_P.Height / imageTexture.Height
            sFormat = "0"
        End If

        If nBaseU > 0 Then
            tb_U.Text = ((x - ptTexture.X) / xScale).ToString(sFormat)
        Else
            tb_U.Text = ""
        End If

        If nBaseV > 0 Then
            ' V is measured upward from the tile's bottom edge, matching the UV entry handler.
            tb_V.Text = ((ptTexture.Y - y) / yScale).ToString(sFormat)
        Else
            tb_V.Text = ""
        End If

    End Sub

#End Region

#Region "Move"

    Private Sub chkTile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkTile.CheckedChanged
        NewBG()
    End Sub


    Private Sub ClearFunctions()

        bDrag = False
        bDrag_H = False
        bDrag_V = False
        bResize = False
        bResize_H = False
        bResize_V = False
        bRotate = False
        ' EnableControls resets the button colours now that every mode is off.
        EnableControls()

    End Sub


    Private Function IsFunction() As Boolean

        ' This returns True while any drag, resize or rotate mode is active.
        Return bDrag Or bDrag_H Or bDrag_V Or bResize Or bResize_H Or bResize_V Or bRotate

    End Function

#End Region

#Region "Drag"
    Private Sub btnDrag_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDrag_H.Click, btnDrag_V.Click, btnDrag.Click

        ' Toggle drag functionality on or off.

        gpRef = gpObj.DeepCopy
        ' A reference copy and an undo snapshot are taken on every click, including the click that
        ' turns a mode off.
        SaveVerticesForUndo()

        ' Clicking the active mode's button turns it off; clicking any other button switches to
        ' that mode alone.
        If bDrag And sender Is btnDrag Or bDrag_H And sender Is btnDrag_H Or bDrag_V And sender Is btnDrag_V Then
            ClearFunctions()
        Else
            ClearFunctions()
            bDrag = sender Is btnDrag
            bDrag_H = sender Is btnDrag_H
            bDrag_V = sender Is btnDrag_V
        End If
        ' ClearFunctions repainted the buttons before the new flag was set, so this second pass is
        ' needed to show the new mode's colour.
        EnableControls()


    End Sub

#End Region

#Region "Resize"

    Private Sub btnResize_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnResize_V.MouseDown, btnResize_H.MouseDown, btnResize.MouseDown

        ' Toggle resize functionality on or off or change the percentage via right-click.

        gpRef = gpObj.DeepCopy
        SaveVerticesForUndo()
        ' The centre is found before either branch, and both the typed resize and the mouse resize
        ' use it.
        ptCenter = FindCenter(False)

        If e.Button = Windows.Forms.MouseButtons.Right Then

            ' A factor above 0.1 is applied. A factor from 0 to 0.1 is ignored without a message,
            ' and only a negative factor shows the message.
            Dim nChange As Single = ChangeEditor.Open("Resize", "factor")
            If nChange > 0.1 Then
                ' btnResize scales both axes, btnResize_H only X and btnResize_V only Y. For
                ' example, a factor of 2 from btnResize_H calls ResizeObject(2, 1).
                ResizeObject(CSng(IIf(sender Is btnResize Or sender Is btnResize_H, nChange, 1)), CSng(IIf(sender Is btnResize Or sender Is btnResize_V, nChange, 1)))
                RefreshData()
                UpdateUVtbs()
                InitializeVertices(True)
                CheckLineTypeGone()
                CalcScrollBars()

                NewBG()
            ElseIf nChange < 0 Then
                MsgBox("Entered factor must be > 0.1.")
            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

            ' A left click toggles modes the same way the drag buttons do.
            If bResize And sender Is btnResize Or bResize_H And sender Is btnResize_H Or bResize_V And sender Is btnResize_V Then
                ClearFunctions()
            Else
                ClearFunctions()
                bResize = sender Is btnResize
                bResize_H = sender Is btnResize_H
                bResize_V = sender Is btnResize_V
            End If

            RefreshData()

        End If

        ' The buttons are re-gated and recoloured whichever mouse button was used.
        EnableControls()


    End Sub


#End Region


End Class
