' Turns the sections held in fileSBX into sbxItem objects appended to listSBX. Each pass of the
' outer loop steps past one "[" header, finds the next header, and reads the lines in between. The
' Type line sets the item's Type, Layer, Subtype and Modifier, and Lat/Lon/Alt/Wid lines build its
' points. A section whose Type stays empty is not added. fileSBX must start at a section header,
' as Import_SBX leaves it.
Option Strict On
Option Explicit On

Imports System.Runtime.Serialization.Formatters.Binary

Module Import_FS9
    '
    Friend Sub Import()
        Dim n As Integer = 0
        Dim i As Integer
        Dim x As Integer
        Dim b As UInt64
        Dim y As Integer
        Dim line As String
        Dim tmp As sbxItem

        While n < fileSBX.Count
            ' Each section ends with n on the next header's index, so this step moves past that
            ' header.
            n += 1
            ' i becomes the next header's index, or fileSBX.Count when the last section runs to
            ' the end of the file.
            For i = n To fileSBX.Count - 1
                If (fileSBX.Item(i).StartsWith("[")) Then Exit For
            Next i
            '
            tmp = New sbxItem
            While (n < i)
                line = fileSBX.Item(n)
                '
                If (line.StartsWith("Name=")) Then
                    tmp.Name = line.Substring(5)
                ElseIf (line.StartsWith("Type=")) Then
                    line = line.Substring(5)
                    If line.StartsWith("VTP") Then
                        tmp.Type = "VTP"
                        ' Drops "VTP" and the two characters after it: "VTP//12//34//" becomes
                        ' "12//34//", which gives Layer "12" and then "34" once the separator and
                        ' the last two characters are cut.
                        line = line.Substring(5)
                        x = line.IndexOf("/")
                        tmp.Layer = line.Substring(0, x)
                        line = line.Substring(x + 2, line.Length - x - 4)
                        If IsNumeric(line) Then
                            tmp.Subtype = line
                        Else
                            x = line.LastIndexOf("""")
                            tmp.Subtype = line.Substring(1, x - 1)
                            tmp.Modifier = line.Substring(x + 1).Trim
                        End If
                        '
                    ElseIf (line.StartsWith("LWM")) Then
                        tmp.Type = "LWM"
                        line = line.Substring(5)
                        x = line.IndexOf("//")
                        tmp.Subtype = line.Substring(0, x)
                        line = line.Substring(x + 2)
                        ' Each remaining piece must end in "//": "A//B//" gives Modifier "A B ".
                        While (line.Length > 2)
                            x = line.IndexOf("//")
                            tmp.Modifier &= line.Substring(0, x) & " "
                            line = line.Substring(x + 2)
                        End While
                        '
                    ElseIf (line.StartsWith("Other")) Then
                        tmp.Type = "EXC"
                        line = line.Substring(line.IndexOf("//"))
                        line = line.Substring(0, line.Length - 2)
                        b = 0
                        ' Fields are read from the last one back, each masked to 25 bits and
                        ' shifted in, so the first field lands in the lowest bits: "//1//2" gives
                        ' (2 << 25) + 1 = 67108865. A field that TryParse rejects counts as 0, and
                        ' bits shifted past 64 are lost.
                        While line <> ""
                            x = line.LastIndexOf("//")
                            Integer.TryParse(line.Substring(x + 2), y)
                            b = (b << 25) + CType(((y) And &H1FFFFFF), UInt32)
                            line = line.Substring(0, x)
                        End While
                        tmp.Subtype = b.ToString
                        '
                    Else
                        ' With n = i - 1, the n += 1 below ends the inner loop and skips the rest
                        ' of the section; Type stays empty, so the item is not added.
                        n = i - 1  'skip line
                    End If
                    '  
                Else
                    x = line.IndexOf("=") + 1
                    If (line.StartsWith("Lat")) Then
                        ' A Lat line opens a new point, and Lon, Alt and Wid fill the latest one,
                        ' so each point must start with Lat.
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
