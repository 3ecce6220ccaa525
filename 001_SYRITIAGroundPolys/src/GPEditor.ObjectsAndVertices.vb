Option Strict On
Option Explicit On

Imports SYRITIA_GroundPolys.Common
Imports SYRITIA_GroundPolys.Geography

Partial Friend Class GPEditor
    Inherits Form

#Region "Variables"

#End Region

#Region "Set up ToolTip"
    ''' <summary>
    ''' Builds imageTT and sizes the tooltip; tt_Draw only draws what this leaves. Any exception,
    ''' e.g. a missing bitmap under Textures_Dpy or an item index of -1 with nothing selected, hides
    ''' the tooltip and beeps.
    ''' </summary>
    Private Sub tt_Popup(ByVal sender As Object, ByVal e As PopupEventArgs) Handles tt.Popup

        Dim iPixels As Integer, getVar As Integer
        Dim sTTImage_LineName As String
        Dim ptTex As Point, rect As Rectangle, bTooNarrow As Boolean = False

        Try
            If e.AssociatedControl Is cbTexture_Main Or e.AssociatedControl Is cbTexture_Back Then
                ' display texture image
                SetImageTT(LoadBitmapCopy(Application.StartupPath & "\Textures_Dpy\" & sTTImage_TextureName & ".bmp"))
            ElseIf e.AssociatedControl Is cbLineType Then
                ' display line def, with texture in background
                ' texture:
                sTTImage_LineName = cbTexture_Main.GetItemText(cbTexture_Main.Items(cbTexture_Main.SelectedIndex))
                ' line def:
                iPixels = -1
                ' iPixels becomes the pattern's width minus one and ptTex its pixel position in
                ' the texture.
                For Each ld As LineDef In listTexture.Item(cbTexture_Main.SelectedIndex).LineDefs
                    If ld.Style.Equals(cbLineType.Items(cbLineType.SelectedIndex).ToString) Then
                        iPixels = ld.Width - 1
                        ptTex = ld.UV
                        Exit For
                    End If
                Next
                ' combine:
                SetImageTT(LoadBitmapCopy(Application.StartupPath & "\Textures_Dpy\" & sTTImage_LineName & ".bmp"))
                If ptTex.X >= 0 And iPixels + ptTex.X < imageTT.Width Then
                    ' line is across texture
                    ' limit the area of the texture
                    rect = New Rectangle(Math.Max(0, ptTex.X - 2), 0, iPixels + 5, imageTT.Height)
                    ' The strip starts two pixels left of the line and is four pixels wider,
                    ' clipped at the right edge. E.g. X = 100 and width 4 give columns 98 to 105;
                    ' it is then rotated so the line runs across.
                    If rect.X + rect.Width > imageTT.Width Then
                        rect.Width = imageTT.Width - rect.X
                    End If
                    SetImageTT(imageTT.Clone(rect, Imaging.PixelFormat.Format24bppRgb))
                    imageTT.RotateFlip(RotateFlipType.Rotate90FlipNone)
                ElseIf ptTex.Y >= 0 And iPixels + ptTex.Y < imageTT.Height Then
                    ' line is down texture
                    ' limit the area of the texture
                    rect = New Rectangle(0, Math.Max(0, imageTT.Height - Math.Max(1, ptTex.Y + iPixels + 1) - 2), imageTT.Width, iPixels + 5)
                    ' ptTex.Y counts up from the bottom of the image. E.g. height 256, Y = 10 and
                    ' width 4 give rows 240 to 247.
                    If rect.Y + rect.Height > imageTT.Height Then
                        rect.Height = imageTT.Height - rect.Y
                    End If
                    SetImageTT(imageTT.Clone(rect, Imaging.PixelFormat.Format24bppRgb))
                    imageTT.RotateFlip(RotateFlipType.RotateNoneFlipNone)
                Else
                    bTooNarrow = True
                End If
            End If

            If Not bTooNarrow Then
                ' scale displayed image to 256 max
                getVar = Math.Max(imageTT.Width, imageTT.Height)
                ' The image shrinks by a whole-number factor: under 256 pixels it is shown full
                ' size, and 512 pixels give a factor of 2 and a 256-pixel tooltip.
                If getVar < MAX_PREVIEW_SIZE Then
                    iPixels = 1
                Else
                    iPixels = (getVar + MAX_PREVIEW_SIZE - 1) \ MAX_PREVIEW_SIZE
                End If
                ' define size of image
                e.ToolTipSize = New Size(imageTT.Width \ iPixels, imageTT.Height \ iPixels)
            Else
                MsgBox("Invalid line definition")
            End If
        Catch ex As Exception
            tt.Hide(e.AssociatedControl)
            Beep()
        End Try

    End Sub

    Private Sub tt_Draw(ByVal sender As Object, ByVal e As DrawToolTipEventArgs) Handles tt.Draw
        ' imageTT is stretched to the bounds sized in tt_Popup.
        e.Graphics.DrawImage(imageTT, e.Bounds)
    End Sub

    Private Shared Function LoadBitmapCopy(ByVal sPath As String) As Bitmap
        ' copies the image so the file is not held open
        Using bmpFile As New Bitmap(sPath)
            Return New Bitmap(bmpFile)
        End Using
    End Function

    Private Sub SetImageTT(ByVal bmp As Bitmap)
        ' disposes the image it replaces
        Dim bmpOld As Bitmap = imageTT
        imageTT = bmp
        If bmpOld IsNot Nothing Then bmpOld.Dispose()
    End Sub

#End Region

#Region "Create object not from SYRITIA"
    Private Sub CreateSYRITIAObject()
        ' initialization code for object created not from SYRITIA

        nScale_M = -1
        ' A scale of -1 and a zero texture size mark both as unknown, so InitializeVertices
        ' derives them from the positions.
        sizeTexture_M = New SizeF(0.0F, 0.0F)

        ' set layer
        If nDefaultLayer > 0 Then
            ' The default layer takes precedence over the object's own, and neither is used unless
            ' it is above zero.
            tbLayer.Text = nDefaultLayer.ToString
        ElseIf gpObj.Layer > 0 Then
            tbLayer.Text = gpObj.Layer.ToString
        End If

        ' set group
        If gpObj.Group = 0 Then
            tbGroup.Text = "Auto"
        Else
            tbGroup.Text = gpObj.Group.ToString
        End If

        tbBackWidth.Text = ""

        ' create polys list:

        If gpObj.Type = 0 Then
            ' polygon:

            gpObj.Poly.Add(New Poly)

            For Each ll As LatLon In PosnFromSYRITIA
                gpObj.Poly(0).Vertex.Add(New Vertex(ll.Lat, ll.Lon))
            Next

            ' convert to XY coordinates and initialize U,Vs
            LatLon2XY()

            InitializeVertices(False)

            ' check for problems with the polygon:
            If CheckSuperimposedVerts(gpObj) Then
                ' The simple-polygon check runs only when no superimposed vertices were reported.
                CheckSimplePoly(gpObj.Poly(0).Vertex)
            End If

        Else
            MakeBaseLine()

            InitializeVertices(False)

            CheckSuperimposedVerts(gpObj)

        End If

    End Sub

#End Region

#Region "Edit SYRITIA object"
    Private Sub EditSYRITIAObject()
        ' initialization code for object passed by object editor
        Dim nPosn As Integer, bUV As Boolean
        Dim sTextureLine As String

        tbLayer.Text = gpObj.Layer.ToString

        ' set group
        If gpObj.Group = 0 Then
            tbGroup.Text = "Auto"
        Else
            tbGroup.Text = gpObj.Group.ToString
        End If

        ' block texture, if any
        ' display back width in metres:
        If gpObj.BackWidth_M > 0 Then
            ' has block texture
            tbBackWidth.Text = (gpObj.BackWidth_M / kDim).ToString("0.0#")
            cbTexture_Back.Text = gpObj.BackTexture
            If cbTexture_Back.Text.StartsWith("<") Then
                cbTextures_LostFocus(cbTexture_Back, Nothing) ' check for change to .Text and display thumbnail
            End If
        End If

        ' texture and line pattern:
        sTextureLine = ""
        cbTexture_Main.Text = gpObj.Texture
        If cbTexture_Main.Text.StartsWith("<") Then
            ' undefined texture
            cbTextures_LostFocus(cbTexture_Main, Nothing) ' check for change to .Text and display thumbnail
        End If

        ' display width in metres:
        tbLineWidth.Text = (gpObj.LineWidth_M / kDim).ToString("0.0#")

        cbLineType.Text = gpObj.LineType

        ' detect totally undimensioned line vertices:
        For nPosn = gpObj.Poly(0).Vertex.Count - 1 To 0 Step -1
            ' When no vertex has a non-zero U or V, the loop runs out and leaves nPosn at -1,
            ' which the test below relies on.
            If gpObj.Poly(0).Vertex(nPosn).U <> 0 Or gpObj.Poly(0).Vertex(nPosn).V <> 0 Then
                Exit For
            End If
        Next

        ' calculate U, V values
        ' =====================
        ' First, get X,Y values from Lat,Lon
        If nPosn < 0 Then
            ' all undimensioned:

            ' make up Xs and Ys from the Lat, Lons
            LatLon2XY()

        Else
            ' some valid Us and/or Vs:

            ' Get the Lat, Lon range of this object
            ' find coverage, assuming terrain height = 0 (since this is normally generated automatically)
            GetLatLonExtremes(gpObj, -1)
        End If

        ' bUndimensionedLine must be set before UpdateLineUVs, which reads it to decide whether to
        ' keep the existing UVs.
        If cbTexture_Main.SelectedIndex >= 0 Then
            ' get line variables
            bUndimensionedLine = IsUndimensionedLine(gpObj, cbTexture_Main.SelectedIndex)

            ' an SYRITIA object with texture defined
            If gpObj.Type = 0 Then
                ' polygon:
                bUV = UpdatePolyUVs(cbTexture_Main.SelectedIndex)

                InitializeVertices(bUV)

                If Not bUV Then
                    ' UVs were not updated, so force update
                    UpdateUVs()
                End If

                If CheckSuperimposedVerts(gpObj) Then
                    CheckSimplePoly(gpObj.Poly(0).Vertex)
                End If

            Else
                ' True means the stored UVs were kept. Patterned and undimensioned lines then
                ' derive screen positions from them or are aligned to the texture; other lines get
                ' fresh UVs.
                bUV = UpdateLineUVs(cbTexture_Main.SelectedIndex)
                If gpObj.LineType <> "" Or bUndimensionedLine Then
                    InitializeVertices(bUV)
                    If Not bUV Then
                        If AlignToTexture(cbTexture_Main.SelectedIndex) Then
                            CalcScrollBars()
                        End If
                    End If
                Else
                    InitializeVertices(False)
                    ' UVs were not updated, so force update
                    UpdateUVs()
                End If

                ' test for superimposed verts/lines:
                CheckSuperimposedVerts(gpObj, gpObj.LineWidth_M / 2)

            End If

        Else
            ' no texture
            UpdateVertices()
            InitializeVertices(False)
        End If
        bEdit = False
        NewBG()

        ' test for problems:
        If (cbTexture_Main.SelectedIndex < 0 And Not cbTexture_Main.Text.StartsWith("<")) _
                Or (gpObj.BackWidth_M > 0 And cbTexture_Back.SelectedIndex < 0 And Not cbTexture_Back.Text.StartsWith("<")) Then

            MsgBox("A texture used by this object is not available.")

        ElseIf (cbTexture_Main.SelectedIndex >= 0 AndAlso Not listTexture.Item(cbTexture_Main.SelectedIndex).DefOK) _
                Or (cbTexture_Back.SelectedIndex >= 0 AndAlso Not listTexture.Item(cbTexture_Back.SelectedIndex).DefOK) Then

            MsgBox("A texture used by this object is not defined in ""Texture_Def.txt"".")

        ElseIf gpObj.LineType <> "" And cbLineType.SelectedIndex < 0 Then

            MsgBox("The line pattern used by this object is not defined.")

        ElseIf sTextureLine <> "" Then
            ' defined texture but no definition for line pattern
            cbLineType.Text = sTextureLine
        End If

    End Sub

    ''' <summary>
    ''' A named texture that is neither uniform nor given a ground size.
    ''' </summary>
    Private Shared Function IsUndimensionedLine(ByRef gpObj As GP, ByVal iTexture As Integer) As Boolean
        Return gpObj.Texture <> "" And Not listTexture(iTexture).Uniform And listTexture(iTexture).Size_M = New SizeF(0.0F, 0.0F)
    End Function

    Private Shared Sub LatLon2XY()
        ' convert from Lat, Lon to XY coordinates (m)

        ' find coverage, assuming terrain height = 0 (since this is normally generated automatically)
        GetLatLonExtremes(gpObj, -1)

        ' latCtr and lonCtr come from the GetLatLonExtremes call above, so it must run first.
        ' Latitude is in radians, as Math.Cos takes radians. Longitude offsets shrink by the
        ' cosine of the centre latitude: at 60 degrees, one degree of longitude spans half the
        ' ground of one degree of latitude.
        Dim dblCos As Double = Math.Cos(gpObj.latCtr)

        For Each p As Poly In gpObj.Poly
            For Each v As Vertex In p.Vertex
                v.X = CSng((v.Lon - gpObj.lonCtr) * dblCos * 6367311.808277457)
                ' Centre latitude minus vertex latitude puts north at the top, since screen Y
                ' grows downward.
                v.Y = CSng((gpObj.latCtr - v.Lat) * 6367311.808277457)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Maps vertices to pbData screen coordinates and sets the texture's screen size and position.
    ''' bUV True lets the stored UVs decide the X,Y, but all-zero UVs or X,Ys override the caller's
    ''' value.
    ''' </summary>
    Private Sub InitializeVertices(ByVal bUV As Boolean)
        ' set X,Y and U,V values

        Dim xMin As Single, xMax As Single, yMin As Single, yMax As Single
        Dim uMin As Single, uMax As Single, vMin As Single, vMax As Single
        Dim xCtr As Single, yCtr As Single, nScale As Double
        Dim nChange As Double, nChangeX As Double, nChangeY As Double
        Dim nLatDist As Double, nLonDist As Double
        Dim xRange As Single, yRange As Single
        Dim nPixels As Integer
        Dim nTexN As Integer

        ' First, get X,Y limits: ___________________________________________________________________________________
        MinMax_XY(gpObj, xMin, xMax, yMin, yMax)

        ' Then, get U,V limits: ____________________________________________________________________________________
        MinMax_UV(gpObj, uMin, uMax, vMin, vMax)

        If uMax = 0 And uMin = 0 And vMax = 0 And vMin = 0 Then
            ' undefined UVs:
            bUV = False

            ' scale in metres per default unit
            nScale_M = -1

        ElseIf xMax = 0 And xMin = 0 And yMax = 0 And yMin = 0 Then
            ' undefined XYs:
            bUV = True

        End If

        ' X,Y are rebuilt from Lat,Lon when they cannot be used: no UVs, no scale yet, or a
        ' zero-width or zero-height extent.
        If Not bUV Or nScale_M < 0 Or xMax = xMin Or yMax = yMin Then
            ' get X,Y values from Lat, Lon values
            LatLon2XY()
            ' get X,Y limits:
            MinMax_XY(gpObj, xMin, xMax, yMin, yMax)
        End If

        ' Next, calculate scale so that object fits on screen: ___________________________________________________
        xCtr = (xMax + xMin) / 2
        yCtr = (yMax + yMin) / 2
        ' Ground units per screen pixel, chosen so both the object and the texture fit inside
        ' pbData less BDR on each side. E.g. a 480-pixel-wide box leaves 400 pixels, so an object
        ' 800 m wide gives 2 m per pixel unless the height ratio is larger.
        nScale = Math.Max(Math.Max(xMax - xMin, sizeTexture_M.Width) / (pbData.Width - BDR - BDR), _
                                  Math.Max(yMax - yMin, sizeTexture_M.Height) / (pbData.Height - BDR - BDR))

        If Not bUV Or nScale_M < 0 Then
            ' position all vertices within the object area:
            For Each p As Poly In gpObj.Poly
                For Each v As Vertex In p.Vertex
                    ' show zoomed in image in screen coordinates, centred:
                    v.X = CSng((v.X - xCtr) / nScale + pbData.Width / 2)
                    v.Y = CSng((v.Y - yCtr) / nScale + pbData.Height / 2)
                Next
            Next

            ' get XY extremes:
            MinMax_XY(gpObj, xMin, xMax, yMin, yMax)

        End If

        xRange = xMax - xMin
        yRange = yMax - yMin
        If xRange = 0 And yRange = 0 Then
            LatLon2XY()
        End If

        ' Callers set nScale_M to -1 to mark it as not yet known.
        If nScale_M <= 0 Then
            ' scale not defined yet: metres per screen unit
            If gpObj.Type = 0 Or (gpObj.Type = 1 And gpObj.LineType = "") Then
                nLatDist = (gpObj.latMax - gpObj.latMin) * 6367311.808277457
                nLonDist = (gpObj.lonMax - gpObj.lonMin) * Math.Cos(gpObj.latCtr) * 6367311.808277457
                ' Ground diagonal of the Lat,Lon extremes over the screen diagonal of the
                ' vertices, e.g. 300 m over 150 pixels gives 2 m per screen unit.
                nScale_M = CSng(Math.Sqrt(nLatDist * nLatDist + nLonDist * nLonDist) / Math.Sqrt(xRange * xRange + yRange * yRange))
            ElseIf nLineLength_Max > 0 Then
                nScale_M = CSng(nLineLength_Max / Math.Max(xMax - xMin, yMax - yMin) * nScale)
            End If
        End If

        ' get texture index:
        nTexN = cbTexture_Main.SelectedIndex

        If nTexN >= 0 And nTexN < listTexture.Count Then
            ' Non-uniform textures are shown over their whole 0..1 range even if the object covers
            ' less.
            If Not listTexture.Item(nTexN).Uniform Then
                ' expand UV range to cover full texture:
                If uMin > 0 Then uMin = 0
                If uMax < 1 Then uMax = 1
                If vMin > 0 Then vMin = 0
                If vMax < 1 Then vMax = 1
            End If

            ' need to set up variables for the UV-calculations
            If Not bUV Then
                ' UVs not defined
                If listTexture.Item(nTexN).Size_M <> New SizeF(0.0F, 0.0F) Then
                    ' texture has a size; complete it from the image's aspect ratio:
                    If sizeTexture_M.Width = 0 Then
                        ' E.g. a height of 10 m and a 512 x 256 image give a width of 20 m. If
                        ' both are zero, both stay zero.
                        sizeTexture_M.Width = sizeTexture_M.Height * imageTexture.Width / imageTexture.Height
                    End If
                    If sizeTexture_M.Height = 0 Then
                        sizeTexture_M.Height = sizeTexture_M.Width * imageTexture.Height / imageTexture.Width
                    End If
                    sizeTextureImage_P = New SizeF(CSng(sizeTexture_M.Width / nScale_M), CSng(sizeTexture_M.Height / nScale_M))
                    ' ptTexture is the screen point of U = 0, V = 0: the texture is centred and
                    ' this is its lower edge, because V grows upward while screen Y grows
                    ' downward.
                    ptTexture = New PointF(CSng((pbData.Width - sizeTextureImage_P.Width) / 2), _
                                           CSng((pbData.Height - sizeTextureImage_P.Height) / 2) + sizeTextureImage_P.Height)
                Else
                    ' free rotation, so:
                    For Each p As Poly In gpObj.Poly
                        For Each v As Vertex In p.Vertex
                            If xMax = 0 And xMin = 0 And yMax = 0 And yMin = 0 Then
                                ' undimensioned object with texture, use texture size and object U values to specify object coverage:
                                v.X = v.U * sizeTextureImage_P.Width + ptTexture.X
                                v.Y = -v.V * sizeTextureImage_P.Height + ptTexture.Y
                            End If
                        Next
                    Next

                    If nScale_M < 0 Then
                        ' set nScale_M if not previously defined
                        nScale_M = CSng(nLineLength_Max / Math.Max(xMax - xMin, yMax - yMin) * nScale)
                    End If

                End If

                ' X,Y values for object have now been adjusted to fit screen area

            End If

            ' UVs not defined:
            If uMax = 0 And uMin = 0 And vMax = 0 And vMin = 0 Then UpdateUVs()
            MinMax_UV(gpObj, uMin, uMax, vMin, vMax) ' find U,V extremes
            xRange = (Math.Max(uMax, 1) - Math.Min(uMin, 0)) * imageTexture.Width
            yRange = (Math.Max(vMax, 1) - Math.Min(vMin, 0)) * imageTexture.Height
            nChangeX = (pbData.Width - BDR - BDR) / xRange
            nChangeY = (pbData.Height - BDR - BDR) / yRange
            ' Screen pixels per texture-image pixel; the smaller ratio makes the whole U,V
            ' coverage fit. E.g. a coverage of 1024 x 512 image pixels in a 400 x 320 area gives
            ' min(0.39, 0.625) = 0.39.
            nScale = Math.Min(nChangeX, nChangeY) ' screen pixels per texture image pixel

            ' Each pass shrinks nScale for the first overflow found, checking texture width,
            ' coverage width, texture height and coverage height in that order. The next pass
            ' rechecks all four. Coverage is compared after CInt rounding, so a fraction of a
            ' pixel over does not shrink it again.
            Do
                ' size of texture data in screen pixels:
                sizeTextureImage_P = New SizeF(CSng(imageTexture.Width * nScale), CSng(imageTexture.Height * nScale))
                xRange = (Math.Max(uMax, 1) - Math.Min(uMin, 0)) * sizeTextureImage_P.Width ' object coverage width in screen pixels
                yRange = (Math.Max(vMax, 1) - Math.Min(vMin, 0)) * sizeTextureImage_P.Height ' object coverage height in screen pixels
                ' calculate scale to ensure texture fits screen horizontally and vertically:
                nPixels = pbData.Width - BDR - BDR
                nChange = nScale
                If sizeTextureImage_P.Width > nPixels Then
                    nScale *= nPixels / sizeTextureImage_P.Width
                ElseIf CInt(xRange) > nPixels Then
                    nScale *= nPixels / xRange
                Else
                    nPixels = pbData.Height - BDR - BDR
                    If sizeTextureImage_P.Height > nPixels Then
                        nScale *= nPixels / sizeTextureImage_P.Height
                    ElseIf CInt(yRange) > nPixels Then
                        nScale *= nPixels / yRange
                    Else
                        ' fits on screen properly; no need to adjust further
                        Exit Do
                    End If
                End If
                ' adjust vars for new scale:
                xRange *= CSng(nScale / nChange)
                yRange *= CSng(nScale / nChange)
            Loop

            ' calculate position of texture on screen
            ptTexture = New PointF((pbData.Width - xRange) / 2 - Math.Min(uMin, 0) * sizeTextureImage_P.Width, _
                                  (pbData.Height - yRange) / 2 + Math.Max(vMax, 1) * sizeTextureImage_P.Height)

            ' ptTexture.X leaves -uMin texture widths left of U = 0, so a coverage starting at U =
            ' -0.5 puts U = 0 half a texture width inside the centred coverage.
            If bUV Then
                ' now convert U,Vs to X,Ys:
                For Each p As Poly In gpObj.Poly
                    For Each v As Vertex In p.Vertex

                        ' X, Y defined:
                        v.X = v.U * sizeTextureImage_P.Width + ptTexture.X
                        ' V is negated because screen Y grows downward; V = 1 lands one texture
                        ' height above ptTexture.Y.
                        v.Y = -v.V * sizeTextureImage_P.Height + ptTexture.Y

                    Next
                Next
            End If

            ' update size variables
            If Not bFixedCoverage Then
                ' not calculated before, so set as texture size:
                sizeTexture_M = New SizeF(CSng(sizeTextureImage_P.Width * nScale_M), CSng(sizeTextureImage_P.Height * nScale_M))
            End If

            ' test for undimensioned line:
            If Not bUndimensionedLine Then
                tbTextureSize_X.Text = FormatDist(sizeTexture_M.Width)  ' width of texture in m
                tbTextureSize_Y.Text = FormatDist(sizeTexture_M.Height)  ' height of texture in m
            Else
                ' An undimensioned line has no ground size, so the size boxes are left blank.
                tbTextureSize_X.Text = ""
                tbTextureSize_Y.Text = ""
            End If

        End If

        ' adjust to defaults:
        nZoom = 1

        ' and set scroll bar extremes and steps
        CalcScrollBars()

        ' enable controls if to be adjusted by user:
        EnableControls()

    End Sub

    Private Sub MinMax_XY(ByRef gpData As GP, ByRef xMin As Single, ByRef xMax As Single, ByRef yMin As Single, ByRef yMax As Single)
        ' With no vertices the extremes stay at Single.MinValue and Single.MaxValue, so callers'
        ' zero tests fail.
        xMax = Single.MinValue
        xMin = Single.MaxValue
        yMax = Single.MinValue
        yMin = Single.MaxValue

        For Each p As Poly In gpData.Poly
            For Each v As Vertex In p.Vertex
                If v.X > xMax Then xMax = v.X
                If v.X < xMin Then xMin = v.X
                If v.Y > yMax Then yMax = v.Y
                If v.Y < yMin Then yMin = v.Y
            Next
        Next

    End Sub

    Private Sub MinMax_UV(ByRef gpData As GP, ByRef uMin As Single, ByRef uMax As Single, ByRef vMin As Single, ByRef vMax As Single)
        uMax = Single.MinValue
        uMin = Single.MaxValue
        vMax = Single.MinValue
        vMin = Single.MaxValue

        For Each p As Poly In gpData.Poly
            For Each v As Vertex In p.Vertex
                If v.U > uMax Then uMax = v.U
                If v.U < uMin Then uMin = v.U
                If v.V > vMax Then vMax = v.V
                If v.V < vMin Then vMin = v.V
            Next
        Next

    End Sub

    Private Shared Sub UpdateVertices()
        ' updates the vertices of gpObj from the position passed by the object editor

        Dim dlat As Double, dLon As Double

        If (gpObj.Type = 0 AndAlso gpObj.Poly(0).Vertex.Count = PosnFromSYRITIA.Count) _
                OrElse (gpObj.Type = 1 AndAlso gpObj.LinePosn.Count = PosnFromSYRITIA.Count) Then
            ' vertex count unchanged

            If gpObj.Type = 0 Then
                ' polygon:

                For iLatLon As Integer = 0 To gpObj.Poly(0).Vertex.Count - 1
                    ' Only Lat and Lon are replaced; X, Y, U and V stay as they were.
                    gpObj.Poly(0).Vertex(iLatLon).Lat = PosnFromSYRITIA(iLatLon).Lat
                    gpObj.Poly(0).Vertex(iLatLon).Lon = PosnFromSYRITIA(iLatLon).Lon
                Next

            Else
                ' rectangle poly:

                ' don't redefine points

                dlat = PosnFromSYRITIA(0).Lat - gpObj.LinePosn(0).Lat
                dLon = PosnFromSYRITIA(0).Lon - gpObj.LinePosn(0).Lon
                ' Segment poly i has vertices 0 and 3 at line point i and vertices 1 and 2 at
                ' point i+1. Each end moves by its own point's shift, so the poly keeps its width.
                ' Reassigning dlat and dLon halfway carries point i+1's shift into the next pass.
                ' PosnFromSYRITIA must hold one more point than there are polys.
                For i As Integer = 0 To gpObj.Poly.Count - 1
                    gpObj.Poly(i).Vertex(0).Lat += dlat
                    gpObj.Poly(i).Vertex(0).Lon += dLon
                    gpObj.Poly(i).Vertex(3).Lat += dlat
                    gpObj.Poly(i).Vertex(3).Lon += dLon
                    dlat = PosnFromSYRITIA(i + 1).Lat - gpObj.LinePosn(i + 1).Lat
                    dLon = PosnFromSYRITIA(i + 1).Lon - gpObj.LinePosn(i + 1).Lon
                    gpObj.Poly(i).Vertex(1).Lat += dlat
                    gpObj.Poly(i).Vertex(1).Lon += dLon
                    gpObj.Poly(i).Vertex(2).Lat += dlat
                    gpObj.Poly(i).Vertex(2).Lon += dLon
                Next

                ' adjust linePosn:
                For i As Integer = 0 To gpObj.LinePosn.Count - 1
                    ' LinePosn is overwritten only after the loop above, which measures the shifts
                    ' against its old values.
                    gpObj.LinePosn(i).Lat = PosnFromSYRITIA(i).Lat
                    gpObj.LinePosn(i).Lon = PosnFromSYRITIA(i).Lon
                Next
            End If

        Else
            ' vertex counts for polys and lines in gpObj.Poly have changed:

            gpObj.Poly.Clear()

            ' With a changed count the old vertices cannot be matched to the new positions, so
            ' everything is rebuilt from PosnFromSYRITIA.
            If gpObj.Type = 0 Then
                gpObj.Poly.Add(New Poly)

                For Each ll As LatLon In PosnFromSYRITIA
                    gpObj.Poly(0).Vertex.Add(New Vertex(ll.Lat, ll.Lon))
                Next
            Else
                gpObj.LinePosn.Clear()
                For Each ll As LatLon In PosnFromSYRITIA
                    gpObj.LinePosn.Add(New LatLon(ll.Lat, ll.Lon))
                Next

                ' set polys: 
                gpObj.Poly = MakeLinePolys(gpObj.LinePosn, gpObj.LineWidth_M)
            End If

            ' convert to XY coordinates:
            LatLon2XY()

        End If

    End Sub

    ''' <summary>
    ''' Warns about the first pair of positions closer than nTolerance; for lines only consecutive
    ''' positions count. Returns True when none was found, and callers run CheckSimplePoly only
    ''' then.
    ''' </summary>
    Private Function CheckSuperimposedVerts(ByRef gpData As GP, Optional ByVal nTolerance As Single = 0.01) As Boolean
        ' tests for vertices with approximately the same lat-lon coordinates

        ' To test for problems with superimposed lines,
        ' set nTolerance as half the line width within which adjacent lines are to be tested

        Dim d As Integer, i As Integer
        Dim nLat As Double, nLon As Double

        ' The pairs come from PosnFromSYRITIA, not from the vertices of gpData; only gpData.Type is
        ' read from it.
        For d = 0 To PosnFromSYRITIA.Count - 2
            For i = PosnFromSYRITIA.Count - 1 To d + 1 Step -1
                ' Distances are taken in metres along each axis, and both must be under
                ' nTolerance, so the test is a square box. The default 0.01 is 1 cm.
                nLat = Math.Abs(PosnFromSYRITIA(d).Lat - PosnFromSYRITIA(i).Lat) * 6367311.808277457
                nLon = Math.Abs(PosnFromSYRITIA(d).Lon - PosnFromSYRITIA(i).Lon) * Math.Cos(PosnFromSYRITIA(d).Lat) * 6367311.808277457

                If nLat < nTolerance AndAlso nLon < nTolerance Then
                    ' for lines, only test adjacent vertices:
                    If gpData.Type = 0 Or i = d + 1 Then
                        ' found a vertex nearly at the same place as a previous vertex:
                        MsgBox("Vertices " & d.ToString & " and " & i.ToString & " are or are nearly superimposed.  The object may not be drawn in FlightSim as you " & _
                               "expect")
                        Exit For
                    End If
                End If
            Next
            ' The inner Exit For leaves i above d; a loop that runs out ends with i = d. So i > d
            ' means a pair was found, and only that first pair is reported.
            If i > d Then
                Exit For
            End If
        Next

        ' With fewer than two positions neither loop body runs and the result is True.
        Return i <= d

    End Function

    Private Shared Function UpdateLineUVs(ByVal iTexture As Integer) As Boolean
        ' moves the line polys to the position passed by the object editor
        ' returns True if the existing UVs are kept

        Dim d As Integer, dLat As Double, dLon As Double
        Dim tmpPoly As Poly

        UpdateLineUVs = True

        ' The polys can be shifted in place only when the point count is unchanged and there is
        ' one segment poly per pair of consecutive points, e.g. 5 positions and 4 polys.
        If gpObj.LinePosn.Count = PosnFromSYRITIA.Count And gpObj.LinePosn.Count = gpObj.Poly.Count + 1 And _
                gpObj.Poly.Count = gpObj.LinePosn.Count - 1 Then
            ' same vertex count

            ' start at end, making end points the same:
            d = PosnFromSYRITIA.Count - 1
            dLat = PosnFromSYRITIA(d).Lat - gpObj.LinePosn(d).Lat
            dLon = PosnFromSYRITIA(d).Lon - gpObj.LinePosn(d).Lon
            gpObj.LinePosn(d).Lat = PosnFromSYRITIA(d).Lat
            gpObj.LinePosn(d).Lon = PosnFromSYRITIA(d).Lon

            ' Walking backwards, dLat and dLon hold how far the following line point moved, and
            ' each earlier point must have moved by the same amount. So only a shift of the whole
            ' line keeps the existing polys. The first point that moved differently exits with d
            ' at its index and forces a rebuild; if every point passes, the loop ends with d = -1.
            ' The limit 1.5705214855349277E-10 times 6367311.808277457 is 0.001, the 1 mm of the
            ' comment.
            For d = PosnFromSYRITIA.Count - 2 To 0 Step -1
                ' compare preceding vertex with its counterpart in PosnFromSYRITIA (tolerance 1 mm)
                If Math.Abs(PosnFromSYRITIA(d).Lat - gpObj.LinePosn(d).Lat - dLat) > 1.5705214855349277E-10 Or _
                    Math.Abs(PosnFromSYRITIA(d).Lon - gpObj.LinePosn(d).Lon - dLon) > 1.5705214855349277E-10 Then
                    ' vertex moved differently; line must be rebuilt
                    Exit For
                End If

                ' are there changes in this poly?
                If (dLat <> 0) Or (dLon <> 0) Then
                    ' yes:

                    gpObj.Poly(d).Vertex(1).Lat += dLat
                    gpObj.Poly(d).Vertex(1).Lon += dLon
                    gpObj.Poly(d).Vertex(2).Lat += dLat
                    gpObj.Poly(d).Vertex(2).Lon += dLon
                    ' Vertices 1 and 2 sit at the later point of segment d and vertices 0 and 3 at
                    ' the earlier one. The later point's shift is applied first; dLat and dLon are
                    ' then reloaded with point d's own shift, which is also the reference for the
                    ' next earlier point.
                    dLat = PosnFromSYRITIA(d).Lat - gpObj.LinePosn(d).Lat
                    dLon = PosnFromSYRITIA(d).Lon - gpObj.LinePosn(d).Lon
                    gpObj.Poly(d).Vertex(0).Lat += dLat
                    gpObj.Poly(d).Vertex(0).Lon += dLon
                    gpObj.Poly(d).Vertex(3).Lat += dLat
                    gpObj.Poly(d).Vertex(3).Lon += dLon

                    ' update start of LinePosn
                    gpObj.LinePosn(d).Lat = PosnFromSYRITIA(d).Lat
                    ' LinePosn(d) is overwritten only after its old value has been used for dLat
                    ' and dLon.
                    gpObj.LinePosn(d).Lon = PosnFromSYRITIA(d).Lon
                End If
            Next
        Else
            ' indicate not updating polys vertices by Lat Lon
            d = 0
        End If

        ' A changed point count reaches here through d = 0.
        If d >= 0 Then
            ' line must be rebuilt from the positions

            If bUndimensionedLine Then
                ' keep existing vertices:
                tmpPoly = gpObj.Poly(0).DeepCopy

                ' MakeBaseLine replaces gpObj.Poly, so poly 0 was deep-copied first. Only X, Y, U
                ' and V are written back; Lat and Lon come from the rebuilt line. Returning True
                ' tells the caller to keep these UVs.
                MakeBaseLine()

                ' recover UVs
                For d = 0 To tmpPoly.Vertex.Count - 1
                    gpObj.Poly(0).Vertex(d).X = tmpPoly.Vertex(d).X
                    gpObj.Poly(0).Vertex(d).Y = tmpPoly.Vertex(d).Y
                    gpObj.Poly(0).Vertex(d).U = tmpPoly.Vertex(d).U
                    gpObj.Poly(0).Vertex(d).V = tmpPoly.Vertex(d).V
                Next

                ' use the existing UVs
                Return True

            Else
                ' rebuild line from positions:
                MakeBaseLine()

                If gpObj.LineType <> "" Then
                    StraightenLine()
                End If

                UpdateLineUVs = False
            End If
        End If

    End Function

    Private Shared Sub MakeBaseLine()
        ' initializes the line positions and makes the line polys
        gpObj.LinePosn.Clear()
        ' New LatLon instances are added, so later edits to LinePosn do not alter PosnFromSYRITIA.
        For Each lp As LatLon In PosnFromSYRITIA
            gpObj.LinePosn.Add(New LatLon(lp.Lat, lp.Lon))
        Next

        gpObj.Poly = MakeLinePolys(gpObj.LinePosn, gpObj.LineWidth_M)

        ' MakeLinePolys replaced gpObj.Poly, so X,Y must be recomputed.
        LatLon2XY()

    End Sub

    ''' <summary>
    ''' The line is straightened first, screen positions are then derived from its UVs, and only
    ''' after alignment are the scroll bars and U,V boxes updated.
    ''' </summary>
    Private Sub MakeStraightLine(ByVal iTexture As Integer)
        ' straightens the line
        ' and recalculates UVs according to selected texture:
        StraightenLine()

        ' Initialize vertices from UVs:
        InitializeVertices(True)

        ' align to texture:
        If AlignToTexture(iTexture) Then
            CalcScrollBars()

            ' scale UVtbs to match any scale changes:
            UpdateUVtbs()
        End If

    End Sub

#End Region

End Class
