Imports System.IO
Imports System.Globalization
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' State and geometry shared by the editor, the texture editor, the importer and the compile
''' dialog. Positions are radians; sizes and widths are metres.
''' </summary>
Module Common

    Friend data() As String = New String() {}     'starts empty: GP_Create asks its type first

    Friend listTexture As New List(Of Texture)
    Friend listMaterial As New List(Of Material)
    Friend listTEXT As New List(Of TEXT)
    Friend listErrors As New List(Of String)
    Friend listGroupCount As New List(Of Integer)

    Friend nScale_M As Double = -1          'metres per screen pixel, -1 = not yet calculated
    Friend kDim As Double = 1               'metres per displayed unit: 1 or 0.304801 (feet)
    Friend sDim As String = "M."
    Friend bMaximumZoom As Boolean = False

    ' Compile settings (SYRITIA-GP.ini) and state
    Friend nVisibility_Lines As Integer
    Friend nVisibility_Polys As Integer
    Friend nGroupSize As Integer
    Friend bCompile_LocalElev As Boolean
    Friend bCompile_Special As Boolean
    Friend bCompile_FS8 As Boolean
    Friend nElevOffset As Integer           'mm
    Friend bIllum As Boolean
    Friend bAbort As Boolean
    Friend sPath_Compiler As String = ""
    Friend sPath_bgl As String = ""
    Friend nLat_Ref As Double
    Friend nLon_Ref As Double
    Friend nLatMin As Double
    Friend nLatMax As Double
    Friend nLonMin As Double
    Friend nLonMax As Double

    ' Counters, for information
    Friend nPolys As Integer
    Friend nLines_Generic As Integer
    Friend nLines_Patterned As Integer
    Friend nPartitions_Polys As Integer
    Friend nPartitions_Lines As Integer
    Friend nTriangles As Integer

    Private Const RAD2M As Double = 6367311.808277457
    Private Const M2RAD As Double = 1.5705214855349278E-07
    Private ReadOnly INV As CultureInfo = CultureInfo.InvariantCulture

    Friend Enum GPType
        Poly = 0
        Line = 1
        LinePoly = 2
        Outline = 3
    End Enum

    Friend Enum GP_Type
        Area = 0
        Line = 1
    End Enum

    Friend Function DeepCopy_Object(ByVal obj As Object) As Object
        Dim ms As New MemoryStream(1000)
        Dim bf As New BinaryFormatter()
        bf.Serialize(ms, obj)
        ms.Seek(0, SeekOrigin.Begin)
        DeepCopy_Object = bf.Deserialize(ms)
        ms.Close()
    End Function

#Region "Classes"

    <Serializable()>
    Friend Class Vertex
        Friend Lat As Double
        Friend Lon As Double
        Friend X As Single
        Friend Y As Single
        Friend U As Single
        Friend V As Single
        Friend Flag As Integer

        Friend Sub New()
        End Sub
        Friend Sub New(ByVal lat_ As Double, ByVal lon_ As Double)
            Lat = lat_ : Lon = lon_
        End Sub
        Friend Sub New(ByVal lat_ As Double, ByVal lon_ As Double, ByVal u_ As Single, ByVal v_ As Single)
            Lat = lat_ : Lon = lon_ : U = u_ : V = v_
        End Sub
        Friend Sub New(ByVal lat_ As Double, ByVal lon_ As Double, ByVal x_ As Single, ByVal y_ As Single, ByVal u_ As Single, ByVal v_ As Single)
            Lat = lat_ : Lon = lon_ : X = x_ : Y = y_ : U = u_ : V = v_
        End Sub
        Friend Sub XY(ByVal x_ As Single, ByVal y_ As Single)
            X = x_ : Y = y_
        End Sub
        Friend Function DeepCopy() As Vertex
            Return CType(DeepCopy_Object(Me), Vertex)
        End Function
    End Class

    <Serializable()>
    Friend Class Poly
        Friend Vertex As New List(Of Vertex)
        Friend Function DeepCopy() As Poly
            Return CType(DeepCopy_Object(Me), Poly)
        End Function
    End Class

    <Serializable()>
    Friend Class Triangle
        Friend VI(2) As Integer     'vertex indices
    End Class

    <Serializable()>
    Friend Class LineDef
        Friend Style As String = ""
        Friend UV As New Point(-1, -1)      'start pixel: X for a column pattern, Y for a row pattern
        Friend Width As Integer             'pixels
        Friend Pixels As Integer            'texture height (row pattern) or width (column pattern)
    End Class

    <Serializable()>
    Friend Class Texture
        Friend Name As String = ""
        Friend Size_M As SizeF              'ground size, 0 = not fixed
        Friend Uniform As Boolean
        Friend DefOK As Boolean             'found in Texture_Def.txt
        Friend LineDefs As New List(Of LineDef)
    End Class

    <Serializable()>
    Friend Class Material
        Friend Name As String = ""
        Friend Color As Color = Color.White
    End Class

    ''' <summary>
    ''' One ground polygon or line. As strings it is ID, type, layer, then the object's own data
    ''' (see toStringArray), closed by "-1".
    ''' </summary>
    <Serializable()>
    Friend Class GP
        Friend ID As String = ""
        Friend Type As Integer
        Friend Layer As Integer
        Friend Texture As String = ""
        Friend BackTexture As String = ""
        Friend LineType As String = ""
        Friend LineWidth_M As Single
        Friend BackWidth_M As Single
        Friend Material As String = ""
        Friend Group As Integer
        Friend LinePosn As New List(Of Geography.LatLon)
        Friend Poly As New List(Of Poly)
        Friend latMin, latMax, lonMin, lonMax, latCtr, lonCtr As Double

        Friend Function DeepCopy() As GP
            Return CType(DeepCopy_Object(Me), GP)
        End Function

        ''' <summary>
        ''' ID, type, layer, then type, texture, back texture, line type, line width, back width,
        ''' material, group, the line positions ("lat|lon" after their count), the polys (each a
        ''' vertex count then "lat|lon|u|v" per vertex, after the poly count), and "-1".
        ''' </summary>
        Friend Function toStringArray() As String()
            Dim s As New List(Of String) From {ID, Type.ToString, Layer.ToString, Type.ToString, Texture, BackTexture, LineType,
                LineWidth_M.ToString("R", INV), BackWidth_M.ToString("R", INV), Material, Group.ToString, LinePosn.Count.ToString}
            For Each ll As Geography.LatLon In LinePosn
                s.Add(ll.Lat.ToString("R", INV) & "|" & ll.Lon.ToString("R", INV))
            Next
            s.Add(Poly.Count.ToString)
            For Each p As Poly In Poly
                s.Add(p.Vertex.Count.ToString)
                For Each v As Vertex In p.Vertex
                    s.Add(v.Lat.ToString("R", INV) & "|" & v.Lon.ToString("R", INV) & "|" & v.U.ToString("R", INV) & "|" & v.V.ToString("R", INV))
                Next
            Next
            s.Add("-1")
            Return s.ToArray
        End Function

        ''' <summary>
        ''' Reads one object from data(i): from its ID when bFull, else from its own data after the
        ''' header. Returns the index after the closing "-1", or -1 with sMsg set.
        ''' </summary>
        Friend Function fromStringArray(ByRef data() As String, ByVal i As Integer, ByRef sMsg As String, ByVal bFull As Boolean) As Integer
            Dim n, m, k As Integer
            Dim f() As String
            Try
                If bFull Then
                    ID = data(i)
                    If Not (Integer.TryParse(data(i + 1), Type) And Integer.TryParse(data(i + 2), Layer)) Then Throw New FormatException
                    i += 3
                End If
                If Not Integer.TryParse(data(i), Type) Then Throw New FormatException
                Texture = data(i + 1) : BackTexture = data(i + 2) : LineType = data(i + 3)
                LineWidth_M = Single.Parse(data(i + 4), INV)
                BackWidth_M = Single.Parse(data(i + 5), INV)
                Material = data(i + 6)
                Group = Integer.Parse(data(i + 7))
                n = Integer.Parse(data(i + 8))
                i += 9
                LinePosn.Clear()
                For k = 1 To n
                    f = Split(data(i), "|")
                    LinePosn.Add(New Geography.LatLon(Double.Parse(f(0), INV), Double.Parse(f(1), INV)))
                    i += 1
                Next
                n = Integer.Parse(data(i))
                i += 1
                Poly.Clear()
                For k = 1 To n
                    Poly.Add(New Poly)
                    m = Integer.Parse(data(i))
                    i += 1
                    For m = m To 1 Step -1
                        f = Split(data(i), "|")
                        Poly(Poly.Count - 1).Vertex.Add(New Vertex(Double.Parse(f(0), INV), Double.Parse(f(1), INV), Single.Parse(f(2), INV), Single.Parse(f(3), INV)))
                        i += 1
                    Next
                Next
                If data(i).Trim <> "-1" Then Throw New FormatException
                Return i + 1
            Catch ex As Exception
                sMsg = "Data appears to be corrupted"
                Return -1
            End Try
        End Function
    End Class

    Friend Class Compare_GP_LatMax
        Implements IComparer(Of GP)
        Friend Function Compare(ByVal a As GP, ByVal b As GP) As Integer Implements IComparer(Of GP).Compare
            Return a.latMax.CompareTo(b.latMax)
        End Function
    End Class

#End Region

#Region "Geometry"

    ''' <summary>
    ''' Sets the bounds and centre of gp from its polys, or from its line positions when it has
    ''' none. nAlt is the terrain height, taken as 0.
    ''' </summary>
    Friend Sub GetLatLonExtremes(ByVal gp As GP, ByVal nAlt As Double)
        gp.latMin = Double.MaxValue : gp.latMax = Double.MinValue
        gp.lonMin = Double.MaxValue : gp.lonMax = Double.MinValue
        For Each p As Poly In gp.Poly
            For Each v As Vertex In p.Vertex
                gp.latMin = Math.Min(gp.latMin, v.Lat) : gp.latMax = Math.Max(gp.latMax, v.Lat)
                gp.lonMin = Math.Min(gp.lonMin, v.Lon) : gp.lonMax = Math.Max(gp.lonMax, v.Lon)
            Next
        Next
        If gp.latMin > gp.latMax Then
            For Each ll As Geography.LatLon In gp.LinePosn
                gp.latMin = Math.Min(gp.latMin, ll.Lat) : gp.latMax = Math.Max(gp.latMax, ll.Lat)
                gp.lonMin = Math.Min(gp.lonMin, ll.Lon) : gp.lonMax = Math.Max(gp.lonMax, ll.Lon)
            Next
        End If
        If gp.latMin > gp.latMax Then
            gp.latMin = 0 : gp.latMax = 0 : gp.lonMin = 0 : gp.lonMax = 0
        End If
        gp.latCtr = (gp.latMin + gp.latMax) / 2
        gp.lonCtr = (gp.lonMin + gp.lonMax) / 2
    End Sub

    ''' <summary>
    ''' Cross product of v0->v1 and v0->v2, longitude scaled to ground as x and latitude as y:
    ''' positive when v2 lies left of v0->v1.
    ''' </summary>
    Friend Function CrossProduct_LL(ByVal v0 As Vertex, ByVal v1 As Vertex, ByVal v2 As Vertex) As Double
        Dim c As Double = Math.Cos(v0.Lat)
        Return (v1.Lon - v0.Lon) * c * (v2.Lat - v0.Lat) - (v1.Lat - v0.Lat) * (v2.Lon - v0.Lon) * c
    End Function

    Friend Function PolyWindingIsCCW_LL(ByVal vertices As List(Of Vertex)) As Boolean
        Dim a As Double = 0
        For i As Integer = 0 To vertices.Count - 1
            Dim j As Integer = (i + 1) Mod vertices.Count
            ' taken from vertex 0, so the small differences are not lost in the large values
            a += (vertices(i).Lon - vertices(0).Lon) * (vertices(j).Lat - vertices(0).Lat) - (vertices(j).Lon - vertices(0).Lon) * (vertices(i).Lat - vertices(0).Lat)
        Next
        Return a > 0
    End Function

    Friend Sub RewindPoly(ByVal vertices As List(Of Vertex))
        vertices.Reverse()
    End Sub

    ''' <summary>
    ''' Ear-clipping triangulation of a simple polygon of either winding, each triangle clockwise
    ''' seen from above as the simulator draws it. Indices are offset by iBase. Returns "" or the
    ''' reason it failed.
    ''' </summary>
    Friend Function MakeTriangles(ByVal vertices As List(Of Vertex), ByVal iBase As Integer, ByRef listTri As List(Of Triangle)) As String
        Dim idx As New List(Of Integer)
        Dim fSign As Integer = If(PolyWindingIsCCW_LL(vertices), 1, -1)
        Dim i, a, b, c, nGuard As Integer
        Dim bEar As Boolean
        listTri.Clear()
        If vertices.Count < 3 Then Return "Too few vertices"
        For i = 0 To vertices.Count - 1
            idx.Add(i)
        Next
        ' Cross products this small are rounding noise: the point is on the line.
        Dim gp As New GP
        gp.Poly.Add(New Poly With {.Vertex = vertices})
        GetLatLonExtremes(gp, -1)
        Dim eps As Double = 0.000000001 * ((gp.latMax - gp.latMin) ^ 2 + ((gp.lonMax - gp.lonMin) * Math.Cos(gp.latCtr)) ^ 2)
        i = 0
        Do While idx.Count > 3
            a = idx((i + idx.Count - 1) Mod idx.Count) : b = idx(i Mod idx.Count) : c = idx((i + 1) Mod idx.Count)
            bEar = fSign * CrossProduct_LL(vertices(a), vertices(b), vertices(c)) > eps
            If bEar Then
                For Each k As Integer In idx
                    If k <> a AndAlso k <> b AndAlso k <> c AndAlso
                       fSign * CrossProduct_LL(vertices(a), vertices(b), vertices(k)) >= -eps AndAlso
                       fSign * CrossProduct_LL(vertices(b), vertices(c), vertices(k)) >= -eps AndAlso
                       fSign * CrossProduct_LL(vertices(c), vertices(a), vertices(k)) >= -eps Then
                        bEar = False : Exit For
                    End If
                Next
            End If
            If bEar Then
                listTri.Add(NewTriangle(a + iBase, b + iBase, c + iBase, fSign))
                idx.RemoveAt(i Mod idx.Count)
                nGuard = 0
            Else
                i += 1 : nGuard += 1
                If nGuard > idx.Count Then
                    listTri.Clear()
                    Return "This object cannot be properly triangulated"
                End If
            End If
            i = i Mod idx.Count
        Loop
        listTri.Add(NewTriangle(idx(0) + iBase, idx(1) + iBase, idx(2) + iBase, fSign))
        Return ""
    End Function

    Private Function NewTriangle(ByVal a As Integer, ByVal b As Integer, ByVal c As Integer, ByVal fSign As Integer) As Triangle
        Dim t As New Triangle
        ' a, b, c run with the polygon; a counter-clockwise one is turned round.
        t.VI(0) = a : t.VI(1) = If(fSign > 0, c, b) : t.VI(2) = If(fSign > 0, b, c)
        Return t
    End Function

    ''' <summary>
    ''' Half-width offsets at each line position, mitred at the corners: a vertex right of the
    ''' line is (Lat - Y, Lon + X). bClosed joins the last position to the first.
    ''' </summary>
    Friend Sub CalcLineOffsets(ByVal posn As List(Of Geography.LatLon), ByVal nWidth_M As Double, ByRef ptCenters() As PointF, ByVal bClosed As Boolean)
        Dim n As Integer = posn.Count
        Dim h As Double = nWidth_M / 2 * M2RAD
        ReDim ptCenters(n - 1)
        For i As Integer = 0 To n - 1
            Dim iPrev As Integer = If(i > 0, i - 1, If(bClosed, n - 1, -1))
            Dim iNext As Integer = If(i < n - 1, i + 1, If(bClosed, 0, -1))
            Dim c As Double = Math.Cos(posn(i).Lat)
            Dim nx, ny, mx, my, d, k As Double
            ' unit normals (lat, lon ground) of the segments before and after the position
            If iPrev >= 0 Then Normal(posn(iPrev), posn(i), c, nx, ny)
            If iNext >= 0 Then Normal(posn(i), posn(iNext), c, mx, my)
            If iPrev < 0 Then nx = mx : ny = my
            If iNext < 0 Then mx = nx : my = ny
            ' mitre: average normal scaled by 1 / cos(half the turn)
            d = (nx + mx) / 2 : k = (ny + my) / 2
            Dim l2 As Double = d * d + k * k
            If l2 < 0.0001 Then l2 = 1
            ptCenters(i) = New PointF(CSng(h * k / l2 / c), CSng(h * d / l2))
        Next
    End Sub

    ''' <summary>
    ''' Unit normal of a->b: dLat part in nLat, ground dLon part in nLon (the lat offset is -nLat).
    ''' </summary>
    Private Sub Normal(ByVal a As Geography.LatLon, ByVal b As Geography.LatLon, ByVal c As Double, ByRef nLat As Double, ByRef nLon As Double)
        Dim dLat As Double = b.Lat - a.Lat, dLon As Double = (b.Lon - a.Lon) * c
        Dim l As Double = Math.Sqrt(dLat * dLat + dLon * dLon)
        If l = 0 Then l = 1
        nLat = dLon / l     'right of travel: lat falls by the east component...
        nLon = dLat / l     '...and lon rises by the north component
    End Sub

    Friend Function MakeLinePolys(ByVal posn As List(Of Geography.LatLon), ByVal nWidth_M As Double) As List(Of Poly)
        Return MakeStrip(posn, nWidth_M, False)
    End Function

    ''' <summary>
    ''' A closed band nWidth_M wide along the ring of positions.
    ''' </summary>
    Friend Function MakeOutlinePolys(ByVal posn As List(Of Geography.LatLon), ByVal nWidth_M As Double) As List(Of Poly)
        Return MakeStrip(posn, nWidth_M, True)
    End Function

    Private Function MakeStrip(ByVal posn As List(Of Geography.LatLon), ByVal nWidth_M As Double, ByVal bClosed As Boolean) As List(Of Poly)
        Dim pt() As PointF = {}
        Dim list As New List(Of Poly)
        Dim n As Integer = posn.Count - If(bClosed, 0, 1)
        CalcLineOffsets(posn, nWidth_M, pt, bClosed)
        For i As Integer = 0 To n - 1
            Dim j As Integer = (i + 1) Mod posn.Count
            Dim p As New Poly
            p.Vertex.Add(New Vertex(posn(i).Lat - pt(i).Y, posn(i).Lon + pt(i).X))
            p.Vertex.Add(New Vertex(posn(j).Lat - pt(j).Y, posn(j).Lon + pt(j).X))
            p.Vertex.Add(New Vertex(posn(j).Lat + pt(j).Y, posn(j).Lon - pt(j).X))
            p.Vertex.Add(New Vertex(posn(i).Lat + pt(i).Y, posn(i).Lon - pt(i).X))
            list.Add(p)
        Next
        Return list
    End Function

    ''' <summary>
    ''' A poly can be compiled when its UVs are finite and it triangulates.
    ''' </summary>
    Friend Function ValidatePolyUVs(ByVal p As Poly) As Boolean
        For Each v As Vertex In p.Vertex
            If Single.IsNaN(v.U) Or Single.IsNaN(v.V) Or Single.IsInfinity(v.U) Or Single.IsInfinity(v.V) Then Return False
        Next
        Return MakeTriangles(p.Vertex, 0, New List(Of Triangle)) = ""
    End Function

    Friend Function GetPolyBounds(ByVal vertices As List(Of Vertex)) As String
        Dim gp As New GP
        gp.Poly.Add(New Poly With {.Vertex = vertices})
        GetLatLonExtremes(gp, -1)
        Return "Lat " & (gp.latMin * 180 / Math.PI).ToString("0.000000") & " to " & (gp.latMax * 180 / Math.PI).ToString("0.000000") &
               ", Lon " & (gp.lonMin * 180 / Math.PI).ToString("0.000000") & " to " & (gp.lonMax * 180 / Math.PI).ToString("0.000000")
    End Function

    Friend Function FormatDist(ByVal nDist_M As Double) As String
        Return (nDist_M / kDim).ToString("0.0##")
    End Function

    Friend Function RectInView(ByVal rect As Rectangle) As Boolean
        For Each s As Screen In Screen.AllScreens
            If s.WorkingArea.IntersectsWith(rect) Then Return True
        Next
        Return False
    End Function

#End Region

#Region "Definitions"

    ''' <summary>
    ''' One texture per .bmp in Textures_Dpy that is also in Textures, with its Texture_Def.txt
    ''' entry. When bCheck, textures that are not 24-bit are left out and bNot24Bit is set.
    ''' </summary>
    Friend Function MakeTextureList(ByRef list As List(Of Texture), ByVal bCheck As Boolean, ByRef bNot24Bit As Boolean) As Boolean
        Dim defs As New List(Of Texture)
        list.Clear()
        bNot24Bit = False
        If FolderExists(Application.StartupPath & "\Textures_Dpy") Then
            For Each s As String In Directory.GetFiles(Application.StartupPath & "/Textures_Dpy", "*.bmp")
                Dim sName As String = Path.GetFileNameWithoutExtension(s)
                If sName.EndsWith("_LM", StringComparison.OrdinalIgnoreCase) Then Continue For
                If bCheck Then
                    Using bmp As New Bitmap(s)
                        If bmp.PixelFormat <> Imaging.PixelFormat.Format24bppRgb Then bNot24Bit = True : Continue For
                    End Using
                End If
                list.Add(New Texture With {.Name = sName})
            Next
        End If
        list.Sort(Function(a, b) String.Compare(a.Name, b.Name, StringComparison.OrdinalIgnoreCase))
        GetTextureDefs(defs)
        For Each t As Texture In list
            For Each d As Texture In defs
                If d.Name.Equals(t.Name, StringComparison.OrdinalIgnoreCase) Then
                    t.Size_M = d.Size_M : t.Uniform = d.Uniform : t.DefOK = True
                End If
            Next
        Next
        Return list.Count > 0
    End Function

    ''' <summary>
    ''' Texture_Def.txt: "name|width|height|uniform", sizes with F (feet) or M.
    ''' </summary>
    Friend Sub GetTextureDefs(ByRef list As List(Of Texture))
        Dim lines As New List(Of String)
        list.Clear()
        ReadTextFile_List(Application.StartupPath & "\Texture_Def.txt", lines)
        For Each s As String In lines
            Dim f() As String = Split(s, "|")
            If f.Length >= 4 AndAlso f(0).Trim <> "" Then
                list.Add(New Texture With {.Name = f(0).Trim, .Size_M = New SizeF(CSng(ParseSize(f(1))), CSng(ParseSize(f(2)))),
                                           .Uniform = f(3).Trim.Equals("True", StringComparison.OrdinalIgnoreCase), .DefOK = True})
            End If
        Next
    End Sub

    Private Function ParseSize(ByVal s As String) As Double
        Dim k As Double = 1
        Dim n As Double
        s = s.Trim.ToUpper
        If s.EndsWith("F") Then k = 0.304801
        Double.TryParse(s.TrimEnd("F"c, "M"c), n)
        Return n * k
    End Function

    ''' <summary>
    ''' Lines_Def.txt: "style | texture | U=start (or V=start) | width | limit" in pixels.
    ''' </summary>
    Friend Sub GetLineDefs(ByRef list As List(Of Texture))
        Dim lines As New List(Of String)
        ReadTextFile_List(Application.StartupPath & "\Lines_Def.txt", lines)
        For Each t As Texture In list
            t.LineDefs.Clear()
        Next
        For Each s As String In lines
            Dim f() As String = Split(s, "|")
            Dim n, w As Integer
            If f.Length >= 4 AndAlso f(2).Trim.Length > 2 AndAlso Integer.TryParse(f(2).Trim.Substring(2), n) AndAlso Integer.TryParse(f(3).Trim, w) Then
                For Each t As Texture In list
                    If t.Name.Equals(f(1).Trim, StringComparison.OrdinalIgnoreCase) Then
                        Dim ld As New LineDef With {.Style = f(0).Trim, .Width = w}
                        If f.Length > 4 Then Integer.TryParse(f(4).Trim, ld.Pixels)
                        If f(2).Trim.StartsWith("U", StringComparison.OrdinalIgnoreCase) Then ld.UV = New Point(n, -1) Else ld.UV = New Point(-1, n)
                        t.LineDefs.Add(ld)
                    End If
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' "Default" and the "Material=name" lines of SYRITIA-GP.ini; names go into cb if given.
    ''' </summary>
    Friend Sub GetMaterials(ByVal cb As ComboBox)
        Dim lines As New List(Of String)
        listMaterial.Clear()
        listMaterial.Add(New Material With {.Name = "Default"})
        ReadTextFile_List(Application.StartupPath & "\SYRITIA-GP.ini", lines)
        For Each s As String In lines
            If s.StartsWith("Material=", StringComparison.OrdinalIgnoreCase) Then
                Dim f() As String = Split(s.Substring(9), "|")
                Dim m As New Material With {.Name = f(0).Trim}
                If f.Length > 1 Then m.Color = ColorTranslator.FromHtml(f(1).Trim)
                If m.Name <> "" Then listMaterial.Add(m)
            End If
        Next
        If cb IsNot Nothing Then
            cb.Items.Clear()
            For Each m As Material In listMaterial
                cb.Items.Add(m.Name)
            Next
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Runs the BGL compiler on the written source: bglcomp.exe for SYRITIA-GP.xml, else the ASM
    ''' compiler bglc.exe in the compiler folder of data(3). The compiler writes SYRITIA-GP.bgl and
    ''' a log; errors in the log come back in sErr.
    ''' </summary>
    Friend Function Compile(ByRef sErr As String) As Boolean
        Dim sStart As String = Application.StartupPath
        Dim sExe, sSource As String
        Dim listLog As New List(Of String)
        If sPath_Compiler <> "" Then
            sExe = sPath_Compiler
            sSource = sStart & "\SYRITIA-GP.xml"
        Else
            sExe = If(data.Length > 3 AndAlso data(3) <> "", data(3), sStart) & "\bglc.exe"
            sSource = sStart & "\SYRITIA-GP.asm"
        End If
        If Not FileExists(sExe) Then
            sErr = "Compiler not found: " & sExe
            Return False
        End If
        DeleteFile(sStart & "\SYRITIA-GP.bgl", False)
        Try
            Dim psi As New ProcessStartInfo(sExe, """" & sSource & """ """ & sStart & "\SYRITIA-GP.bgl""")
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                psi = New ProcessStartInfo("mono", """" & sExe & """ " & psi.Arguments)
            End If
            psi.UseShellExecute = False
            psi.CreateNoWindow = True
            psi.WorkingDirectory = sStart
            Using p As Process = Process.Start(psi)
                p.WaitForExit()
            End Using
        Catch ex As Exception
            sErr = ExMessage("Unable to run", sExe, ex.Message, False)
            Return False
        End Try
        ReadTextFile_List(Path.ChangeExtension(sSource, ".log"), listLog)
        For Each s As String In listLog
            If s.Contains("ERROR") Then sErr &= s & vbCrLf
        Next
        If sErr = "" And Not FileExists(sStart & "\SYRITIA-GP.bgl") Then sErr = "Compile failed"
        Return sErr = ""
    End Function

End Module
