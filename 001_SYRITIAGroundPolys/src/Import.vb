' Reads a text file of ASM commands, expands its include lines in place, and turns the triangle
' lists under each MATERIAL statement into GP ground-poly objects that ImportFile returns.
' ImportFile walks the lines and dispatches on keywords: SCALE_AGL sets the reference position
' through GetRefPosn, TEXTURE_LIST_BEGIN builds the texture table through MakeReqdTextureList,
' VERTEX_LIST_BEGIN marks where vertex lines start, and MATERIAL calls MakeTriangleList and then
' ProcessPolys. The helpers share module-level state, so the reference position, texture list and
' vertex list must come before the MATERIAL blocks that read them. ProcessPolys groups triangles
' into strips and classifies each as a Line or an Area GP; after the walk, Consolidate joins
' touching line segments and folds overlaid lines and areas into back widths.
Option Strict On
Option Explicit On
Option Infer Off

Imports SYRITIA_GroundPolys.Common
Imports ASToFra_Coordinates.Geography
Imports ASToFra_Files
Imports System.Globalization

Module Import
  ''' <summary>
  ''' Layer given to each new GP, taken from ADDCAT or asked of the user; accepted values are 5 to
  ''' 62.
  ''' </summary>
  Private nLayer As Integer
  ''' <summary>
  ''' Index into listTextures for the current MATERIAL block, or -1 when the MATERIAL line named no
  ''' usable texture.
  ''' </summary>
  Private iTexture As Integer
  Private iVERT_Base As Integer
  ''' <summary>
  ''' Heading change in radians read from INSTANCE_CALL; ProcessPolys rotates every GP vertex about
  ''' the reference point by this amount.
  ''' </summary>
  Private nRotate As Double

  ''' <summary>
  ''' Working copy of the file's lines; include lines are replaced by the included file's lines, so
  ''' indexes refer to this expanded list.
  ''' </summary>
  Private listASM As New List(Of String)
  Private listTextures As New List(Of String)
  ''' <summary>
  ''' Texture files listed in TEXTURE_LIST that are missing from either folder; if any are found,
  ''' the main loop stops and they are listed to the user instead of importing.
  ''' </summary>
  Private listTextures_Unavailable As New List(Of String)
  ''' <summary>
  ''' Texture definitions with their line styles, filled by MakeTextureList and GetLineDefs;
  ''' ProcessPolys matches line quads against them to pick a LineType.
  ''' </summary>
  Private listTextureDefs As New List(Of Texture)

  ''' <summary>
  ''' Triangles of the current MATERIAL block; each VI entry indexes listVERT_This, counted from the
  ''' DRAW_TRI_BEGIN start vertex.
  ''' </summary>
  Private listTRI As New List(Of Triangle)
  Private listVERT_This As New List(Of Vertex)
  Private listGP As New List(Of GP)
  Private listReport As New List(Of String)

  Private nDesignUnits As Single = 2S  'We will handle ASM files saved in designunits = 1, 2, or 3
  ''' <summary>
  ''' Ordered ring of vertex indexes around the triangle group ProcessPolys is building; each
  ''' triangle joined to the group inserts its third vertex between the two ring vertices it shares.
  ''' </summary>
  Private listVI As New List(Of Integer)

  ''' <summary>
  ''' data(0) is the path of the file to read. The returned list is the module's own listGP, which
  ''' the next call clears, so a caller must copy it before importing again.
  ''' </summary>
  Friend Function ImportFile(ByRef data() As String) As List(Of GP)
    Dim txt() As String = {}
    Dim strLayer As String
    Dim listLine As New List(Of String)
    Dim Include_iVERT_Base As Integer
    Dim bError As Boolean = False
    Dim bLayerKnown As Boolean = False
    Dim bMonolith As Boolean = False

    listGP.Clear()
    listASM.Clear()
    listTextures_Unavailable.Clear()

    nLayer = 0
    nRotate = 0

    ' MakeTextureList sets bMonolith when it finds unusable textures; the user is warned but the
    ' import continues.
    MakeTextureList(listTextureDefs, False, bMonolith)
    If bMonolith Then
      MsgBox("One or more textures in your SYRITIA\Textures_Dpy folder are not 24-bit format and are not useable.")
    End If
    GetLineDefs(listTextureDefs)

    ' ReadTextFile_List returns a count; only a positive value starts the walk, and 0 is what the
    ' include branch reports as file not found.
    If ReadTextFile_List(data(0), listASM) > 0 Then
      Dim k As Int32 = 0

      iVERT_Base = -1   'If value >=0 then iVERT_Base is the Index (+1) of the 1st data record in the Vertex List for the selected GP (listASM).  If value <0 we are NOT processing a GP vertex list.

      ' Helpers that consume a block return the index of its end marker, so the k += 1 at the
      ' bottom of the loop steps past it.
      Do While k < listASM.Count - 1
        Dim comma As Integer

        ' The value after "=" divides every vertex offset in MakeTriangleList; e.g. with 2, an
        ' offset of 10 lands where an offset of 5 would with 1.
        If listASM(k).StartsWith(";") AndAlso listASM(k).Substring(1).Trim.StartsWith("Modeling units =", StringComparison.OrdinalIgnoreCase) Then
          comma = listASM(k).IndexOf("=")
          Single.TryParse(listASM(k).Trim.Substring(comma + 1), nDesignUnits)

        ElseIf listASM(k).Trim.StartsWith("ADDCAT", StringComparison.OrdinalIgnoreCase) Then
          txt = Split(listASM(k), ",")
          ' bLayerKnown is True when ADDCAT has exactly two fields and a layer in 5..62, or once
          ' ADDOBJ has given one; while it stays False, a layer is asked for after the loop.
          bLayerKnown = (txt.Count = 2) AndAlso (Integer.TryParse(txt(1).Trim, nLayer)) AndAlso (nLayer >= 5) AndAlso (nLayer <= 62)

        ElseIf listASM(k).Trim.StartsWith("ADDOBJ", StringComparison.OrdinalIgnoreCase) Then
          ' An empty answer (Cancel) leaves bError True, which ends the main loop at its bottom
          ' check.
          Do
            strLayer = InputBox("Ground Poly Layer", "Please enter the layer number for the ground poly objects in this file").Trim
            bError = (strLayer = "")
            If bError OrElse (Integer.TryParse(strLayer, nLayer) AndAlso (nLayer >= 5) And (nLayer <= 62)) Then Exit Do
            MsgBox("Invalid layer number.  It must be a positive integer <= " & 62.ToString & ".")
          Loop
          bLayerKnown = True

        ElseIf listASM(k).Trim.StartsWith("SCALE_AGL", StringComparison.OrdinalIgnoreCase) Then
          bError = Not GetRefPosn(k)

        ElseIf listASM(k).Trim.StartsWith("INSTANCE_CALL", StringComparison.OrdinalIgnoreCase) Then
          txt = Split(listASM(k), ",")
          If txt.Count = 4 Then
            txt = Split(txt(3), ";")
            ' The fourth INSTANCE_CALL field, up to any ';' and with its last character dropped,
            ' is read as hex; e.g. 4000 hex = 16384 gives 16384 / 65536 * 360 = 90 degrees, stored
            ' as pi/2 radians.
            Integer.TryParse(txt(0).Substring(0, txt(0).Length - 1).Trim, NumberStyles.HexNumber, New CultureInfo("en-US"), comma)
            nRotate = comma / 65536 * 360 * (Math.PI / 180)

          Else
            bError = True
            MsgBox("Invalid command at line " & (k + 1).ToString)
          End If

        ElseIf listASM(k).Trim.StartsWith("include", StringComparison.OrdinalIgnoreCase) Then
          ' Substring(8) drops the keyword and one separator; the rest is used as the path of the
          ' file to splice in.
          strLayer = listASM(k).Trim.Substring(8).Trim
          Include_iVERT_Base = ReadTextFile_List(strLayer, listLine)

          If Include_iVERT_Base > 0 Then
            ' The include line is replaced by the included lines and k is stepped back, so after k
            ' += 1 the first included line is read next; nested includes expand the same way.
            listASM.RemoveAt(k)
            listASM.InsertRange(k, listLine)
            k -= 1
          Else
            bError = True
            If Include_iVERT_Base = 0 Then MsgBox("Include file """ & strLayer & """ not found.")
          End If

        ElseIf listASM(k).Trim.StartsWith("VERTEX_LIST_BEGIN", StringComparison.OrdinalIgnoreCase) Then
          ' A layer must already be known; iVERT_Base is then the index of the first vertex line,
          ' so vertex n of the list sits at listASM(iVERT_Base + n).
          If nLayer > 0 Then
            iVERT_Base = k + 1
          Else
            MsgBox("No layer information is available.  You may have selected the ""_0.asm"" file by mistake.")
            bError = True
          End If

        ElseIf listASM(k).Trim.StartsWith("TEXTURE_LIST_BEGIN", StringComparison.OrdinalIgnoreCase) Then
          ' Returns the TEXTURE_LIST_END index or -1; missing textures end the walk without an
          ' error flag so the message below can list them.
          k = MakeReqdTextureList(k)
          bError = (k < 0)
          If (bError = False) AndAlso (listTextures_Unavailable.Count > 0) Then Exit Do

        ElseIf listASM(k).Trim.StartsWith("MATERIAL ", StringComparison.OrdinalIgnoreCase) Then
          ' Returns the DRAW_TRI_END index, or -1 after already showing a message; ProcessPolys
          ' then turns the block's triangles into GPs.
          k = MakeTriangleList(k)
          If k > 0 Then
            bError = Not ProcessPolys()
          Else
            bError = True
          End If
        End If

        If bError Then Exit Do
        k += 1
      Loop

      If bError = False AndAlso bLayerKnown = False Then
        Do
          strLayer = InputBox("Invalid or missing Layer number.  Please enter an integer between " & 5.ToString & " and " & 62.ToString & ", or Cancel")
          bError = (strLayer = "")
        Loop Until bError OrElse (Integer.TryParse(strLayer, nLayer) And (nLayer >= 5) And (nLayer <= 62))
        If bError = False Then
          ' GPs built before a layer was known carry an out-of-range layer; only those take the
          ' entered value.
          For Each lGP As GP In listGP
            If lGP.Layer < 5 OrElse lGP.Layer > 62 Then lGP.Layer = nLayer
          Next
        End If
      End If

      If bError = False Then bError = Consolidate()

      If bError = False Then
        ' Missing textures take precedence over the empty-result message.
        If (listTextures_Unavailable.Count > 0) Then
          MsgBox_List.Open(listTextures_Unavailable, "",
                   "The following textures are used by these ground polys but are not available " & vbCrLf &
                   "in the ""Textures"" and/or ""Textures_Dpy"" folders. This file cannot be " & vbCrLf &
                   "imported until all required textures are available in those folders." & vbCrLf &
                   "Remember, textures in ""Textures_Dpy"" must be in 24-bit format.")
        ElseIf listGP.Count = 0 Then
          MsgBox("No GP objects imported.")
        End If
      End If


    Else

      'Can't find file in the Path provided!

    End If

    If listReport.Count > 0 Then
      MsgBox_List.Open_NonModal(listReport, "", "")
    End If

    ' Working state is cleared here; listGP is kept because it is the return value.
    listLine.Clear()
    listASM.Clear()
    listTextures.Clear()
    listTextures_Unavailable.Clear()
    listTRI.Clear()
    listVERT_This.Clear()
    listReport.Clear()

    Return listGP

  End Function

  ''' <summary>
  ''' Reads the reference position from a SCALE_AGL line into nLat_Ref and nLon_Ref, which vertex
  ''' conversion and rotation read. Returns False after showing a message.
  ''' </summary>
  Private Function GetRefPosn(iIndex As Integer) As Boolean
    Dim bError As Boolean = False
    ' Substring(9) drops the SCALE_AGL keyword before the fields are split.
    Dim txt() As String = Split(listASM(iIndex).Trim.Substring(9).Trim, ",")
    Dim iLat_DegMant As Integer
    Dim iLat_BinFrac As UInt16
    Dim iLon_BinMant As Integer
    Dim iLon_BinFrac As UInt16

    If txt.Count = 10 Then
      ' When fields 2, 4, 5, 6 and 7 are all "0" the reference position is left as it was and True
      ' is returned.
      If Not (txt(2).Trim = "0" And txt(4).Trim = "0" And txt(5).Trim = "0" And txt(6).Trim = "0" And txt(7).Trim = "0") Then
        ' Each of fields 4 to 7 is a hex number wrapped in one character on each side, which
        ' Substring(1, Length - 2) removes.
        If (Integer.TryParse(txt(4).Substring(1, txt(4).Length - 2), NumberStyles.HexNumber, New CultureInfo("en-US"), iLat_DegMant) AndAlso
            UInt16.TryParse(txt(5).Substring(1, txt(5).Length - 2), NumberStyles.HexNumber, New CultureInfo("en-US"), iLat_BinFrac) AndAlso
            Integer.TryParse(txt(6).Substring(1, txt(6).Length - 2), NumberStyles.HexNumber, New CultureInfo("en-US"), iLon_BinMant) AndAlso
            UInt16.TryParse(txt(7).Substring(1, txt(7).Length - 2), NumberStyles.HexNumber, New CultureInfo("en-US"), iLon_BinFrac)) Then
          ' Each whole part plus its 16-bit fraction (fraction / 65536) makes one value; latitude
          ' uses the same scale factor as vertex offsets in MakeTriangleList.
          nLat_Ref = (iLat_DegMant + iLat_BinFrac / &H10000) * (Math.PI / 2 / 10001750)   'Convert to radians
          ' Longitude maps the 32-bit range to 180 degrees before converting to radians; e.g. a
          ' whole part of 40000000 hex gives about 90 degrees.
          nLon_Ref = (iLon_BinMant + iLon_BinFrac / &H10000) / &H7FFFFFFF * 180 * (Math.PI / 180)

        Else
          MsgBox("Invalid reference position")
          bError = True
        End If
      End If
    Else
      MsgBox("Invalid SCALE_AGL statement")
      bError = True
    End If

    Return Not bError
  End Function

  ''' <summary>
  ''' Starts on the TEXTURE_LIST_BEGIN line and returns the index of TEXTURE_LIST_END, or -1 after a
  ''' message. Entries are added in file order, so a numeric MATERIAL index refers to a position in
  ''' listTextures.
  ''' </summary>
  Private Function MakeReqdTextureList(iIndex As Integer) As Integer
    Dim txt() As String
    Dim bError As Boolean = False
    Dim comma As Integer

    listTextures.Clear()

    iIndex += 1
    Do Until listASM(iIndex).Trim.Equals("TEXTURE_LIST_END", StringComparison.OrdinalIgnoreCase)
      txt = Split(listASM(iIndex), ",")
      ' Lines that are not seven-field TEXTURE_DEF statements are skipped without error; a
      ' TEXTURE_DEF whose last field lacks an opening or closing quote is an error.
      If (txt.Count = 7) And txt(0).Trim.StartsWith("TEXTURE_DEF", StringComparison.OrdinalIgnoreCase) Then
        If txt(6).Trim.StartsWith("""") Then
          txt(6) = txt(6).Trim.Substring(1)
          comma = txt(6).IndexOf("""")
          If comma >= 0 Then
            txt(6) = txt(6).Substring(0, comma)
            listTextures.Add(txt(6))
            ' Names containing "_LM." are recorded but not checked; every other name must exist in
            ' both Textures and Textures_Dpy, and each missing name is listed once.
            If txt(6).ToUpper.IndexOf("_LM.") < 0 Then    'Only check _BM and _AM textures
              If Not (FileExists(Application.StartupPath & "\Textures\" & txt(6)) AndAlso FileExists(Application.StartupPath & "\Textures_Dpy\" & txt(6))) Then
                If listTextures_Unavailable.IndexOf(txt(6)) < 0 Then
                  listTextures_Unavailable.Add(txt(6))
                End If
              End If
            End If
          Else
            bError = True
          End If

        Else
          bError = True
        End If
      End If

      If bError Then Exit Do
      iIndex += 1
    Loop
    If bError Then
      MsgBox("Invalid texture definition")
      iIndex = -1
    End If

    Return iIndex
  End Function

  ''' <summary>
  ''' Starts on a MATERIAL line, loads that block's vertices into listVERT_This and its triangles
  ''' into listTRI, and returns the DRAW_TRI_END index or -1 after a message.
  ''' </summary>
  Private Function MakeTriangleList(iIndex As Integer) As Integer
    Dim txt() As String
    Dim bError As Boolean = False
    Dim comma As Integer
    Dim semi As Integer
    Dim iVert_Begin As Integer
    Dim iTriCount As Integer
    Dim errmsg As String = ""
    Dim strTexture As String = ""
    Dim newVertex As Vertex
    Dim newTri As Triangle

    iTexture = -1

    txt = Split(listASM(iIndex), ";")
    strTexture = txt(1).Trim
    txt = Split(txt(0), ",")
    ' With no comma before ';', a texture in angle brackets after ';' is taken up to its ">" and
    ' added to listTextures if not already there; with one comma, the second field is a position
    ' in listTextures and a value past its end is rejected.
    If txt.Count = 1 Then
      comma = strTexture.IndexOf(">")
      If (comma > 0) And strTexture.StartsWith("<") Then
        strTexture = strTexture.Substring(0, comma + 1)
        iTexture = listTextures.IndexOf(strTexture)
        If iTexture < 0 Then
          listTextures.Add(strTexture)
          iTexture = listTextures.Count - 1
        End If
      End If

    ElseIf (txt.Count = 2) Then    'SYRITIA
      If Integer.TryParse(txt(1), iTexture) Then
        If iTexture >= listTextures.Count Then iTexture = -1
      Else
        iTexture = -1
      End If
    End If


    If iTexture >= 0 Then
      txt = Split(listASM(iIndex + 1), ",")
      ' Substring(15) drops "DRAW_TRI_BEGIN" and a separator; the first number is the start vertex
      ' and the second is used as the number of vertex lines to read.
      If txt(0).Trim.StartsWith("DRAW_TRI_BEGIN", StringComparison.OrdinalIgnoreCase) AndAlso
         Integer.TryParse(txt(0).Trim.Substring(15).Trim, iVert_Begin) AndAlso
         Integer.TryParse(txt(1).Trim, iTriCount) Then

        listVERT_This.Clear()
        For comma = iVERT_Base + iVert_Begin To iVERT_Base + iVert_Begin + iTriCount - 1
          txt = Split(listASM(comma), ",")
          ' Needs eight fields: field 0 after the keyword goes to Lon, field 2 to Lat, fields 6
          ' and 7 to U and V; text after ';' in field 7 is dropped.
          If (txt.Count = 8) AndAlso (txt(0).Trim.StartsWith("VERTEX_DEF", StringComparison.OrdinalIgnoreCase)) Then
            semi = txt(7).IndexOf(";")
            If semi > 0 Then txt(7) = txt(7).Substring(0, semi)

            newVertex = New Vertex
            If Double.TryParse(txt(0).Trim.Substring(11).Trim, newVertex.Lon) AndAlso
              Double.TryParse(txt(2).Trim, newVertex.Lat) AndAlso
              Single.TryParse(txt(6).Trim, newVertex.U) AndAlso
              Single.TryParse(txt(7).Trim, newVertex.V) Then

              ' Offsets become radians added to the reference position; the longitude offset is
              ' also divided by cos of the reference latitude, so the same offset spans more
              ' longitude farther from the equator.
              newVertex.Lat = nLat_Ref + (newVertex.Lat * (Math.PI / 2 / 10001750) / nDesignUnits)
              newVertex.Lon = nLon_Ref + (newVertex.Lon * (Math.PI / 2 / 10001750) / Math.Cos(nLat_Ref)) / nDesignUnits

              listVERT_This.Add(newVertex)

            Else
              errmsg = "Invalid Vertex (Index = " & comma.ToString & ")"
            End If
          Else
            errmsg = "Invalid VERTEX_DEF statement"
          End If
        Next

        If errmsg = "" Then
          listTRI.Clear()
          iIndex += 2
          ' Each DRAW_TRI line holds three vertex indexes after its keyword, which Substring(8)
          ' removes; an error stops at that line.
          Do Until listASM(iIndex).Trim.Equals("DRAW_TRI_END", StringComparison.OrdinalIgnoreCase)
            txt = Split(listASM(iIndex), ",")
            If (txt.Count = 3) AndAlso (txt(0).Trim.StartsWith("DRAW_TRI", StringComparison.OrdinalIgnoreCase)) Then
              comma = txt(2).IndexOf(";")
              If comma > 0 Then txt(2) = txt(2).Substring(0, comma)
              newTri = New Triangle
              If Integer.TryParse(txt(0).Trim.Substring(8).Trim, newTri.VI(0)) AndAlso
                Integer.TryParse(txt(1).Trim, newTri.VI(1)) AndAlso
                Integer.TryParse(txt(2).Trim, newTri.VI(2)) Then
                listTRI.Add(newTri)
              Else
                bError = True
                errmsg = "Invalid vertex reference in DRAW_TRI statement"
              End If
            Else
              bError = True
              errmsg = "Invalid DRAW_TRI statement"
            End If

            If bError Then Exit Do
            iIndex += 1
          Loop

        Else
          bError = True
          errmsg = "No DRAW_TRI_BEGIN after MATERIAL statement"
        End If
      Else
        errmsg = "Invalid texture reference in MATERIAL statement"
        bError = True
      End If
    Else
      errmsg = "Invalid MATERIAL statement"
      bError = True
    End If

    If bError Then
      MsgBox(errmsg)
      iIndex = -1
    End If

    Return iIndex
  End Function

  ''' <summary>
  ''' Splits listTRI into groups of edge-sharing triangles, one GP each. A group with an even
  ''' triangle count whose quads pass the width and texture-direction tests becomes a Line GP, and
  ''' any other group becomes a one-poly Area GP. Returns True unless an error flag is set.
  ''' </summary>
  Private Function ProcessPolys() As Boolean
    Dim i0, i1 As Integer
    Dim d0, d1, d2, d3 As Double
    Dim dSwap As Double
    Dim b_1Poly As Boolean
    Dim iv As Integer
    Dim bError As Boolean = False
    Dim listTRI2 As New List(Of Triangle)
    Dim matchcount As Integer
    Dim newPoly As Poly
    Dim newGP As GP
    Dim itest As Integer
    Dim strCoordinates As New List(Of String)
    Dim v As Integer
    Dim nLineWidth0 As Double
    Dim nLineWidth1 As Double
    Dim uv1, uv0 As Double
    Dim iStart As Integer
    Dim bm As Bitmap
    Dim bUOffset As Boolean
    Dim bVOffset As Boolean

    Do While listTRI.Count > 0 And bError = False
      'listTRI2 is a copy of the points (with vertex indexes) in a single ground poly object.
      'listTRI and listTRI2 will be in same order
      listVI.Clear()
      ' Each group starts from the first remaining triangle, whose three indexes form the initial
      ' ring.
      listVI.Add(listTRI(0).VI(0))
      listVI.Add(listTRI(0).VI(1))
      listVI.Add(listTRI(0).VI(2))
      listTRI2.Clear()
      listTRI2.Add(listTRI(0))
      listTRI.RemoveAt(0)
      iv = 0

      Do While iv < listVI.Count And listTRI.Count > 0 And bError = False    'At end of loop iv will equal No of vertexes in listVI
        matchcount = 0
        Dim bFirstPass As Boolean = True
        itest = 0

        b_1Poly = listTRI.Count > 0

        If listTRI.Count > 0 Then
          iv = 0
          Do While iv < listVI.Count
            matchcount = 0
            bFirstPass = True
            itest = 0
            ' For ring edge (iv, iv+1 wrapping), a triangle holding both endpoints in either order
            ' matches. E.g. ring [0,1,2] and triangle (1,0,3): i0 = 1 finds 0, VI(0) = 1 is the
            ' next ring vertex, so i0 becomes 2 and 3 is inserted to give [0,3,1,2].
            Do While itest < listTRI.Count
              i0 = 2
              Do
                If listTRI(itest).VI(i0) = listVI(iv) Then
                  If listTRI(itest).VI((i0 + 1) Mod 3) = listVI((iv + 1) Mod listVI.Count) Then
                    i0 = (i0 + 2) Mod 3
                    Exit Do
                  ElseIf listTRI(itest).VI((i0 + 2) Mod 3) = listVI((iv + 1) Mod listVI.Count) Then
                    i0 = (i0 + 1) Mod 3
                    Exit Do
                  End If
                End If
                i0 -= 1
              Loop While i0 >= 0     'scan through the vertex index values of the "test" triangle looking for a pair or matching VI's between "test" TRI and original TRI

              'If i <0 then no matching pair of VI values found
              If i0 >= 0 Then
                i0 = listTRI(itest).VI(i0)   'get the non-matching VI value
                listVI.Insert(iv + 1, i0)   'insert into the listVI at iv+1 since VI values must circle clockwise relative to 1st VI
                listTRI2.Add(listTRI(itest))                'add the "test" TRI into the copy list, listTRI2
                listTRI.RemoveAt(itest)                     'and remove the "test" TRI from the listTRI list.
                ' After a match the scan restarts at the first triangle so the new edge (iv,
                ' inserted vertex) is tried too.
                itest = 0
                matchcount += 1   'count how many times a TRI was added to the "Poly" list.
              Else
                itest += 1
              End If
            Loop

            If matchcount > 0 Then
              b_1Poly = b_1Poly And ((matchcount = 2) Or ((bFirstPass Or (iv = (listVI.Count - 1) \ 2)) And (matchcount = 1)))
              bFirstPass = False
            End If
            iv += 1
          Loop
        End If

      Loop

      ' Only the triangle count decides here whether line detection is tried.
      b_1Poly = (listTRI2.Count Mod 2 = 0)

      newGP = New GP    'This is the GP object that could hold the list of polys in the newPoly object
      ' For longer strips the ring is rotated so it starts at an end: the first vertex used by
      ' only one triangle, or the vertex after it when that one is not used by exactly three. If
      ' none is found, i0 equals listVI.Count and the rotation leaves the order unchanged.
      If b_1Poly And listVI.Count > 4 Then
        For i0 = 0 To listVI.Count - 1
          iStart = 0
          For i1 = 0 To listTRI2.Count - 1
            If (listTRI2(i1).VI(0) = listVI(i0)) OrElse (listTRI2(i1).VI(1) = listVI(i0)) OrElse (listTRI2(i1).VI(2) = listVI(i0)) Then
              iStart += 1
            End If
          Next

          If iStart = 1 Then
            iStart = 0
            For i1 = 0 To listTRI2.Count - 1
              If (listTRI2(i1).VI(0) = listVI(i0 + 1)) OrElse (listTRI2(i1).VI(1) = listVI(i0 + 1)) OrElse (listTRI2(i1).VI(2) = listVI(i0 + 1)) Then
                iStart += 1
              End If
            Next

            If iStart = 3 Then
              Exit For
            Else
              i0 += 1
              Exit For
            End If
          End If
        Next

        If i0 > 0 Then
          listVI.AddRange(listVI.GetRange(0, i0))
          listVI.RemoveRange(0, i0)
        End If

      End If

      newGP.Layer = nLayer
      ' Bracketed names are stored whole; file names lose their last four characters.
      ' ILLUM_DAY.BMP followed by another ILLUM_ entry uses that next entry.
      If iTexture >= 0 Then
        If listTextures.Item(iTexture).StartsWith("<") Then
          newGP.Texture = listTextures.Item(iTexture)
        Else
          If listTextures.Item(iTexture).Equals("ILLUM_DAY.BMP", StringComparison.OrdinalIgnoreCase) AndAlso
             (iTexture < listTextures.Count - 1) AndAlso
             listTextures.Item(iTexture + 1).StartsWith("ILLUM_", StringComparison.OrdinalIgnoreCase) Then
            iTexture += 1
          End If
          newGP.Texture = listTextures.Item(iTexture).Substring(0, listTextures.Item(iTexture).Length - 4)
        End If
      End If

      iv = 0
      ' Quads pair ring positions from both ends: a ring [a,b,c,d,e,f] gives (6-1)\2 = 2 quads,
      ' a-b-e-f then b-c-d-e, so side 0-1 runs along the strip and side 3-0 crosses it.
      Do While b_1Poly And iv < (listVI.Count - 1) \ 2
        newPoly = New Poly
        newPoly.Vertex.Add(listVERT_This(listVI.Item(iv)).DeepCopy)        'Vertex 0
        newPoly.Vertex.Add(listVERT_This(listVI.Item(iv + 1)).DeepCopy)          'Vertex 1
        newPoly.Vertex.Add(listVERT_This(listVI.Item(listVI.Count - iv - 2)).DeepCopy)  'Vertex 2
        newPoly.Vertex.Add(listVERT_This(listVI.Item(listVI.Count - iv - 1)).DeepCopy)  'Vertex 3

        'calculate the length of sides 0-1 and 3-0
        GreatCircle(newPoly.Vertex(0).Lat, newPoly.Vertex(0).Lon, newPoly.Vertex(1).Lat, newPoly.Vertex(1).Lon, d0, d1, True)
        GreatCircle(newPoly.Vertex(3).Lat, newPoly.Vertex(3).Lon, newPoly.Vertex(0).Lat, newPoly.Vertex(0).Lon, d2, d3, True)

        ' A single quad is turned by one vertex when its crossing side is longer, so side 0-1 is
        ' always the longer one.
        If (listVI.Count = 4) AndAlso (d0 < d2) Then
          dSwap = d0 : d0 = d2 : d2 = dSwap : dSwap = d1 : d1 = d3 : d3 = dSwap
          newPoly.Vertex.Add(newPoly.Vertex(0)) : newPoly.Vertex.RemoveAt(0)
        End If

        ' Line detection ends if the scaled shorter side exceeds 5, if a lone quad is less than
        ' three times as long as wide, or if the texture directions of sides 0-1 and 3-2, measured
        ' as atan of |dU/dV| (pi/2 when dV is near zero), differ by 0.05 radians or more.
        If Math.Min(d2, d0) * 20890067.59995093 > 5 Then
          b_1Poly = False
        ElseIf (listVI.Count > 4) OrElse (d0 / d2 >= 3) Then
          If Math.Abs((newPoly.Vertex(1).V - newPoly.Vertex(0).V)) < 0.0001 Then
            uv1 = Math.PI / 2
          Else
            uv1 = Math.Atan(Math.Abs((newPoly.Vertex(1).U - newPoly.Vertex(0).U) / (newPoly.Vertex(1).V - newPoly.Vertex(0).V)))
          End If
          If Math.Abs((newPoly.Vertex(2).V - newPoly.Vertex(3).V)) < 0.0001 Then
            uv0 = Math.PI / 2
          Else
            uv0 = Math.Atan(Math.Abs((newPoly.Vertex(2).U - newPoly.Vertex(3).U) / (newPoly.Vertex(2).V - newPoly.Vertex(3).V)))
          End If
          If Math.Abs(uv1 - uv0) < 0.05F Then
            newGP.Poly.Add(newPoly)
          Else
            b_1Poly = False
          End If
        Else
          b_1Poly = False
        End If
        iv += 1
      Loop

      If bError Then Exit Do

      If b_1Poly Then
        'Make A Line Poly
        newGP.Type = GP_Type.Line
        ' Width is the crossing side's length times the sine of its angle to side 0-1; e.g.
        ' crossing at 90 degrees uses the full length, at 30 degrees half of it.
        newGP.LineWidth_M = CSng(d2 * Math.Abs(Math.Sin(d3 - d1)) * 6367311.808277457)
        ' Points are the midpoints of each quad's side 0-3 plus the last quad's side 1-2, so n
        ' quads give n + 1 points; iv equals Poly.Count after the For loop.
        For iv = 0 To newGP.Poly.Count - 1
          newGP.LinePosn.Add(New LatLon((newGP.Poly(iv).Vertex(0).Lat + newGP.Poly(iv).Vertex(3).Lat) / 2, (newGP.Poly(iv).Vertex(0).Lon + newGP.Poly(iv).Vertex(3).Lon) / 2))
        Next
        newGP.LinePosn.Add(New LatLon((newGP.Poly(iv - 1).Vertex(1).Lat + newGP.Poly(iv - 1).Vertex(2).Lat) / 2, (newGP.Poly(iv - 1).Vertex(1).Lon + newGP.Poly(iv - 1).Vertex(2).Lon) / 2))

        If (newGP.Texture <> "") AndAlso Not (newGP.Texture.StartsWith("<")) AndAlso (listTextures_Unavailable.IndexOf(newGP.Texture & ".bmp") < 0) Then
          bm = New Bitmap(Application.StartupPath & "/Textures_Dpy/" & newGP.Texture & ".bmp")
          iStart = Math.Max(CInt(bm.Size.Width * 0.01), 1)
          ' The tolerance is 1% of the bitmap size, at least 1. U is tried first, needing vertices
          ' 0 and 1, and 2 and 3, to have nearly equal U; otherwise V is tried the same way.
          bUOffset = (newGP.Poly(0).Vertex(0).U >= -1) AndAlso (Math.Abs(newGP.Poly(0).Vertex(0).U - newGP.Poly(0).Vertex(1).U) <= iStart) AndAlso (Math.Abs(newGP.Poly(0).Vertex(2).U - newGP.Poly(0).Vertex(3).U) <= iStart)
          If bUOffset = True Then
            iStart = CInt(Math.Min(newGP.Poly(0).Vertex(0).U, newGP.Poly(0).Vertex(1).U) - iStart)
          Else
            iStart = Math.Max(CInt(bm.Size.Height * 0.01), 1)
            bVOffset = (newGP.Poly(0).Vertex(0).V >= -1) AndAlso (Math.Abs(newGP.Poly(0).Vertex(0).V - newGP.Poly(0).Vertex(1).V) <= iStart) AndAlso (Math.Abs(newGP.Poly(0).Vertex(2).V - newGP.Poly(0).Vertex(3).V) <= iStart)
            If bVOffset = True Then
              iStart = CInt(Math.Min(newGP.Poly(0).Vertex(0).V, newGP.Poly(0).Vertex(1).V) - iStart)
            End If
          End If
          If bUOffset Or bVOffset Then
            For Each lTexture As Texture In listTextureDefs
              If lTexture.Name.Equals(newGP.Texture, StringComparison.OrdinalIgnoreCase) Then
                For Each lDef As LineDef In lTexture.LineDefs
                  ' A line definition matches when the quad's texture coordinate, scaled by the
                  ' bitmap size, is within 3 pixels of its position and the quad's texture span is
                  ' within 7 pixels of its width.
                  If ((bUOffset) AndAlso (lDef.UV.X >= 0) AndAlso (Math.Abs(newGP.Poly(0).Vertex(2).U * bm.Width - lDef.UV.X) <= 3) AndAlso (Math.Abs((newGP.Poly(0).Vertex(0).U - newGP.Poly(0).Vertex(2).U) * bm.Width - lDef.Width) <= 7)) OrElse
                      ((bVOffset) AndAlso (lDef.UV.Y >= 0) AndAlso (Math.Abs(newGP.Poly(0).Vertex(0).V * bm.Height - lDef.UV.Y) <= 3) AndAlso (Math.Abs((newGP.Poly(0).Vertex(2).V - newGP.Poly(0).Vertex(0).V) * bm.Height - lDef.Width) <= 7)) Then
                    newGP.LineType = lDef.Style
                    ' Jumps to the end of this texture's pass so no later definition of it
                    ' overrides the match; the outer loop still runs on.
                    GoTo LineStyleAssigned
                  End If
                Next
              End If
LineStyleAssigned:
            Next
          End If
          bm.Dispose()
        End If

      Else
        ' The whole ring, in order, becomes the single outline of the area.
        newGP.Type = GP_Type.Area
        newGP.Poly.Clear()
        newGP.Poly.Add(New Poly)
        For iv = 0 To listVI.Count - 1
          newGP.Poly(0).Vertex.Add(listVERT_This(listVI.Item(iv)).DeepCopy)
        Next
      End If

      ' Rotate about the reference point: measure distance and heading from it, add nRotate to the
      ' heading, and place the vertex again. The shared PositionFromDistAndHeading takes radians
      ' and a distance in metres.
      If nRotate <> 0 Then
        For iv = 0 To newGP.Poly.Count - 1
          For v = 0 To newGP.Poly(iv).Vertex.Count - 1
            GreatCircle(nLat_Ref, nLon_Ref, newGP.Poly(iv).Vertex(v).Lat, newGP.Poly(iv).Vertex(v).Lon, nLineWidth1, nLineWidth0, True)
            PositionFromDistAndHeading(nLat_Ref, nLon_Ref, nLineWidth1 * 6367311.808277457, (nLineWidth0 + nRotate) Mod (2 * Math.PI), newGP.Poly(iv).Vertex(v).Lat, newGP.Poly(iv).Vertex(v).Lon)
          Next
        Next
      End If
      listGP.Add(newGP)
    Loop

    listTRI2.Clear()
    strCoordinates.Clear()

    Return Not bError

  End Function

  ''' <summary>
  ''' Walks Line GPs from the end and compares each with earlier GPs. A line that starts exactly
  ''' where a same-layer, same-texture, same-style line ends is appended to it; a line one layer
  ''' above a matching area, or above a narrower identical line, is folded into a back width and
  ''' back texture.
  ''' </summary>
  Private Function Consolidate() As Boolean
    Dim i0, i1 As Integer
    Dim lGP0, lGP1 As GP
    Dim v0, v1 As Integer
    Dim nPoly As Integer
    Dim bError As Boolean

    For i1 = listGP.Count - 1 To 1 Step -1
      If listGP(i1).Type = GP_Type.Line Then
        lGP1 = listGP(i1)
        For i0 = i1 - 1 To 0 Step -1

          lGP0 = listGP(i0)
          If (lGP1.Layer = lGP0.Layer) AndAlso (lGP0.Type = GP_Type.Line) AndAlso (lGP1.Texture = lGP0.Texture) AndAlso
             (lGP1.LineType = lGP0.LineType) AndAlso (lGP1.LinePosn(0).Lat = lGP0.LinePosn.Last.Lat) AndAlso (lGP1.LinePosn(0).Lon = lGP0.LinePosn.Last.Lon) Then
            ' The shared first point is skipped, but every poly is copied; e.g. points [A,B]
            ' joined with [B,C,D] give [A,B,C,D].
            For v0 = 1 To lGP1.LinePosn.Count - 1
              lGP0.LinePosn.Add(lGP1.LinePosn(v0))
              lGP0.Poly.Add(lGP1.Poly(v0 - 1))
            Next
            listGP.RemoveAt(i1)
            Exit For

          ElseIf lGP0.Layer = lGP1.Layer - 1 Then     'Get Here only if found a layer below one containing the current linesegment.
            nPoly = lGP1.Poly.Count

            ' The area must have as many vertices as the line has polys, and each poly's vertex 0
            ' must equal some area vertex exactly in both Lat and Lon.
            If (lGP0.Type = GP_Type.Area) AndAlso (lGP0.Poly(0).Vertex.Count = nPoly) Then 'Get Here only if the layer below is same length as current layer and is an area poly.
              For v1 = nPoly - 1 To 0 Step -1
                For v0 = nPoly - 1 To 0 Step -1
                  ' The inner loop stops at a vertex whose Lat and Lon both match; v1 < 0 after
                  ' the loops means every segment start matched some area vertex.
                  If (lGP1.Poly(v1).Vertex(0).Lat = lGP0.Poly(0).Vertex(v0).Lat) AndAlso (lGP1.Poly(v1).Vertex(0).Lon = lGP0.Poly(0).Vertex(v0).Lon) Then
                    Exit For
                  End If
                Next
                If v0 < 0 Then Exit For
              Next
              If v1 < 0 Then
                lGP0.BackWidth_M = lGP1.LineWidth_M
                lGP0.BackTexture = lGP1.Texture
                listGP.RemoveAt(i1)
                Exit For
              End If
            ElseIf (lGP0.Type = GP_Type.Line) AndAlso ((lGP0.LinePosn.Count = lGP1.LinePosn.Count) And (lGP0.LineWidth_M > lGP1.LineWidth_M)) Then
              For v1 = lGP1.LinePosn.Count - 1 To 0 Step -1
                If (lGP1.LinePosn(v1).Lat <> lGP0.LinePosn(v1).Lat) OrElse (lGP1.LinePosn(v1).Lon <> lGP0.LinePosn(v1).Lon) Then
                  Exit For
                End If
              Next
              If v1 < 0 Then
                lGP1.BackWidth_M = lGP0.LineWidth_M
                lGP1.BackTexture = lGP0.Texture
                ' Removing the earlier entry moves lGP1 to index i1 - 1, which the outer loop
                ' visits next, so it is compared again with the GPs before it.
                listGP.RemoveAt(i0)
                Exit For
              End If
            End If
          End If
        Next

      End If
    Next


    Return bError

  End Function

End Module
