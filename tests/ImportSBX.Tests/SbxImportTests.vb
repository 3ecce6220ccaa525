Imports System.IO
Imports Xunit

Public Class SbxImportTests

    Private ReadOnly objects As New List(Of String())
    Private confirmed As Boolean?

    ' Imports a file the way a caller hands it: a DataObject holding a String() with the path.
    Private Sub Import(lines As String())
        Dim path As String = IO.Path.GetTempFileName()
        File.WriteAllLines(path, lines)
        Dim importer As New Import_SBX.Import_SBX()
        AddHandler importer.SBX_ImportedObject, Sub(data As DataObject) objects.Add(CType(data.GetData(GetType(String()).ToString()), String()))
        AddHandler importer.SBX_ConfirmImport, Sub(ok As Boolean) confirmed = ok
        Try
            importer.SBX_Import(New DataObject(New String() {path}))
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub ImportsAnFs9File()
        Import({"[Main]", "Version=1", "[Item1]", "Name=Road A", "Type=VTP//7//""Road"" 5//",
                "Lat=47.5", "Lon=-122.3", "Alt=0", "Wid=10", "Lat=47.6", "Lon=-122.4", "Alt=0", "Wid=12",
                "[Item2]", "Name=Shore", "Type=LWM//2//4//9//", "Lat=47.7", "Lon=-122.5",
                "[Item9]", "Name=Unknown", "Type=Bridge//1//", "Lat=47.9", "Lon=-122.7",
                "[Item3]", "Name=Exclude", "Type=Other//1//2//", "Lat=47.8", "Lon=-122.6"})
        Assert.True(confirmed)
        Assert.Equal(3, objects.Count)
        Assert.Equal({"VTP", "", "Road", "5", "7", "Road A", "2", "47.5|-122.3|0|10", "47.6|-122.4|0|12"}, objects(0))
        Assert.Equal("LWM", objects(1)(0))
        Assert.Equal("2", objects(1)(2))
        Assert.Equal("4 9 ", objects(1)(3))
        ' Other fields are packed 25 bits each, the leftmost in the lowest bits.
        Assert.Equal({"EXC", "", "67108865"}, objects(2).Take(3).ToArray())
        ' The section of unknown type is left out, and the next one is read from its first line.
        Assert.Equal("Exclude", objects(2)(5))
    End Sub

    <Fact>
    Public Sub ImportsAnFsxFile()
        Import({"[Main]", "NoOfLWCIs=1", "[LWCI0]", "Name=Forest",
                "Type=Vegetation", "Guid={1A2B3C4D-0000-1111-2222-333344445555}",
                "Lat=47.1", "Lon=8.2", "Alt=400", "Wid=0", "Lat=47.2", "Lon=8.3", "Alt=400", "Wid=0", "Lat=47.3", "Lon=8.1", "Alt=400", "Wid=0"})
        Assert.True(confirmed)
        Dim item As String() = Assert.Single(objects)
        Assert.Equal("Vegetation", item(0))
        Assert.Equal("{1A2B3C4D-0000-1111-2222-333344445555}", item(1))
        Assert.Equal("3", item(6))
        Assert.Equal(10, item.Length)
        Assert.Equal("47.3|8.1|400|0", item(9))
    End Sub

    <Theory>
    <InlineData("[Other];Name=x;Type=VTP//1//2//;Lat=1;Lon=2")>
    <InlineData("[Main];Version=1")>
    Public Sub RejectsAFileThatDoesNotStartWithMainOrHoldsNoObjects(sLines As String)
        ' The import tells the user in a message box; close it as the user would.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each form As Form In Application.OpenForms
                                        form.Close()
                                        Exit For
                                    Next
                                End Sub
        closer.Start()
        Import(sLines.Split(";"c))
        closer.Stop()
        Assert.False(confirmed)
        Assert.Empty(objects)
    End Sub
End Class
