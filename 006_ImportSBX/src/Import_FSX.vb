' Walks the sections the same way as Import_FS9, for files whose [Main] holds NoOfLWCIs. The Type
' value is kept as written, a Guid line is stored, and Lat/Lon/Alt/Wid lines build the points. A
' section with no Type line is not added to listSBX.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary

Module Import_FSX
    '
    Friend Sub Import()
        Dim n As Integer = 0
        Dim m As Integer
        Dim x As Integer
        Dim line As String
        Dim tmp As sbxItem
        While n < fileSBX.Count
            ' Steps past the header that ended the previous section; m then stops on the next
            ' header or on fileSBX.Count.
            n += 1
            For m = n To fileSBX.Count - 1
                If (fileSBX.Item(m).StartsWith("[")) Then Exit For
            Next m
            '
            tmp = New sbxItem
            While (n < m)
                line = fileSBX.Item(n)
                '
                If (line.StartsWith("Name=")) Then
                    tmp.Name = line.Substring(5)
                ElseIf (line.StartsWith("Type=")) Then
                    tmp.Type = line.Substring(5)
                    '
                    '
                ElseIf (line.StartsWith("Guid")) Then
                    ' Substring(5) takes the key as written "Guid=".
                    tmp.Guid = line.Substring(5)
                    '
                Else
                    x = line.IndexOf("=") + 1
                    If (line.StartsWith("Lat")) Then
                        ' Lat starts a new point, and the Lon, Alt and Wid lines after it fill
                        ' that point.
                        tmp.Points.Add(New sbxPoint)
                        tmp.Points.Item(tmp.Points.Count - 1).Lat = line.Substring(x).Trim
                    ElseIf (line.StartsWith("Lon")) Then
                        tmp.Points.Item(tmp.Points.Count - 1).Lon = line.Substring(x).Trim
                    ElseIf (line.StartsWith("Alt")) Then
                        tmp.Points.Item(tmp.Points.Count - 1).Alt = line.Substring(x).Trim
                    ElseIf (line.StartsWith("Wid")) Then
                        tmp.Points.Item(tmp.Points.Count - 1).width = line.Substring(x).Trim
                    End If
                End If
                n += 1
            End While
            '
            If tmp.Type <> "" Then listSBX.Add(tmp)
        End While
    End Sub
    '
End Module
