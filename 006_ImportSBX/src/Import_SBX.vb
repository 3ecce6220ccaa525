' Reads the .sbx file named in a DataObject, strips its [Main] section, and picks the parser: a
' NoOfLWCIs key selects Import_FSX, otherwise Import_FS9 is used. Each parsed item is raised as
' SBX_ImportedObject, carrying a String array laid out by the SBX_ index constants in Common.
' SBX_ConfirmImport then reports whether any item was found, and the shared list is cleared
' afterwards.
Imports System.Windows.Forms

Public Class Import_SBX
    '
    Public Event SBX_ImportedObject(ByVal ImportedObject As DataObject)
    Public Event SBX_ConfirmImport(ByVal bConfirm As Boolean)

    Public Sub SBX_Import(ByVal data_ As DataObject)
        Dim Bd As Boolean = False
        Dim tmp(-1) As String
        Dim DelIndx As Integer
        Dim n As Integer
        Dim sFile As String = ""
        Dim ImportData As New List(Of String)

        ' The format name is the array type's own name, "System.String[]", and element 0 holds the
        ' file path.
        tmp = data_.GetData(tmp.GetType.ToString)
        sFile = tmp(0)
        ' Cleared first so the file's lines replace those of any earlier import.
        Common.fileSBX.Clear()
        '
        If ReadTextFile_List(sFile, Common.fileSBX) > 0 Then
            '
            If Common.fileSBX(0).Equals("[Main]") Then
                Common.fileSBX.RemoveAt(0)
                ' Removes the header and every [Main] key, so fileSBX starts at the first object
                ' section, as both parsers expect.
                While Common.fileSBX.Count > 0 AndAlso Not (Common.fileSBX(0).StartsWith("["))
                    If Common.fileSBX(0).StartsWith("NoOfLWCIs=", StringComparison.OrdinalIgnoreCase) Then Bd = True
                    Common.fileSBX.RemoveAt(0)
                End While
                If Bd Then Import_FSX.Import() Else Import_FS9.Import()
                '
                If Common.listSBX.Count > 0 Then
                    Dim ItemNp As Integer
                    For Each prj As Common.sbxItem In Common.listSBX
                        DelIndx = ImportData.Count
                        ImportData.Add(prj.Type)
                        If Bd Then
                            ImportData.Add(prj.Guid)
                        Else
                            ImportData.Add(prj.Layer)
                            ImportData.Add(prj.Subtype)
                            ImportData.Add(prj.Modifier)
                        End If
                        ItemNp = prj.Points.Count
                        ImportData.Add(ItemNp.ToString)
                        ' Slots 0 to 6 hold the fields at the SBX_ indices, and points follow from
                        ' 7: three points give ReDim tmp(9).
                        ReDim tmp(7 + ItemNp - 1)
                        '
                        tmp(5) = prj.Name
                        tmp(0) = prj.Type
                        tmp(1) = prj.Guid
                        tmp(2) = prj.Subtype
                        tmp(3) = prj.Modifier
                        tmp(4) = prj.Layer
                        tmp(6) = ItemNp.ToString
                        For n = 0 To ItemNp - 1
                            ImportData.Add(prj.Points(n).Lat.ToString & "|" & prj.Points(n).Lon.ToString & "|" & prj.Points(n).Alt.ToString & "|" & prj.Points(n).width.ToString)
                            tmp(7 + n) = ImportData.Item(ImportData.Count - 1)
                        Next
                        ' ReDim makes a fresh array for each item, so a DataObject raised earlier
                        ' keeps its own array.
                        RaiseEvent SBX_ImportedObject(New DataObject(tmp))
                        ImportData.Add("")
                    Next
                Else
                    MsgBox("No useable data to import")
                End If
            Else
                MsgBox("This does not appear to be a sBuilder .sbx file.")
            End If
            RaiseEvent SBX_ConfirmImport(Common.listSBX.Count > 0)
            ' Cleared so the next call starts with an empty listSBX.
            Common.listSBX.Clear()
            ReDim tmp(-1)
        End If
    End Sub
End Class
