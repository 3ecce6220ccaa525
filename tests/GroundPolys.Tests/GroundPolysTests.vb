Imports System.Diagnostics
Imports System.IO
Imports Xunit

''' <summary>
''' Each job runs through the public SYRITIA_GroundPolys class in a Driver process started from a
''' fresh copy of bin/, whose data files the part reads and writes; the tests read the events it
''' prints and the files it leaves.
''' </summary>
Partial Public Class GroundPolysTests
    Private Const EDITOR As String = "SYRITIA-GP Ground Poly Editor:"
    Private Const GO As String = "Compile Parameters:btnGo"
    ' A concave L-shaped polygon in radians (ID, type, layer, count, "lat|lon" each).
    Private Shared ReadOnly L_SHAPE As String() = {"P1", "0", "30", "6", "0.8|0.1", "0.8|0.10002", "0.800008|0.10002", "0.800008|0.10001", "0.800016|0.10001", "0.800016|0.1"}
    Private ReadOnly sDir As String = Path.Combine(Path.GetTempPath(), "gp_" & Guid.NewGuid.ToString("N"))

    Public Sub New()
        Dim sBin As String = Path.GetDirectoryName(GetType(GroundPolysTests).Assembly.Location)
        For Each s As String In Directory.GetFiles(sBin, "*", SearchOption.AllDirectories)
            If s.EndsWith(".results.xml") Then Continue For
            Dim sTo As String = sDir & s.Substring(sBin.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(sTo))
            File.Copy(s, sTo)
        Next
    End Sub

    ''' <summary>
    ''' Runs "Driver job args" with the given clicks; returns the lines it printed.
    ''' </summary>
    Private Function Run(ByVal sClicks As String, ByVal sJob As String, ByVal ParamArray args() As String) As List(Of String)
        Dim psi As New ProcessStartInfo("mono", "GroundPolys.Tests.exe " & sJob & String.Concat(args.Select(Function(a) " """ & a & """"))) With
            {.WorkingDirectory = sDir, .UseShellExecute = False, .RedirectStandardOutput = True}
        psi.EnvironmentVariables("MONO_IOMAP") = "all"
        psi.EnvironmentVariables("GP_CLICKS") = sClicks
        Using p As Process = Process.Start(psi)
            Dim sOut As Threading.Tasks.Task(Of String) = p.StandardOutput.ReadToEndAsync
            If Not p.WaitForExit(60000) Then p.Kill()
            Return sOut.Result.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) s.TrimEnd).ToList
        End Using
    End Function

    ''' <summary>
    ''' The data of the first "event flag data" line, split into its strings.
    ''' </summary>
    Private Shared Function Data(ByVal lines As List(Of String), ByVal sEvent As String) As String()
        Dim s As String = lines.First(Function(x) x.StartsWith(sEvent & " "))
        Return s.Substring(sEvent.Length + 1).Split(";"c)
    End Function

    Private Shared Function UV(ByVal sVertex As String) As Double()
        Return sVertex.Split("|"c).Skip(2).Select(Function(s) Double.Parse(s, Globalization.CultureInfo.InvariantCulture)).ToArray
    End Function

    ''' <summary>
    ''' Compile data: output .bgl, reference "lat|lon|alt", version, compiler folder, records.
    ''' </summary>
    Private Function Compile(ByVal sClicks As String, ByVal sVersion As String, ByVal sCompilerDir As String, ByVal ParamArray records()() As String) As List(Of String)
        Dim args As New List(Of String) From {Path.Combine(sDir, "scenery", "GP.bgl"), "0.8|0.1|100", sVersion, sCompilerDir}
        Directory.CreateDirectory(Path.Combine(sDir, "scenery"))
        For Each r As String() In records
            args.AddRange(r)
        Next
        Return Run(sClicks, "compile", args.ToArray)
    End Function

    Private ReadOnly Property OutDir As String
        Get
            Return Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(GroundPolysTests).Assembly.Location), "..", "..", "..", "out"))
        End Get
    End Property

    Private Function PolyRecord(ByVal sID As String, ByVal bReverse As Boolean) As String()
        Dim v As IEnumerable(Of String) = L_SHAPE.Skip(4).Select(Function(s, i) s & "|" & (i Mod 3).ToString & "|" & (i \ 3).ToString)
        If bReverse Then v = v.Reverse
        Return {sID, "0", "30", "0", "ASPHALT", "", "", "0", "0", "Default", "0", "0", "1", "6"}.Concat(v).Concat({"-1"}).ToArray
    End Function

    <Fact>
    Public Sub Create_EditedPolygonIsSavedWithConfirmEdit()
        Dim d As String() = Data(Run(EDITOR & "cbTexture_Main=ASPHALT,tbLayer=40,btnSelectAll,btnRotate_90CW,btnSave", "edit", L_SHAPE), "GP_ConfirmEdit 1")
        Assert.Equal({"P1", "0", "40", "0", "ASPHALT"}, d.Take(5))
        Assert.Equal("6", d(13))
        ' The texture turned a quarter: the east-west edge 0-1 now runs along V, not U.
        Assert.Equal(UV(d(14))(0), UV(d(15))(0), 4)
        Assert.NotEqual(UV(d(14))(1), UV(d(15))(1))
        ' A polygon whose first side crosses its third is reported when the editor opens.
        Assert.Contains(Run(EDITOR & "cbTexture_Main=ASPHALT,btnSave", "edit", "B1", "0", "30", "4", "0.8|0.1", "0.80001|0.10001", "0.8|0.10001", "0.80001|0.1"),
                        Function(s) s.StartsWith("MsgBox") And s.Contains("sides of this poly intersect"))
    End Sub

    <Fact>
    Public Sub Create_DragUndoAndExactResizeOfTheTexture()
        Dim sPlain As String() = Data(Run(EDITOR & "cbTexture_Main=ASPHALT,btnSave", "edit", L_SHAPE), "GP_ConfirmEdit 1")
        Dim sUndone As String() = Data(Run(EDITOR & "cbTexture_Main=ASPHALT,btnSelectAll,btnDrag,pbData@0;20;10,btnUndo,btnSave", "edit", L_SHAPE), "GP_ConfirmEdit 1")
        Dim sResized As String() = Data(Run(EDITOR & "cbTexture_Main=ASPHALT,btnSelectAll,btnResize@right,SYRITIA-GP - Change Editor:tbChange=2,btnGo," & EDITOR & "btnSave", "edit", L_SHAPE), "GP_ConfirmEdit 1")
        Assert.Equal(sPlain, sUndone)
        Dim Span = Function(d As String()) d.Skip(14).Take(6).Max(Function(v) UV(v)(0)) - d.Skip(14).Take(6).Min(Function(v) UV(v)(0))
        Assert.Equal(2 * Span(sPlain), Span(sResized), 3)
    End Sub

    <Fact>
    Public Sub Create_PatternedLineIsSaved_CancelGivesMinusOne()
        Dim sLine As String() = {"L1", "1", "31", "3", "0.8|0.1", "0.8|0.10002", "0.80001|0.10003"}
        Dim d As String() = Data(Run(EDITOR & "tbLineWidth=4,cbTexture_Main=LINES,cbLineType=Centre,btnSave", "edit", sLine), "GP_ConfirmEdit 1")
        Assert.Equal({"L1", "1", "31", "1", "LINES", "", "Centre", "4"}, d.Take(8))
        Assert.Equal({"3", "0.8|0.1"}, d.Skip(11).Take(2))
        Assert.Equal("2", d(15))                        'one poly per segment
        Assert.Contains("GP_ConfirmEdit -1 L1", Run(EDITOR & "btnCancel", "edit", sLine))
        ' With no size for LINES the line is undimensioned: its first quad, stretched to the whole
        ' length, still runs forward along the texture's column.
        File.WriteAllLines(Path.Combine(sDir, "Texture_Def.txt"), {"LINES|0M|0M|False"})
        d = Data(Run(EDITOR & "tbLineWidth=4,cbTexture_Main=LINES,cbLineType=Centre,btnSave", "edit", sLine), "GP_ConfirmEdit 1")
        Assert.True(UV(d(18))(1) > UV(d(17))(1))
    End Sub

    <Fact>
    Public Sub Create_WithoutEditor_ReturnsTheObjectItWasGiven()
        ' Type -1 asks for the object's UVs without the editor; its data comes back unchanged.
        Dim sObject As String() = {"1", "LINES", "ASPHALT", "Centre", "4", "1.5", "Wet", "2", "2", "0.8|0.1", "0.8|0.10002", "1", "4",
                                   "0.8|0.1|0.25|0", "0.8|0.10002|0.25|6", "0.80001|0.10002|0.5|6", "0.80001|0.1|0.5|0", "-1"}
        Dim d As String() = Data(Run("", "edit", {"L2", "-1", "31", "2", "0.8|0.1", "0.8|0.10002"}.Concat(sObject).ToArray), "GP_ConfirmEdit 1")
        Assert.Equal({"L2", "1", "31"}.Concat(sObject), d)
    End Sub

    <Fact>
    Public Sub BadRecord_IsRejectedByCreateAndCompile()
        Dim sBad As String() = PolyRecord("P9", False)
        sBad(13) = "six"
        Assert.Contains("GP_ConfirmEdit 0 P9", Run("", "edit", {"P9", "-1", "30", "0"}.Concat(sBad.Skip(3)).ToArray))
        Assert.Contains("GP_ConfirmCompile False", Compile("", "P35", OutDir, sBad))
        ' A vertex without its "|" is refused with a message, not an unexpected error.
        Assert.Contains("GP_ConfirmEdit 0 P9", Run("", "edit", "P9", "0", "30", "1", "0.8"))
    End Sub

    <Fact>
    Public Sub Compile_P3D_WritesXml_RunsBglcomp_CopiesBglAndTextures()
        Assert.Contains("GP_ConfirmCompile True", Compile(GO, "P35", OutDir, PolyRecord("P1", False)))
        Dim sXml As String = File.ReadAllText(Path.Combine(sDir, "SYRITIA-GP.xml"))
        Assert.Contains("<ModelData sourceFile=", sXml)
        Assert.Contains("<LibraryObject name=""{", sXml)
        Dim b As Byte() = File.ReadAllBytes(Path.Combine(sDir, "scenery", "GP.bgl"))
        Assert.Equal(&H19920201, BitConverter.ToInt32(b, 0))      'BGL header
        Assert.Equal(2, BitConverter.ToInt32(b, &H14))             'model data and scenery object sections
        Assert.True(File.Exists(Path.Combine(sDir, "texture", "ASPHALT.bmp")))
        Assert.Contains("ASPHALT.bmp", File.ReadAllText(Path.Combine(sDir, "SYRITIA-GP_TexturesUsed.txt")))
        Assert.Contains(Compile("", "P35", Path.Combine(sDir, "nowhere"), PolyRecord("P1", False)), Function(s) s = "GP_ConfirmCompile False")
    End Sub

    <Fact>
    Public Sub Compile_FS9_TriangulatesConcavePolygonsOfEitherWinding()
        Assert.Contains("GP_ConfirmCompile True", Compile(GO, "FS9", OutDir, PolyRecord("P1", False), PolyRecord("P2", True)))
        Assert.True(File.Exists(Path.Combine(sDir, "scenery", "GP.bgl")))
        Dim asm As String() = File.ReadAllLines(Path.Combine(sDir, "SYRITIA-GP.asm"))
        Dim xz As List(Of Double()) = asm.Where(Function(s) s.StartsWith("VERTEX_DEF")).Select(Function(s) s.Substring(11).Split(","c).Select(Function(f) Double.Parse(f, Globalization.CultureInfo.InvariantCulture)).ToArray).ToList
        Assert.Equal(12, xz.Count)
        Dim nBase As Integer = 0, nTris As Integer = 0
        Dim xMax As Double = xz.Max(Function(v) v(0)), zMax As Double = xz.Max(Function(v) v(2))
        For Each s As String In asm
            If s.StartsWith("DRAW_TRI_BEGIN") Then nBase = Integer.Parse(s.Substring(15).Split(","c)(0))
            If Not s.StartsWith("DRAW_TRI ") Then Continue For
            Dim t As Double()() = s.Substring(9).Split(","c).Select(Function(i) xz(nBase + Integer.Parse(i))).ToArray
            ' Each triangle lies inside the L, outside its notch x > xMax / 2, z > zMax / 2...
            Dim cx As Double = (t(0)(0) + t(1)(0) + t(2)(0)) / 3, cz As Double = (t(0)(2) + t(1)(2) + t(2)(2)) / 3
            Assert.False(cx > xMax / 2 And cz > zMax / 2, s)
            ' ...and runs clockwise seen from above (x east, z north), whichever way the poly ran.
            Assert.True((t(1)(0) - t(0)(0)) * (t(2)(2) - t(0)(2)) - (t(1)(2) - t(0)(2)) * (t(2)(0) - t(0)(0)) < 0, s)
            nTris += 1
        Next
        Assert.Equal(8, nTris)                  'n - 2 for each
        ' A special compile with groups makes P2, in user group 1 with its own texture, a group of
        ' its own; each group's textures are copied, not only the last group's.
        File.WriteAllLines(Path.Combine(sDir, "SYRITIA-GP.ini"), {"Compile Special=True", "Group Size=1000"})
        Dim sGroup1 As String() = PolyRecord("P2", True)
        sGroup1(4) = "LINES"
        sGroup1(10) = "1"
        Assert.Contains("GP_ConfirmCompile True", Compile(GO, "FS9", OutDir, PolyRecord("P1", False), sGroup1))
        Assert.True(File.Exists(Path.Combine(sDir, "texture", "LINES.bmp")))
    End Sub

    <Fact>
    Public Sub Import_FS2004Asm_RaisesEachObjectThenConfirm()
        Dim lines As List(Of String) = Run("", "import", Path.Combine(sDir, "data", "L_shape.asm"))
        Dim d As String() = Data(lines, "GP_ImportedObject")
        Assert.Equal({"", "0", "24", "6"}, d.Take(4))
        Assert.Equal({"0", "ASPHALT"}, d.Skip(10).Take(2))
        ' INSTANCE_CALL turned the L a quarter clockwise about its reference: its 50 m north
        ' now lie south of it.
        Dim lat As Double() = d.Skip(4).Take(6).Select(Function(s) Double.Parse(s.Split("|"c)(0), Globalization.CultureInfo.InvariantCulture)).ToArray
        Assert.Equal(0.8 - 50 / 6367311.8, lat.Min, 7)
        Assert.True(lat.Max < 0.8 + 0.0000001)
        Assert.Equal("-1", d.Last)
        Assert.Equal("GP_ConfirmImport True", lines.Last)
    End Sub

    <Fact>
    Public Sub TextureEdit_SavesTextureAndLineDefinitions()
        Dim lines As List(Of String) = Run("SYRITIA-GP (Version 2.2.23) Texture Editor:cbTexture=LINES,cbStyle=Centre,tbStart=4,btnGo,btnCancel", "texture")
        Assert.Equal({"GP_TextureEdit_End"}, lines)
        Assert.Contains("Centre | LINES | U=4 | 2 | 8", File.ReadAllLines(Path.Combine(sDir, "Lines_Def.txt")))
        Assert.Contains(File.ReadAllLines(Path.Combine(sDir, "Texture_Def.txt")), Function(s) s.StartsWith("LINES|6.56") And s.EndsWith("F|False"))
    End Sub

    <Fact>
    Public Sub MaterialEdit_SavesMaterials()
        Assert.Equal({"GP_MaterialEdit_End"}, Run("SYRITIA-GP Material Editor:tbName=Grass,btnAdd,btnSave", "material"))
        Assert.Contains("Material=Grass|#FFFFFF", File.ReadAllLines(Path.Combine(sDir, "SYRITIA-GP.ini")))
    End Sub
End Class
