Imports System.IO

''' <summary>
''' The members of the shared file, geography and folder utilities (006_ImportSBX's Utilities.vb,
''' linked into this project) that this part uses and that file lacks. The project imports it
''' under the names the callers use: Geography, Files_Text and Files_General_IO.
''' </summary>
Partial Module Utilities

    <Serializable()>
    Friend Class LatLon
        Friend Lat As Double
        Friend Lon As Double
        Friend Sub New(ByVal lat_ As Double, ByVal lon_ As Double)
            Lat = lat_ : Lon = lon_
        End Sub
    End Class

    ''' <summary>
    ''' Value of the first "key=value" line for sKey (case ignored), or "".
    ''' </summary>
    Friend Function GetIniVar(ByVal sKey As String, ByVal listFile As List(Of String)) As String
        For Each s As String In listFile
            Dim i As Integer = s.IndexOf("=")
            If i > 0 AndAlso s.Substring(0, i).Trim.Equals(sKey, StringComparison.OrdinalIgnoreCase) Then Return s.Substring(i + 1).Trim
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Replaces the "key=value" line for sKey, or adds it at the end.
    ''' </summary>
    Friend Sub UpdateIniFile(ByVal sKey As String, ByVal sValue As String, ByRef listFile As List(Of String))
        For i As Integer = 0 To listFile.Count - 1
            Dim j As Integer = listFile(i).IndexOf("=")
            If j > 0 AndAlso listFile(i).Substring(0, j).Trim.Equals(sKey, StringComparison.OrdinalIgnoreCase) Then
                listFile(i) = sKey & "=" & sValue
                Return
            End If
        Next
        listFile.Add(sKey & "=" & sValue)
    End Sub

    Friend Function CreateFolder(ByVal sFolder As String, ByVal bMsg As Boolean) As Boolean
        Try
            Directory.CreateDirectory(sFolder)
            Return True
        Catch ex As Exception
            If bMsg Then ExMessage("Unable to create folder", sFolder, ex.Message, True)
            Return False
        End Try
    End Function

    Friend Function DeleteFolder(ByVal sFolder As String, ByVal bRecycle As Boolean, ByVal bMsg As Boolean) As Boolean
        Try
            If FolderExists(sFolder, False) Then Directory.Delete(sFolder, True)
            Return True
        Catch ex As Exception
            If bMsg Then ExMessage("Unable to delete folder", sFolder, ex.Message, True)
            Return False
        End Try
    End Function

End Module
