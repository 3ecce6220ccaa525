Imports System.IO
Imports System.Globalization

''' <summary>
''' Writes SYRITIA-GP.asm for the ASM compiler (FS9 / FS8-style): per layer group an ADDCAT, the
''' reference point (SCALE_AGL), the textures, the vertices (metres east and north of the
''' reference, times the modeling units) and one MATERIAL / DRAW_TRI block per poly.
''' </summary>
Module asmProcessing
    ''' <summary>
    ''' Vertex coordinates are multiplied by this, so 1 m east becomes 2 in VERTEX_DEF; ASM_Header
    ''' reports it at the top of the file.
    ''' </summary>
    Private Const UNITS As Integer = 2           'modeling units per metre
    ''' <summary>
    ''' Multiplying a latitude difference in radians by this gives metres.
    ''' </summary>
    Private Const RAD2M As Double = 6367311.808277457
    Private ReadOnly INV As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' Lines of the whole output file, kept across groups until ASM_Footer writes and clears them.
    ''' </summary>
    Private listBody As New List(Of String)
    ''' <summary>
    ''' Texture, vertex and draw lines of one group; MakeASMData fills them, and AddGroup moves them
    ''' into listBody and clears them.
    ''' </summary>
    Private listPending As New List(Of String)
    ''' <summary>
    ''' Groups added since the last footer; the header prints it, and the footer writes the file
    ''' only when it is above zero.
    ''' </summary>
    Private nObjects As Integer

    ''' <summary>
    ''' Adds the GPs of listGroup on layer nLayer, referenced at lat/lon, as one group.
    ''' </summary>
    Friend Sub MakeASMData(ByVal listGroup As List(Of GP), ByVal nLayer As Integer, ByVal sSuffix As String, ByVal nViz As Integer, ByVal lat As Double, ByVal lon As Double)
        Dim listTex As New List(Of String)
        Dim listVert As New List(Of String)
        Dim listDraw As New List(Of String)
        Dim listTri As New List(Of Triangle)
        ' Longitude differences are scaled by the cosine of the reference latitude (radians) to
        ' give ground distance east.
        Dim c As Double = Math.Cos(lat)
        listPending.Clear()
        For Each gp As GP In listGroup
            If gp.Layer <> nLayer Then Continue For
            Dim sTex As String = gp.Texture
            ' Names in angle brackets are not texture files: they get no .bmp, no TEXTURE_DEF and
            ' a MATERIAL without a texture index.
            If Not sTex.StartsWith("<") Then
                sTex &= ".bmp"
                ' A texture's index is its first-use position in listTex, so each file is defined
                ' once per group.
                If listTex.IndexOf(sTex) < 0 Then listTex.Add(sTex)
            End If
            For Each p As Poly In gp.Poly
                ' Polys that do not triangulate are skipped without output; listTri is refilled
                ' for each poly with indices counted from 0.
                If MakeTriangles(p.Vertex, 0, listTri) <> "" Then Continue For
                If sTex.StartsWith("<") Then
                    listDraw.Add("MATERIAL 0 ; " & sTex)
                Else
                    listDraw.Add("MATERIAL 0, " & listTex.IndexOf(sTex).ToString & " ; " & gp.Texture)
                End If
                ' Gives the position of the poly's first vertex in the group list and its vertex
                ' count; the DRAW_TRI indices count from that first vertex. A first poly of 4
                ' vertices gives "0, 4", and the next poly starts at 4.
                listDraw.Add("DRAW_TRI_BEGIN " & listVert.Count.ToString & ", " & p.Vertex.Count.ToString)
                For Each v As Vertex In p.Vertex
                    ' East and north offsets in modeling units, flat at height 0 with the normal
                    ' straight up; 0.000001 rad north is 6.367 m, times 2, written as 12.735.
                    listVert.Add("VERTEX_DEF " & ((v.Lon - lon) * c * RAD2M * UNITS).ToString("0.###", INV) & ", 0, " &
                                 ((v.Lat - lat) * RAD2M * UNITS).ToString("0.###", INV) & ", 0, 1, 0, " & v.U.ToString("R", INV) & ", " & v.V.ToString("R", INV))
                Next
                For Each t As Triangle In listTri
                    listDraw.Add("DRAW_TRI " & t.VI(0).ToString & ", " & t.VI(1).ToString & ", " & t.VI(2).ToString)
                Next
                listDraw.Add("DRAW_TRI_END")
                nTriangles += listTri.Count
            Next
            ' On abort nothing of this group reaches listPending or the file.
            If bAbort Then Exit Sub
        Next
        ' When no poly could be drawn, no group is added and the layer's count is unchanged.
        If listDraw.Count = 0 Then Exit Sub
        listPending.Add("TEXTURE_LIST_BEGIN")
        For Each s As String In listTex
            listPending.Add("TEXTURE_DEF TEXTURE_BUILDING, 255, 255, 255, 0, 100, """ & s & """")
        Next
        listPending.Add("TEXTURE_LIST_END")
        listPending.Add("VERTEX_LIST_BEGIN")
        listPending.AddRange(listVert)
        listPending.Add("VERTEX_LIST_END")
        listPending.AddRange(listDraw)
        ' The layer's group count numbers the group's name, and AddGroup increments it, so
        ' listGroupCount must already hold an entry for nLayer.
        AddGroup(nLayer, listGroupCount(nLayer), lat, lon, 0, sSuffix, nViz, False)
    End Sub

    ''' <summary>
    ''' Starts the file; bAppend keeps what was written so far.
    ''' </summary>
    Friend Function ASM_Header(ByVal bAppend As Boolean) As Boolean
        ' Both lines go in at index 0, so the group-count line ends up first; call this after all
        ' groups are added.
        listBody.Insert(0, "; Modeling units = " & UNITS.ToString)
        listBody.Insert(0, "; SYRITIA-GP ground polys, " & nObjects.ToString & " groups")
        Return nObjects > 0
    End Function

    ''' <summary>
    ''' Writes a group on layer nLayer (its nCount-th), referenced at lat/lon and visible to nViz
    ''' metres (0 = always), with the data MakeASMData left pending; bEnd closes the file.
    ''' </summary>
    Friend Sub AddGroup(ByVal nLayer As Integer, ByVal nCount As Integer, ByVal lat As Double, ByVal lon As Double, ByVal nAlt As Integer, ByVal sSuffix As String, ByVal nViz As Integer, ByVal bEnd As Boolean)
        ' Latitude in units of 90 degrees / 10001750, longitude of 180 degrees / 7FFFFFFF hex, each
        ' as a whole part and a 1/65536 fraction.
        Dim nLat As Long = CLng(Math.Floor(lat / (Math.PI / 2) * 10001750 * 65536))
        ' Pi radians maps to 7FFFFFFF. Floor keeps the 16-bit fraction non-negative, so half a
        ' unit west of zero is -32768, written as FFFFFFFFh and 8000h.
        Dim nLon As Long = CLng(Math.Floor(lon / Math.PI * &H7FFFFFFF * 65536))
        ' The end call only writes a closing comment: it uses no pending lines and counts no
        ' group.
        If bEnd Then
            listBody.Add("; end of layer groups, visibility " & nViz.ToString)
            Exit Sub
        End If
        listBody.Add("ADDCAT GP_" & nLayer.ToString & "_" & nCount.ToString & sSuffix & ", " & nLayer.ToString)
        listBody.Add("VISIBILITY " & nViz.ToString)
        ' The whole part is the value shifted right 16 bits and the fraction is its low 16 bits;
        ' 45 degrees north gives 004C4EABh, 0000h.
        listBody.Add("SCALE_AGL 1, 0, 1, " & nAlt.ToString & ", " & CInt(nLat >> 16).ToString("X8") & "h, " & (nLat And &HFFFF).ToString("X4") & "h, " &
                     CInt(nLon >> 16).ToString("X8") & "h, " & (nLon And &HFFFF).ToString("X4") & "h, 0, 0")
        listBody.AddRange(listPending)
        listPending.Clear()
        listGroupCount(nLayer) += 1
        nObjects += 1
    End Sub

    ''' <summary>
    ''' Writes SYRITIA-GP.asm and starts the next file empty.
    ''' </summary>
    Friend Function ASM_Footer() As Boolean
        Dim bOK As Boolean
        listBody.Add("; end")
        ' AndAlso skips writing when no group was added.
        bOK = nObjects > 0 AndAlso WriteTextFile_List(Application.StartupPath & "\SYRITIA-GP.asm", listBody)
        ' The list is cleared even when nothing was written, so the next file starts empty.
        listBody.Clear()
        nObjects = 0
        Return bOK
    End Function
End Module

''' <summary>
''' Writes one model file per layer group into SYRITIA_GP\Mdls (RIFF "MDLX": GUID, layer, texture
''' names, vertices, triangles) and the bglcomp XML that places it.
''' </summary>
Module mdlProcessing
    Private Const RAD2M As Double = 6367311.808277457
    Private ReadOnly INV As CultureInfo = CultureInfo.InvariantCulture

    ''' <summary>
    ''' Offsets here are plain metres. Each vertex takes 22 bytes: three singles for the position, U
    ''' and V, then a 16-bit texture index. Each triangle takes three 16-bit indices.
    ''' </summary>
    Friend Sub MakeMdlFiles(ByVal listGroup As List(Of GP), ByVal nLayer As Integer, ByRef listOUT As List(Of String), ByVal lat As Double, ByVal lon As Double, ByVal nElevRef As Single, ByVal fFSVer As Integer)
        Dim listTex As New List(Of String)
        Dim verts As New MemoryStream, tris As New MemoryStream
        Dim wv As New BinaryWriter(verts), wt As New BinaryWriter(tris)
        Dim listTri As New List(Of Triangle)
        Dim c As Double = Math.Cos(lat)
        Dim nBase As Integer = 0
        Dim sName As String = "GP_" & nLayer.ToString & "_" & listGroupCount(nLayer).ToString
        ' The same GUID goes into the MDLG chunk and into the LibraryObject that places the model.
        Dim guid As Guid = Guid.NewGuid

        For Each gp As GP In listGroup
            If gp.Layer <> nLayer Then Continue For
            ' Names are kept without .bmp, and each vertex carries this first-use position.
            If listTex.IndexOf(gp.Texture) < 0 Then listTex.Add(gp.Texture)
            For Each p As Poly In gp.Poly
                ' nBase makes the triangle indices point into the one vertex buffer shared by
                ' every poly of the layer.
                If MakeTriangles(p.Vertex, nBase, listTri) <> "" Then Continue For
                For Each v As Vertex In p.Vertex
                    wv.Write(CSng((v.Lon - lon) * c * RAD2M)) : wv.Write(0.0F) : wv.Write(CSng((v.Lat - lat) * RAD2M))
                    wv.Write(v.U) : wv.Write(v.V) : wv.Write(CShort(listTex.IndexOf(gp.Texture)))
                Next
                For Each t As Triangle In listTri
                    wt.Write(CUShort(t.VI(0))) : wt.Write(CUShort(t.VI(1))) : wt.Write(CUShort(t.VI(2)))
                Next
                ' Only polys that triangulated advance nBase, matching the vertices actually
                ' written.
                nBase += p.Vertex.Count
                nTriangles += listTri.Count
            Next
        Next
        ' With no vertex written there is no file, no XML and no count increment.
        If nBase = 0 Then Exit Sub

        Dim sFile As String = Application.StartupPath & "\SYRITIA_GP\Mdls\" & sName & ".mdl"
        Using fs As New FileStream(sFile, FileMode.Create), w As New BinaryWriter(fs)
            ' The RIFF size is written as 0 and patched once the length is known.
            w.Write("RIFF".ToCharArray) : w.Write(0) : w.Write("MDLX".ToCharArray)
            Chunk(w, "MDLG", guid.ToByteArray)
            Chunk(w, "LAYR", BitConverter.GetBytes(nLayer))
            Chunk(w, "TEXT", System.Text.Encoding.ASCII.GetBytes(String.Join(vbNullChar, listTex.ToArray) & vbNullChar))
            Chunk(w, "VERT", verts.ToArray)
            Chunk(w, "INDE", tris.ToArray)
            ' The size leaves out the 8 bytes of "RIFF" and the size field itself.
            fs.Seek(4, SeekOrigin.Begin) : w.Write(CInt(fs.Length - 8))
        End Using
        listGroupCount(nLayer) += 1

        listOUT.Add("  <ModelData sourceFile=""" & Security.SecurityElement.Escape(sFile) & """ />")
        ' Degrees from radians; the offset is in millimetres, so 12.5 with 250 gives "12.750".
        listOUT.Add("  <SceneryObject lat=""" & (lat * 180 / Math.PI).ToString("R", INV) & """ lon=""" & (lon * 180 / Math.PI).ToString("R", INV) &
                    """ alt=""" & (nElevRef + nElevOffset / 1000.0).ToString("0.000", INV) & """ altitudeIsAgl=""" & If(bCompile_LocalElev, "TRUE", "FALSE") &
                    """ pitch=""0"" bank=""0"" heading=""0"" imageComplexity=""VERY_SPARSE"">")
        listOUT.Add("    <LibraryObject name=""{" & guid.ToString & "}"" scale=""1.0"" />")
        listOUT.Add("  </SceneryObject>")
    End Sub

    ''' <summary>
    ''' A chunk is its 4-character ID, an Int32 byte count, then the bytes, unpadded.
    ''' </summary>
    Private Sub Chunk(ByVal w As BinaryWriter, ByVal sID As String, ByVal b() As Byte)
        w.Write(sID.ToCharArray) : w.Write(b.Length) : w.Write(b)
    End Sub
End Module
