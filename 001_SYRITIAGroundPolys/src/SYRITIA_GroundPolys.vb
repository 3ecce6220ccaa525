' Unwraps string arrays from DataObject instances, passes them to editor, compile and import
' routines, and reports each outcome through events instead of return values. Import turns each
' parsed GP into its own array, raises it, then raises one final confirmation.
Imports System.Windows.Forms

Public Class SYRITIA_GroundPolys

    Public Event GP_ConfirmEdit(ByVal fConfirm As Integer, ByVal SaveData As DataObject)
    Public Event GP_ConfirmCompile(ByVal bConfirm As Boolean)
    Public Event GP_ImportedObject(ByVal ImportedObject As DataObject)
    Public Event GP_ConfirmImport(ByVal bConfirm As Boolean)
    Public Event GP_TextureEdit_End()
    Public Event GP_MaterialEdit_End()

    Public Sub GP_Create(ByVal data_ As DataObject)
        Dim fConfirm As Integer = -1
        Try

            ' The array's runtime type name is the DataObject format key used to get the string
            ' array back out.
            data = CType(data_.GetData(data.GetType.ToString), String())
            fConfirm = GPEditor.Open(data)

        Catch ex As Exception

            Files_General_IO.ExMessage("SYRITIA_GP encountered an unexpected condition", "", ex.Message, True)

        Finally

            ' Finally raises the event even after an exception, with fConfirm still -1; only a
            ' positive result returns the whole array, otherwise just its first element.
            If fConfirm > 0 Then
                RaiseEvent GP_ConfirmEdit(1, New DataObject(data))
            Else
                RaiseEvent GP_ConfirmEdit(fConfirm, New DataObject(data(0)))
            End If


        End Try

    End Sub

    Public Sub GP_Compile(ByVal data_ As DataObject)


        data = CType(data_.GetData(data.GetType.ToString), String())
        RaiseEvent GP_ConfirmCompile(Generate_BGL.Open(data))

    End Sub


    Public Sub GP_Import(ByVal data_ As DataObject)


        Dim GP_List As New List(Of GP)
        ' Starting with an empty array lets data.GetType supply "System.String[]" as the format
        ' key.
        Dim data As String() = New String() {}
        Dim data_temp As String()
        Dim data_strings As New List(Of String)


        data = CType(data_.GetData(data.GetType.ToString), String())
        GP_List = Import.ImportFile(data)


        Dim UB_temp, j As Integer
        For Each GP_item As GP In GP_List

            ' Each item becomes three header fields (blank, line width, layer), a point count,
            ' then one "lat|lon" entry per point; polygons give only Poly(0)'s vertices.
            data_temp = GP_item.toStringArray
            data_strings.Clear()
            data_strings.Add("")
            data_strings.Add(GP_item.LineWidth_M.ToString)
            data_strings.Add(GP_item.Layer.ToString)

            Do While data_strings.Count < 3
                data_strings.Add("")
            Loop

            If GP_item.Type = GP_type.Line Then

                UB_temp = GP_item.LinePosn.Count
                data_strings.Add(UB_temp.ToString)
                For j = 0 To UB_temp - 1
                    data_strings.Add(GP_item.LinePosn(j).Lat.ToString & "|" & GP_item.LinePosn(j).Lon.ToString)
                Next

            Else

                UB_temp = GP_item.Poly(0).Vertex.Count
                data_strings.Add(UB_temp.ToString)
                For j = 0 To UB_temp - 1
                    data_strings.Add((GP_item.Poly(0).Vertex(j).Lat).ToString & "|" & GP_item.Poly(0).Vertex(j).Lon.ToString)
                Next

            End If

            'data_temp data address needs two greater to account for LixWidth and Layer data.
            ReDim data(data_strings.Count + data_temp.GetUpperBound(0) - 3)

            'populate data with first part of original data from file
            For j = 0 To data_strings.Count - 1
                data(j) = data_strings.Item(j)
            Next

            ' With n points the header holds n+4 entries and UB_temp+1+j starts at n+4, so
            ' data_temp(3) onward follows directly; 2 points and a data_temp upper bound of 10
            ' fill indices 6 to 13.
            UB_temp += 1
            'populate data with appendix data from original data from file
            For j = 3 To data_temp.GetUpperBound(0)
                data(UB_temp + j) = data_temp(j)
            Next

            'append complete marker
            data(data.GetUpperBound(0)) = "-1"  'method needed to monitor the editing process
            ' The last slot, which took data_temp's last element, now holds the "-1" marker.
            RaiseEvent GP_ImportedObject(New DataObject(data))

        Next

        ' Import is confirmed only when the file yielded at least one item.
        Dim bImported As Boolean = (GP_List.Count > 0)
        GP_List.Clear()
        data = New String() {}

        RaiseEvent GP_ConfirmImport(bImported)

    End Sub

    Public Sub GP_TextureEdit()
        TextureEditor.Open()
        RaiseEvent GP_TextureEdit_End()
    End Sub

    Public Sub GP_MaterialEdit()
        MaterialEditor.Open()
        RaiseEvent GP_MaterialEdit_End()
    End Sub

End Class
