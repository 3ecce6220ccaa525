' Turns a ground object's path and polygon data into textured geometry and draws it for editing,
' all through state shared on the form such as gpObj, imageTexture, sizeTexture_M and
' PosnFromSYRITIA. StraightenLine rebuilds a line object as one quad per path segment, with X/Y
' laid out along a straightened strip and U/V taken from the line style's column or row of the
' texture. It also loads imageTexture, which AlignToTexture then needs to snap those quads onto
' the displayed texture. UpdatePolyUVs reconciles the first polygon with positions received in
' PosnFromSYRITIA, keeping existing X/Y and U/V where segments still match and otherwise falling
' back to LatLon2XY. CheckSimplePoly warns about self-crossing outlines, and UpdateDisplay renders
' every polygon's X/Y outline and vertex markers into the picture box.
Imports System.Collections.Generic
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports Microsoft.Win32

Partial Friend Class GPEditor
  Inherits Form

  ''' <summary>
  ''' Shown by CheckSimplePoly when a crossing outline also fails Common.MakeTriangles.
  ''' </summary>
  Private Const MSG_CANNOT_TRIANGULATE As String = "This object cannot be properly triangulated"


#Region "Standard Environmental and Form Variables, Initialization and Termination"

#End Region

#Region "SYRITIA Interface"

#End Region

#Region "Mouse Movement/Position"

  ''' <summary>
  ''' Rebuilds gpObj.Poly from gpObj.LinePosn as one four-vertex quad per path segment, each with
  ''' lat/lon corners offset to both sides of the path, X/Y on a straightened strip and U/V from the
  ''' line style's strip of the texture. Returns False only when the style's UV is negative in both
  ''' axes; if the texture or style index is not found, gpObj.Poly is left untouched and True is
  ''' returned.
  ''' </summary>
  Friend Shared Function StraightenLine() As Boolean
    Dim fLineWidth, uRight, uLeft, nLineLength_M, vTop, vBottom As Single
    Dim nLineLength, nLineDist, nCoveredLineDist, nAngle_Prev, nAngle, nDeltaAngle_This, nDeltaAngle_Prev As Double
    Dim iLineDef, iTexture As Integer
    Dim ptCenters(-1) As PointF
    Dim ldLine As New Common.LineDef
    Dim str As String = ""
    ' The list is searched from the end, so with duplicate names (compared case-insensitively) the
    ' last entry wins; -1 means not found.
    iTexture = Common.listTexture.Count - 1
    Do While iTexture >= 0
      If Common.listTexture(iTexture).Name.Equals(gpObj.Texture, StringComparison.OrdinalIgnoreCase) Then Exit Do
      iTexture -= 1
    Loop
    If iTexture >= 0 Then
      ' imageTexture stays set after this call; AlignToTexture and the U/V normalisation below
      ' divide by its pixel size.
      imageTexture = New Bitmap(Application.StartupPath & "/Textures_Dpy/" & Common.listTexture(iTexture).Name & ".bmp")
      iLineDef = GetStyleIndex(Common.listTexture(iTexture).Name, gpObj.LineType)
      If iLineDef >= 0 AndAlso iLineDef < Common.listTexture(iTexture).LineDefs.Count Then
        ' ptCenters gets one offset per path point; each quad corner below is the path point plus
        ' or minus that offset, with Y subtracted from latitude and X added to longitude on one
        ' side and the reverse on the other.
        Common.CalcLineOffsets(gpObj.LinePosn, gpObj.LineWidth_M, ptCenters, False)
        gpObj.Poly.Clear()
        ' Half the line width; the cross-strip coordinate of every corner is plus or minus this
        ' value, so the strip is centered on 0.
        fLineWidth = CSng(gpObj.LineWidth_M / 2)
        ' Running total of segment lengths; the last point adds nothing because it has no
        ' following segment.
        nLineLength_Max = 0
        nDeltaAngle_Prev = 0
        If imageTexture IsNot Nothing AndAlso gpObj.LineType <> "" AndAlso iLineDef >= 0 AndAlso iLineDef < Common.listTexture(iTexture).LineDefs.Count Then
          ldLine = Common.listTexture(iTexture).LineDefs(iLineDef)
          ' UV.X >= 0 selects a vertical strip (cross-strip maps to X and U, along-strip to Y and
          ' V) and otherwise a horizontal one; both negative means the definition is unusable.
          If ldLine.UV.X >= 0 Or ldLine.UV.Y >= 0 Then
            For n As Integer = 0 To gpObj.LinePosn.Count - 1
              If n < gpObj.LinePosn.Count - 1 Then
                ' For the last point the call is skipped, so nLineLength and nAngle keep the final
                ' segment's values; they only advance nLineDist, which is not read again.
                Geography.GreatCircle(gpObj.LinePosn(n).Lat, gpObj.LinePosn(n).Lon, gpObj.LinePosn(n + 1).Lat, gpObj.LinePosn(n + 1).Lon, nLineLength, nAngle, True)
              End If
              ' Scaled into the same unit as LineWidth_M, since the two are combined in every
              ' corner coordinate below.
              nLineLength_M = CSng(nLineLength * 6367311.808277457)
              If n < gpObj.LinePosn.Count - 1 Then nLineLength_Max += nLineLength_M
              If n > 0 And n < gpObj.LinePosn.Count - 1 Then
                ' Miter at an interior joint: the corners slide along the strip by half-width ×
                ' tan(half the bearing change), one side forward and the other back, so adjoining
                ' quads meet at the joint. Example: half-width 5 and a turn of π/2 radians give 5
                ' × tan(π/4) = 5.
                nDeltaAngle_This = CSng(fLineWidth * Math.Tan((nAngle - nAngle_Prev) / 2))
              Else
                nDeltaAngle_This = 0
              End If
              ' Point 0 only seeds the running distances; each later point n closes the quad for
              ' segment n-1 to n.
              If n > 0 Then
                gpObj.Poly.Add(New Common.Poly)
                With gpObj.Poly.Item(gpObj.Poly.Count - 1)
                  ' Corners run previous-point side A, this-point side A, this-point side B,
                  ' previous-point side B, so vertices 0 and 1 form one edge and 2 and 3 the
                  ' other; the U assignment below and AlignToTexture rely on that split.
                  .Vertex.Add(New Common.Vertex(gpObj.LinePosn(n - 1).Lat - ptCenters(n - 1).Y, gpObj.LinePosn(n - 1).Lon + ptCenters(n - 1).X))
                  .Vertex.Add(New Common.Vertex(gpObj.LinePosn(n).Lat - ptCenters(n).Y, gpObj.LinePosn(n).Lon + ptCenters(n).X))
                  .Vertex.Add(New Common.Vertex(gpObj.LinePosn(n).Lat + ptCenters(n).Y, gpObj.LinePosn(n).Lon - ptCenters(n).X))
                  .Vertex.Add(New Common.Vertex(gpObj.LinePosn(n - 1).Lat + ptCenters(n - 1).Y, gpObj.LinePosn(n - 1).Lon - ptCenters(n - 1).X))
                  If ldLine.UV.X >= 0 Then
                    uLeft = CSng(CDbl(ldLine.UV.X) / imageTexture.Width)
                    uRight = CSng(CDbl(ldLine.UV.X + ldLine.Width) / imageTexture.Width)
                    ' X is plus or minus half the width, and Y runs from the segment's start
                    ' distance (nCoveredLineDist) to its end (nLineDist), adjusted by the previous
                    ' joint's miter at the start and this joint's at the end. E.g. segments of 100
                    ' then 50 give Y spans 0–100 and 100–150 before miters.
                    .Vertex.Item(0).XY(fLineWidth, nCoveredLineDist + nDeltaAngle_Prev)
                    .Vertex.Item(3).XY(-fLineWidth, nCoveredLineDist - nDeltaAngle_Prev)
                    .Vertex.Item(1).XY(fLineWidth, nLineDist - nDeltaAngle_This)
                    .Vertex.Item(2).XY(-fLineWidth, nLineDist + nDeltaAngle_This)
                  Else
                    vTop = CSng(CDbl(ldLine.UV.Y) / imageTexture.Height)
                    vBottom = CSng(CDbl(ldLine.UV.Y + ldLine.Width) / imageTexture.Height)
                    ' Same layout with axes swapped for a horizontal strip: X runs along the line
                    ' and Y is plus or minus half the width.
                    .Vertex.Item(0).XY(nCoveredLineDist + nDeltaAngle_Prev, fLineWidth)
                    .Vertex.Item(3).XY(nCoveredLineDist - nDeltaAngle_Prev, -fLineWidth)
                    .Vertex.Item(1).XY(nLineDist - nDeltaAngle_This, fLineWidth)
                    .Vertex.Item(2).XY(nLineDist + nDeltaAngle_This, -fLineWidth)
                  End If
                  ' Point 0 set nLineDist to the first segment's length, so here nLineDist is this
                  ' segment's end and becomes the next quad's start.
                  nCoveredLineDist = nLineDist
                  nLineDist += nLineLength_M
                End With
              Else
                nCoveredLineDist = 0
                nLineDist = nLineLength_M
              End If
              nDeltaAngle_Prev = nDeltaAngle_This
              nAngle_Prev = nAngle
            Next
            ' For an undimensioned line the first quad is stretched to the full summed length,
            ' centered on its current midpoint, and the texture size is derived from the style
            ' strip instead of the texture's stored Size_M.
            If IsUndimensionedLine(gpObj, iTexture) Then
              bUndimensionedLine = True
              If ldLine.UV.X >= 0 Then
                ' X0 − X3 is the full line width (half width minus its negative), so this works
                ' out to nLineLength_Max, the new along-strip length.
                uRight = CSng((gpObj.Poly.Item(0).Vertex.Item(0).X - gpObj.Poly.Item(0).Vertex.Item(3).X) * nLineLength_Max / gpObj.LineWidth_M)
                ' Moves the start back by half of the extra length (L minus the current Y0 to Y1
                ' span) before setting the far end to start + L. Example: span 0–40 with L = 100
                ' moves the start to −30 and the end to 70.
                gpObj.Poly.Item(0).Vertex.Item(0).Y -= (uRight - gpObj.Poly.Item(0).Vertex.Item(1).Y + gpObj.Poly.Item(0).Vertex.Item(0).Y) / 2
                gpObj.Poly.Item(0).Vertex.Item(3).Y -= (uRight - gpObj.Poly.Item(0).Vertex.Item(2).Y + gpObj.Poly.Item(0).Vertex.Item(3).Y) / 2
                gpObj.Poly.Item(0).Vertex.Item(1).Y = gpObj.Poly.Item(0).Vertex.Item(0).Y + uRight
                gpObj.Poly.Item(0).Vertex.Item(2).Y = gpObj.Poly.Item(0).Vertex.Item(3).Y + uRight
                ' Texture width is scaled so the style strip's pixel width spans exactly
                ' LineWidth_M, and height follows the image aspect ratio. E.g. 256 px image, 32 px
                ' strip and a width of 4 give a texture 32 wide.
                uRight = CSng(gpObj.LineWidth_M * imageTexture.Width / ldLine.Width)
                sizeTexture_M = New SizeF(uRight, CSng(uRight * imageTexture.Height / imageTexture.Width))
              Else
                uRight = CSng((gpObj.Poly.Item(0).Vertex.Item(0).Y - gpObj.Poly.Item(0).Vertex.Item(3).Y) * nLineLength_Max / gpObj.LineWidth_M)
                gpObj.Poly.Item(0).Vertex.Item(0).X -= (uRight - gpObj.Poly.Item(0).Vertex.Item(1).X + gpObj.Poly.Item(0).Vertex.Item(0).X) / 2
                gpObj.Poly.Item(0).Vertex.Item(3).X -= (uRight - gpObj.Poly.Item(0).Vertex.Item(2).X + gpObj.Poly.Item(0).Vertex.Item(3).X) / 2
                gpObj.Poly.Item(0).Vertex.Item(1).X = gpObj.Poly.Item(0).Vertex.Item(0).X + uRight
                gpObj.Poly.Item(0).Vertex.Item(2).X = gpObj.Poly.Item(0).Vertex.Item(3).X + uRight
                uRight = CSng(gpObj.LineWidth_M * imageTexture.Height / ldLine.Width)
                sizeTexture_M = New SizeF(CSng(uRight * imageTexture.Width / imageTexture.Height), uRight)
              End If
            Else
              ' Otherwise the texture's stored size in the texture list is used.
              sizeTexture_M = Common.listTexture(iTexture).Size_M
            End If
            If ldLine.UV.X >= 0 Then
              ' A zero height is replaced by the line width scaled by the style's Pixels to Width
              ' ratio.
              If sizeTexture_M.Height = 0 Then sizeTexture_M.Height = gpObj.LineWidth_M * ldLine.Pixels / ldLine.Width
              ' fLineWidth is reused as a V offset: V = Y / Height − (L / Height − 1) / 2 puts V =
              ' 0.5 at the middle of the summed length L, so the texture repeats symmetrically
              ' about the center. Example: L = 30, Height = 10 gives offset 1, so V runs from −1
              ' at Y = 0 to 2 at Y = 30.
              fLineWidth = CSng((nLineLength_Max / sizeTexture_M.Height - 1) / 2)
              uLeft = CSng(CDbl(ldLine.UV.X) / imageTexture.Width)
              uRight = CSng(CDbl(ldLine.UV.X + ldLine.Width) / imageTexture.Width)
              For Each polyItem In gpObj.Poly
                For Each v In polyItem.Vertex
                  ' Non-negative X is the edge of vertices 0 and 1, which takes the strip's right
                  ' U; the other edge takes the left.
                  If v.X >= 0 Then
                    v.U = uRight
                  Else
                    v.U = uLeft
                  End If
                  v.V = v.Y / sizeTexture_M.Height - fLineWidth
                Next
              Next
            Else
              ' Horizontal-strip counterpart: U follows X along the line, centered the same way,
              ' and V takes the strip's top or bottom by the sign of Y.
              If sizeTexture_M.Width = 0 Then sizeTexture_M.Width = gpObj.LineWidth_M * ldLine.Pixels / ldLine.Width
              fLineWidth = CSng((nLineLength_Max / sizeTexture_M.Width - 1) / 2)
              vTop = CSng(CDbl(ldLine.UV.Y) / imageTexture.Height)
              vBottom = CSng(CDbl(ldLine.UV.Y + ldLine.Width) / imageTexture.Height)
              For Each polyItem In gpObj.Poly
                For Each v In polyItem.Vertex
                  v.U = v.X / sizeTexture_M.Width - fLineWidth
                  If v.Y >= 0 Then
                    v.V = vTop
                  Else
                    v.V = vBottom
                  End If
                Next
              Next
            End If
          Else
            str = "Invalid definition for this line style/pattern."
          End If
        End If
      End If
    End If
    ' True means no message was shown.
    If str <> "" Then MsgBox(str)
    Return str = ""
  End Function

  Private Sub UpdateLinePolyLatLon(ByRef p As Common.Poly)
  End Sub

  ''' <summary>
  ''' Snaps the X (vertical strip) or Y (horizontal strip) of every vertex of every poly onto the
  ''' line style's strip as it appears in the displayed texture image, leaving the along-strip
  ''' coordinate unchanged. Needs imageTexture loaded; returns False after a message when the
  ''' texture index, style or its UV is unusable.
  ''' </summary>
  Private Shared Function AlignToTexture(ByVal iTexture As Integer) As Boolean
    Dim iLineDef As Integer
    Dim nTextureLeft_P, nLineWidth_M, nTextureLeft_M As Double
    Dim ld As Common.LineDef
    Dim str As String = ""
    If imageTexture IsNot Nothing AndAlso iTexture >= 0 AndAlso iTexture < Common.listTexture.Count AndAlso gpObj.LineType <> "" Then
      iLineDef = GetStyleIndex(Common.listTexture(iTexture).Name, gpObj.LineType)
      If iLineDef >= 0 Then
        ld = Common.listTexture(iTexture).LineDefs(iLineDef)
        If ld.UV <> New PointF(-1, -1) Then
          If ld.UV.X >= 0 Then
            ' sizeTextureImage_P over the image's pixel size converts texture pixels into display
            ' units, offset from ptTexture. Example: a 256 px image shown 512 wide, UV.X = 64,
            ' strip width 32 and ptTexture.X = 100 give left edge 228, width 64 and half-texel 1,
            ' so vertices 0 and 1 get X = 293 and the rest X = 229.
            nLineWidth_M = ld.Width * sizeTextureImage_P.Width / imageTexture.Width
            nTextureLeft_M = ptTexture.X + CSng(sizeTextureImage_P.Width * ld.UV.X / imageTexture.Width)
            ' Half a texel in display units, added to every snapped edge.
            nTextureLeft_P = CSng(0.5# * sizeTextureImage_P.Width / imageTexture.Width)
            For nPoly As Integer = 0 To gpObj.Poly.Count - 1
              ' Indices below 2 are the edge StraightenLine gives positive cross-strip X, so they
              ' take the far side of the strip.
              For nVertex As Integer = gpObj.Poly.Item(nPoly).Vertex.Count - 1 To 0 Step -1
                gpObj.Poly.Item(nPoly).Vertex.Item(nVertex).X = CSng(nTextureLeft_M + CSng(IIf(nVertex < 2, nLineWidth_M, 0)) + nTextureLeft_P)
              Next nVertex
            Next nPoly
          Else
            nLineWidth_M = ld.Width * sizeTextureImage_P.Height / imageTexture.Height
            ' Horizontal strips extend toward smaller Y from ptTexture.Y: the strip's top offset
            ' is subtracted, and vertices 2 and above sit a further strip width away.
            nTextureLeft_M = ptTexture.Y - CSng(sizeTextureImage_P.Height * ld.UV.Y / imageTexture.Height)
            nTextureLeft_P = CSng(0.5# * sizeTextureImage_P.Height / imageTexture.Height)
            For nPoly As Integer = 0 To gpObj.Poly.Count - 1
              For nVertex As Integer = gpObj.Poly.Item(nPoly).Vertex.Count - 1 To 0 Step -1
                gpObj.Poly.Item(nPoly).Vertex.Item(nVertex).Y = CSng(nTextureLeft_M - CSng(IIf(nVertex >= 2, nLineWidth_M, 0)) - nTextureLeft_P)
              Next nVertex
            Next nPoly
          End If
        Else
          str = "Line definition not available"
        End If
      Else
        str = "Line definition not available"
      End If
    Else
      str = "Invalid texture and/or line definition index"
    End If
    If str <> "" Then MsgBox(str)
    Return str = ""
  End Function

  ''' <summary>
  ''' Reconciles the first polygon with the positions in PosnFromSYRITIA. Returns True when the
  ''' existing texture placement was kept or re-derived, False when X/Y had to be rebuilt by
  ''' LatLon2XY.
  ''' </summary>
  Private Shared Function UpdatePolyUVs(ByVal iTexture As Integer) As Boolean
    Dim bRtn As Boolean = True
    Dim bFound As Boolean
    Dim iVertex_PosnFromSYRITIA, iVertex_gpObj, iVertex_Polynearest, iVertex_Clone, iVertex_First, iVertex_Last, nIntersections As Integer
    Dim nDistance_Max, nBearing_Max, nBearing, nDistance, x1, y1, x2, y2, nDeltaU, nDeltaV, dX, dY, nU, nV, sin_rotate, cos_rotate, cos_angle, nScaleU, nScaleV As Double
    Dim polyClone As New Common.Poly

    ' Calculate UVs for the active polygon.
    cos_angle = Math.Cos(gpObj.latCtr)
    ' A vertex-by-vertex comparison needs equal counts; otherwise the index is set to 0, which
    ' forces the rebuild path.
    If gpObj.Poly.Count > 0 AndAlso gpObj.Poly.Item(0).Vertex.Count = PosnFromSYRITIA.Count Then
      ' Did the user move any of the vertices?
      If iTexture >= 0 AndAlso (Common.listTexture(iTexture).Uniform Or bFixedCoverage) Then
        ' Scanned from the last vertex down; a completed loop leaves the index at −1. An early
        ' exit, at a moved vertex whose outgoing edge (wrapping to vertex 0) changed length by
        ' more than twice the movement tolerance, leaves it at 0 or above.
        For iVertex_PosnFromSYRITIA = PosnFromSYRITIA.Count - 1 To 0 Step -1
          If Math.Abs(gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lat - PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lat) > 1.5705214855349277E-10 OrElse Math.Abs(gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lon - PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lon) * cos_angle > 1.5705214855349277E-10 Then
            ' The vertex was moved: compare the lengths of the line segments.
            y1 = (PosnFromSYRITIA.Item((iVertex_PosnFromSYRITIA + 1) Mod PosnFromSYRITIA.Count).Lon - PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lon) * cos_angle
            x1 = PosnFromSYRITIA.Item((iVertex_PosnFromSYRITIA + 1) Mod PosnFromSYRITIA.Count).Lat - PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lat
            y2 = (gpObj.Poly.Item(0).Vertex.Item((iVertex_PosnFromSYRITIA + 1) Mod gpObj.Poly.Item(0).Vertex.Count).Lon - gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lon) * cos_angle
            x2 = gpObj.Poly.Item(0).Vertex.Item((iVertex_PosnFromSYRITIA + 1) Mod gpObj.Poly.Item(0).Vertex.Count).Lat - gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lat
            If Math.Abs(Math.Sqrt(y1 * y1 + x1 * x1) - Math.Sqrt(y2 * y2 + x2 * x2)) > 3.1410429710698555E-10 Then
              Exit For
            End If
          End If
        Next iVertex_PosnFromSYRITIA
      Else
        ' −1 is also the result when no texture is given or it is neither uniform nor under fixed
        ' coverage, so those polys keep their X/Y and U/V whenever counts match.
        iVertex_PosnFromSYRITIA = -1
      End If
    Else
      iVertex_PosnFromSYRITIA = 0
    End If

    ' −1 updates only the lat/lon of the existing vertices; X/Y and U/V stay as they were.
    If iVertex_PosnFromSYRITIA < 0 Then
      For iVertex_PosnFromSYRITIA = 0 To PosnFromSYRITIA.Count - 1
        gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lat = PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lat
        gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lon = PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lon
      Next iVertex_PosnFromSYRITIA
    Else
      If gpObj.Poly.Count > 0 Then
        ' The old poly is kept as polyClone so its X/Y and U/V can be carried over to matching
        ' segments of the rebuilt one.
        polyClone = gpObj.Poly.Item(0).DeepCopy()
        gpObj.Poly.Item(0) = New Common.Poly
      Else
        gpObj.Poly.Add(New Common.Poly)
      End If
      For Each LL In PosnFromSYRITIA
        gpObj.Poly.Item(0).Vertex.Add(New Common.Vertex(LL.Lat, LL.Lon))
      Next LL
      ' More than one vertex added or removed cannot be matched, so X/Y are rebuilt from lat/lon
      ' and False is returned. With no poly before, polyClone is empty and this path is taken
      ' whenever two or more positions arrive.
      If Math.Abs(polyClone.Vertex.Count - PosnFromSYRITIA.Count) > 1 Then
        For iVertex_PosnFromSYRITIA = 0 To PosnFromSYRITIA.Count - 1
          gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lat = PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lat
          gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lon = PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lon
        Next iVertex_PosnFromSYRITIA
        LatLon2XY()
        bRtn = False
      Else
        ' nIntersections tracks the index shift between new and old vertices: an old index is the
        ' new index minus nIntersections. Each match adds the new index gap minus the old one;
        ' removing B from A,B,C,D matches new A–C (gap 1) to old A–C (gap 2), giving −1, so new
        ' index 1 (C) is then sought at old index 2.
        nIntersections = 0
        iVertex_PosnFromSYRITIA = 0
        ' For each new vertex, later vertices are tried until one pair matches an old pair; the
        ' old search starts at that vertex's expected old index.
        Do While iVertex_PosnFromSYRITIA < PosnFromSYRITIA.Count - 1
          iVertex_gpObj = iVertex_PosnFromSYRITIA + 1
          bFound = False
          Do While Not bFound And iVertex_gpObj < PosnFromSYRITIA.Count
            x1 = (PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lon - PosnFromSYRITIA.Item(iVertex_gpObj).Lon) * cos_angle
            y1 = PosnFromSYRITIA.Item(iVertex_PosnFromSYRITIA).Lat - PosnFromSYRITIA.Item(iVertex_gpObj).Lat
            iVertex_Polynearest = iVertex_PosnFromSYRITIA - nIntersections
            Do While Not bFound And iVertex_Polynearest < polyClone.Vertex.Count - 1 And (nIntersections < 0 Or iVertex_Polynearest >= 0)
              iVertex_Clone = 0
              ' The old partner is tried at index 0 first and then at each index after the old
              ' start vertex.
              Do While Not bFound And iVertex_Clone < polyClone.Vertex.Count
                x2 = (polyClone.Vertex.Item(iVertex_Polynearest).Lon - polyClone.Vertex.Item(iVertex_Clone).Lon) * cos_angle
                y2 = polyClone.Vertex.Item(iVertex_Polynearest).Lat - polyClone.Vertex.Item(iVertex_Clone).Lat
                ' A match is an old pair with the same lat/lon vector within the tolerance, or the
                ' same adjacent indices in both lists with lengths agreeing within a hundred times
                ' that tolerance.
                If Math.Abs(x1 - x2) < 1.5705214855349277E-10 AndAlso Math.Abs(y1 - y2) < 1.5705214855349277E-10 OrElse
                   (iVertex_Polynearest = iVertex_PosnFromSYRITIA AndAlso iVertex_gpObj - iVertex_PosnFromSYRITIA = 1 AndAlso iVertex_Clone - iVertex_Polynearest = 1) AndAlso Math.Abs(Math.Sqrt(y1 * y1 + x1 * x1) - Math.Sqrt(y2 * y2 + x2 * x2)) < 1.5705214855349278E-08 Then
                  ' This segment found in both arrays:
                  If polyClone.Vertex.Item(iVertex_Polynearest).X <> polyClone.Vertex.Item(iVertex_Clone).X OrElse polyClone.Vertex.Item(iVertex_Polynearest).Y <> polyClone.Vertex.Item(iVertex_Clone).Y Then
                    ' Old pairs whose two vertices share X/Y or share U/V give no scale, so they
                    ' are passed over.
                    If polyClone.Vertex.Item(iVertex_Polynearest).U <> polyClone.Vertex.Item(iVertex_Clone).U OrElse polyClone.Vertex.Item(iVertex_Polynearest).V <> polyClone.Vertex.Item(iVertex_Clone).V Then
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).X = polyClone.Vertex.Item(iVertex_Polynearest).X
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Y = polyClone.Vertex.Item(iVertex_Polynearest).Y
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).U = polyClone.Vertex.Item(iVertex_Polynearest).U
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).V = polyClone.Vertex.Item(iVertex_Polynearest).V
                      ' Flag 1 marks vertices whose X/Y and U/V came from the old poly; they are
                      ' the anchor candidates below.
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Flag = 1
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_gpObj).X = polyClone.Vertex.Item(iVertex_Clone).X
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_gpObj).Y = polyClone.Vertex.Item(iVertex_Clone).Y
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_gpObj).U = polyClone.Vertex.Item(iVertex_Clone).U
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_gpObj).V = polyClone.Vertex.Item(iVertex_Clone).V
                      gpObj.Poly.Item(0).Vertex.Item(iVertex_gpObj).Flag = 1
                      nIntersections += iVertex_gpObj - iVertex_PosnFromSYRITIA - (iVertex_Clone - iVertex_Polynearest)
                      bFound = True
                    End If
                  End If
                End If
                If iVertex_Clone = 0 Then
                  iVertex_Clone = iVertex_Polynearest + 1
                Else
                  iVertex_Clone += 1
                End If
              Loop
              iVertex_Polynearest += 1
            Loop
            iVertex_gpObj += 1
          Loop
          iVertex_PosnFromSYRITIA += 1
        Loop

        ' Find the longest segment between flagged vertices.
        nDistance_Max = 0
        ' The inner loop clears each flag it passes, so the first flagged vertex is measured
        ' against every other flagged one and the farthest becomes the anchor pair; all flags are
        ' zero afterward.
        For iVertex_PosnFromSYRITIA = 0 To gpObj.Poly.Item(0).Vertex.Count - 2
          If gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Flag <> 0 Then
            gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Flag = 0
            For iVertex_gpObj = iVertex_PosnFromSYRITIA + 1 To gpObj.Poly.Item(0).Vertex.Count - 1
              If gpObj.Poly.Item(0).Vertex.Item(iVertex_gpObj).Flag <> 0 Then
                gpObj.Poly.Item(0).Vertex.Item(iVertex_gpObj).Flag = 0
                Geography.GreatCircle(gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lat, gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lon, gpObj.Poly.Item(0).Vertex.Item(iVertex_gpObj).Lat, gpObj.Poly.Item(0).Vertex.Item(iVertex_gpObj).Lon, nDistance, nBearing, True)
                ' Is this the longest geodetic segment so far?
                If nDistance > nDistance_Max Then
                  nDistance_Max = nDistance
                  nBearing_Max = nBearing
                  iVertex_First = iVertex_PosnFromSYRITIA
                  iVertex_Last = iVertex_gpObj
                End If
              End If
            Next iVertex_gpObj
          End If
        Next iVertex_PosnFromSYRITIA
        ' Zero means no anchor pair was found, so X/Y fall back to LatLon2XY.
        If nDistance_Max > 0 Then
          nDeltaU = gpObj.Poly.Item(0).Vertex.Item(iVertex_Last).U - gpObj.Poly.Item(0).Vertex.Item(iVertex_First).U
          nDeltaV = gpObj.Poly.Item(0).Vertex.Item(iVertex_Last).V - gpObj.Poly.Item(0).Vertex.Item(iVertex_First).V
          x2 = gpObj.Poly.Item(0).Vertex.Item(iVertex_Last).X - gpObj.Poly.Item(0).Vertex.Item(iVertex_First).X
          y2 = -(gpObj.Poly.Item(0).Vertex.Item(iVertex_Last).Y - gpObj.Poly.Item(0).Vertex.Item(iVertex_First).Y)
          ' y2 is negated because Y grows the opposite way to latitude. Subtracting the geodetic
          ' bearing of the same pair gives the rotation between the ground frame and the X/Y
          ' frame. If x2 and y2 are both zero this is NaN, which falls back to LatLon2XY.
          nBearing = Math.Asin(x2 / Math.Sqrt(x2 * x2 + y2 * y2))
          If Not (Double.IsNaN(nBearing) Or Double.IsInfinity(nBearing)) Then
            If nBearing > Math.PI Then nBearing -= Math.PI * 2
            nBearing -= nBearing_Max
            sin_rotate = Math.Sin(nBearing)
            cos_rotate = Math.Cos(nBearing)
            ' Longitude is rescaled at the anchors' mean latitude rather than the center latitude
            ' used for matching.
            cos_angle = Math.Cos((gpObj.Poly.Item(0).Vertex.Item(iVertex_Last).Lat + gpObj.Poly.Item(0).Vertex.Item(iVertex_First).Lat) / 2)
            dX = (gpObj.Poly.Item(0).Vertex.Item(iVertex_Last).Lon - gpObj.Poly.Item(0).Vertex.Item(iVertex_First).Lon) * cos_angle
            dY = gpObj.Poly.Item(0).Vertex.Item(iVertex_Last).Lat - gpObj.Poly.Item(0).Vertex.Item(iVertex_First).Lat
            ' Each vertex's ground offset from iVertex_First is rotated and then divided by the
            ' First-to-Last offset. First therefore maps to nU = nV = 0 and Last to 1, and U and V
            ' are interpolated linearly from those two anchors, as X and Y are from the same
            ' pair's X/Y offset x2, y2.
            nScaleU = dX * cos_rotate + dY * sin_rotate
            nScaleV = dY * cos_rotate - dX * sin_rotate
            For iVertex_PosnFromSYRITIA = 0 To gpObj.Poly.Item(0).Vertex.Count - 1
              dX = (gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lon - gpObj.Poly.Item(0).Vertex.Item(iVertex_First).Lon) * cos_angle
              dY = gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Lat - gpObj.Poly.Item(0).Vertex.Item(iVertex_First).Lat
              nU = (dX * cos_rotate + dY * sin_rotate) / nScaleU
              nV = (dY * cos_rotate - dX * sin_rotate) / nScaleV
              gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).U = CSng(nDeltaU * nU) + gpObj.Poly.Item(0).Vertex.Item(iVertex_First).U
              gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).V = CSng(nDeltaV * nV) + gpObj.Poly.Item(0).Vertex.Item(iVertex_First).V
              gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).X = CSng(x2 * nU) + gpObj.Poly.Item(0).Vertex.Item(iVertex_First).X
              gpObj.Poly.Item(0).Vertex.Item(iVertex_PosnFromSYRITIA).Y = -CSng(y2 * nV) + gpObj.Poly.Item(0).Vertex.Item(iVertex_First).Y
            Next iVertex_PosnFromSYRITIA
            ' Find the bounds of this line of texture:
            Common.GetLatLonExtremes(gpObj, -1)
          Else
            LatLon2XY()
            bRtn = False
          End If
        Else
          LatLon2XY()
          bRtn = False
        End If
      End If
    End If
    Return bRtn
  End Function

  ''' <summary>
  ''' Returns True and shows a message when two non-adjacent edges of vertices cross. The message
  ''' depends on triangulating gpObj's first poly: a non-empty result from Common.MakeTriangles
  ''' gives the cannot-triangulate text; otherwise a warning appears only if triangles were
  ''' produced.
  ''' </summary>
  Private Function CheckSimplePoly(ByRef vertices As List(Of Common.Vertex)) As Boolean
    Dim nVertex, nVertex_m, nVertex_p As Integer
    Dim d As Double
    Dim dR As Double
    Dim b As Boolean
    Dim lstTriangle As New List(Of Common.Triangle)
    ' Each edge from vertex 0 onward is tested against later edges that do not follow it
    ' directly, including the closing edge through the wrap to 0. A crossing needs each edge's end
    ' points strictly on opposite sides of the other edge, so touching or collinear contacts are
    ' not reported, nor the closing edge against edge 0, with which it shares vertex 0.
    For nVertex = 0 To vertices.Count - 2
      For nVertex_m = nVertex + 2 To vertices.Count - 1
        nVertex_p = (nVertex_m + 1) Mod vertices.Count
        ' The signs of d and dR tell which side of edge nVertex to nVertex+1 each end of the other
        ' edge lies on.
        d = Common.CrossProduct_LL(vertices.Item(nVertex), vertices.Item(nVertex + 1), vertices.Item(nVertex_m))
        dR = Common.CrossProduct_LL(vertices.Item(nVertex), vertices.Item(nVertex + 1), vertices.Item(nVertex_p))
        If d <> 0 AndAlso dR <> 0 AndAlso Math.Sign(d) <> Math.Sign(dR) Then
          ' The same test from the other edge's side; both edges must straddle each other for a
          ' crossing.
          d = Math.Sign(Common.CrossProduct_LL(vertices.Item(nVertex_m), vertices.Item(nVertex_p), vertices.Item(nVertex)))
          dR = Math.Sign(Common.CrossProduct_LL(vertices.Item(nVertex_m), vertices.Item(nVertex_p), vertices.Item(nVertex + 1)))
          If d <> 0 AndAlso dR <> 0 AndAlso Math.Sign(d) <> Math.Sign(dR) Then
            b = True
            If Common.MakeTriangles(gpObj.Poly.Item(0).Vertex, 0, lstTriangle) <> "" Then
              MsgBox(MSG_CANNOT_TRIANGULATE)
            ElseIf lstTriangle.Count > 0 Then
              MsgBox("Two or more sides of this poly intersect.  It may not be drawn in FlightSim as you expect")
            End If
            ' Leaves the inner loop; the b check below leaves the outer one, so at most one
            ' message is shown.
            Exit For ' and out
          End If
        End If
      Next nVertex_m
      If b Then
        Exit For
      End If
    Next nVertex
    Return b
  End Function
#End Region

#Region "Mouse Click"

#End Region

#Region "Display"

  ''' <summary>
  ''' Entry point for other parts of the program to redraw the view.
  ''' </summary>
  Friend Sub RefreshData()
    UpdateDisplay()
  End Sub

  ''' <summary>
  ''' Redraws into a fresh bitmap sized to pbData; nothing is drawn when the box is 10 px or smaller
  ''' in either direction, an edit is in progress or the zoom is at its maximum.
  ''' </summary>
  Private Sub UpdateDisplay()
    Dim penColored As Pen = Nothing
    Dim brushColored As SolidBrush = Nothing
    Dim rect As New Rectangle(-3, -3, 6, 6)

    If pbData.Width > 10 And pbData.Height > 10 And Not bEdit And Not Common.bMaximumZoom Then
      bmpImage = New Bitmap(pbData.Width, pbData.Height)

      penColored = New Pen(Color.Gray)
      brushColored = New SolidBrush(Color.Gray)
      Using g As Graphics = Graphics.FromImage(bmpImage)
        Try
          Dim xCenter, yCenter As Integer
          ' While rotating or resizing, a broken crosshair with 60 px arms and small gaps marks
          ' ptCenter.
          If bRotate Or bResize Or bResize_H Or bResize_V Then
            penColored.Color = colorREFLINES
            xCenter = CInt(ptCenter.X)
            yCenter = CInt(ptCenter.Y)
            g.DrawLine(penColored, xCenter, yCenter - 60, xCenter, yCenter - 10)
            g.DrawLine(penColored, xCenter, yCenter - 5, xCenter, yCenter + 5)
            g.DrawLine(penColored, xCenter, yCenter + 10, xCenter, yCenter + 60)
            g.DrawLine(penColored, xCenter - 60, yCenter, xCenter - 10, yCenter)
            g.DrawLine(penColored, xCenter - 5, yCenter, xCenter + 5, yCenter)
            g.DrawLine(penColored, xCenter + 10, yCenter, xCenter + 60, yCenter)
          End If
          Dim nX, nY As Single
          Dim polyItem As Common.Poly
          For Each polyItem In gpObj.Poly
            If polyItem.Vertex.Count > 0 Then
              ' Starting from the last vertex closes each outline: the first segment drawn runs
              ' from the last vertex to the first.
              nX = polyItem.Vertex.Item(polyItem.Vertex.Count - 1).X
              nY = polyItem.Vertex.Item(polyItem.Vertex.Count - 1).Y
              Dim v As Common.Vertex
              For Each v In polyItem.Vertex
                penColored.Color = colorLINES
                g.DrawLine(penColored, nX, nY, v.X, v.Y)
                nX = v.X
                nY = v.Y
              Next v
              ' TranslateTransform adds to the current transform, so each vertex is moved by its
              ' offset from the previous one, starting at 0,0; ResetTransform clears it before the
              ' next poly.
              nX = 0
              nY = 0
              For n As Integer = 0 To polyItem.Vertex.Count - 1
                v = polyItem.Vertex.Item(n)
                g.TranslateTransform(v.X - nX, v.Y - nY)
                ' A non-zero Flag counts as selected, drawn as a 6×6 square centered on the
                ' vertex.
                If v.Flag Then
                  penColored.Color = colorSELECTED
                  g.DrawRectangle(penColored, rect)
                Else
                  penColored.Color = colorUNSELECTED
                  g.DrawRectangle(penColored, rect)
                End If
                nX = v.X
                nY = v.Y
              Next n
              g.ResetTransform()
            End If
          Next polyItem
          If bSelectBox Then
            penColored.Color = colorUNSELECTED
            penColored.DashStyle = DashStyle.Dot
            ' Min and Max normalise the drag, so the box draws whichever way the mouse moved from
            ' the captured point.
            g.DrawRectangle(penColored, Rectangle.FromLTRB(Math.Min(xMouse_Captured, xMouse), Math.Min(yMouse_Captured, yMouse), Math.Max(xMouse_Captured, xMouse), Math.Max(yMouse_Captured, yMouse)))
          End If
          brushColored.Dispose()
          brushColored = New SolidBrush(colorSELECTED)
          ' sTracker is written at the top-left corner in the selected color.
          g.DrawString(sTracker, Font, brushColored, 10, 10)
        Catch ex As Exception
          ' Any drawing error calls LimitZoom; the partly drawn bitmap is still assigned below.
          LimitZoom()
        Finally
          g.Dispose()
          penColored.Dispose()
          brushColored.Dispose()
        End Try
      End Using
    End If
    ' When nothing was drawn, bmpImage is still the image shown, so it is kept.
    If Not pbData.Image Is Nothing AndAlso pbData.Image IsNot bmpImage Then pbData.Image.Dispose()
    pbData.Image = bmpImage

    ' Focus returns to the picture box after each redraw.
    pbData.Focus()
  End Sub

#End Region

End Class
