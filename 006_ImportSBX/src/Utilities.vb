Imports System.Text
Imports System.IO
Imports Microsoft.VisualBasic.FileIO
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Math
Module Utilities
#Region "FILE UTILITIES"

    ' #### Purpose: Returns last path element, ie
    ' #### Date   : 3/20/2014
    ' #### Ref    : 
    Friend Function GetLastPathElement(ByRef sPath As String) As String
        ' A path ending in a separator gives "".
        If sPath <> "" Then Return Path.GetFileName(sPath) Else Return ""
    End Function

    ' #### Purpose: Format an Exception message
    ' #### Date   : 4/16/2012
    ' #### Ref    : 
    Friend Function ExMessage(sUnable As String, sItem As String, sExMessage As String, bMsgBox As Boolean) As String
        Dim sError As String
        ' ("Unable to read", "a.txt", ...) gives Unable to read "a.txt". followed by a blank line
        ' and the exception text. An empty item adds nothing.
        If sItem <> "" Then sItem = " """ & sItem & """."
        sError = sUnable & sItem & vbCrLf & vbCrLf & "(ExMessage: " & sExMessage & ")"
        If bMsgBox Then MsgBox(sError, MsgBoxStyle.Critical)
        Return sError
    End Function

    ' #### Purpose: Reads the contents of a text file
    ' #### Date   : 6/8/2013  Support Unicode files
    ' #### Ref    : 9/3/2012
    Friend Function ReadTextFile(sPath As String, ByRef sFile As String) As Integer
        ' Returns 1 on success and 0 when the path is empty or the file is missing, leaving sFile
        ' untouched. Returns -1 after showing a message box on error.
        If FileExists(sPath, False) Then
            Try
                sFile = My.Computer.FileSystem.ReadAllText(sPath, Encoding.Default)
                Return 1
            Catch ex As Exception
                ExMessage("Unable to read", sPath, ex.Message, True)
                Return -1
            End Try
        Else
            Return 0
        End If
    End Function

    ' #### Purpose: Reads the contents of a text file Line by line into an array
    ' #### Date   : 6/8/2013  Support Unicode files
    ' #### Ref    : 
    Friend Function ReadTextFile_Line(sPath As String, ByRef sFile() As String) As Integer
        If FileExists(sPath, False) Then
            Try
                ' Splits on CRLF only. A file with bare LF endings comes back as one element, and
                ' a trailing CRLF adds an empty last element.
                sFile = Split(My.Computer.FileSystem.ReadAllText(sPath, Encoding.Default), vbCrLf, , CompareMethod.Binary)
                Return 1
            Catch ex As Exception
                ExMessage("Unable to read", sPath, ex.Message, True)
                Return -1
            End Try
        Else
            Return 0
        End If
    End Function

    ' #### Purpose: Reads a file line by line into a string list
    ' #### Date   : 8/21/2014
    ' #### Ref    : 
    Friend Function ReadTextFile_List(sPath As String, ByRef listFile As List(Of String)) As Integer
        Dim objStreamRead As StreamReader = Nothing
        If FileExists(sPath, False) Then
            Try
                objStreamRead = My.Computer.FileSystem.OpenTextFileReader(sPath, Encoding.Default)
                Do Until objStreamRead.EndOfStream
                    ' Lines are trimmed and appended. listFile is not cleared and must not be
                    ' Nothing.
                    listFile.Add(objStreamRead.ReadLine().Trim())
                Loop
                Return 1
            Catch ex As Exception
                ExMessage("Unable to read", sPath, ex.Message, True)
                Return -1
            Finally
                If objStreamRead IsNot Nothing Then
                    objStreamRead.Close()
                    objStreamRead.Dispose()
                End If
            End Try
        Else
            Return 0
        End If
    End Function

    ' #### Purpose: Examines the Preamble of a file for UTF16 indicators
    ' #### Date   : 6/8/2013
    ' #### Ref    : 
    Private Function GetEncoding(sPath As String) As Encoding
        ' Files shorter than 4 bytes, missing files and read errors give Encoding.Default. A UTF-8
        ' byte-order mark gives Encoding.UTF8, any of the other listed marks Encoding.Unicode, so
        ' writers that take the encoding from here save such files as UTF-16 little-endian.
        Dim stream As FileStream = Nothing
        Dim buffer(3) As Byte   ' # Buffer for the encoding detection.
        Dim DetectedEncoding As Encoding = Encoding.Default
        If FileExists(sPath, False) Then
            Try
                stream = New FileStream(sPath, FileMode.Open, FileAccess.Read, FileShare.Read)
                If stream.CanSeek AndAlso stream.Read(buffer, 0, 4) = 4 Then
                    'EF BB BF = UTF-8
                    'FF FE = UTF-16, little endian
                    'FE FF = UTF-16, big endian
                    '00 00 FE FF = UTF-32, big-endian 
                    If buffer(0) = &HEF AndAlso buffer(1) = &HBB AndAlso buffer(2) = &HBF Then
                        DetectedEncoding = System.Text.Encoding.UTF8
                    ElseIf (buffer(0) = &HFF AndAlso buffer(1) = &HFE) OrElse
                       (buffer(0) = &HFE AndAlso buffer(1) = &HFF) OrElse
                       (buffer(0) = 0 AndAlso buffer(1) = 0 AndAlso buffer(2) = &HFE AndAlso buffer(3) = &HFF) Then
                        DetectedEncoding = System.Text.Encoding.Unicode
                    End If
                End If
            Catch ex As Exception
            Finally
                If stream IsNot Nothing Then
                    stream.Close()
                End If
            End Try
        End If
        Return DetectedEncoding
    End Function

    ' #### Purpose: Writes text to a file
    ' #### Date   : 6/8/2013  Support Unicode files
    ' #### Ref    : 
    Friend Function WriteTextFile(sPath As String, ByRef sFile As String) As Boolean
        Return WriteTextFile(sPath, sFile, False, -1, Nothing)
    End Function
    Friend Function WriteTextFile(sPath As String, ByRef sFile As String, ByRef bAppend As Boolean) As Boolean
        Return WriteTextFile(sPath, sFile, bAppend, -1, Nothing)
    End Function
    Friend Function WriteTextFile(sPath As String, ByRef sFile As String, ByRef bAppend As Boolean, fBackup As Integer) As Boolean
        Return WriteTextFile(sPath, sFile, bAppend, fBackup, Nothing)
    End Function
    Friend Function WriteTextFile(sPath As String, ByRef sFile As String, ByRef bAppend As Boolean, fBackup As Integer, enc As System.Text.Encoding) As Boolean
        ' fBackup 0 skips the backup and above 0 copies the file to .bak first. Below 0, the
        ' overloads' default, BackupFile gets False, returns 0 and copies nothing. A failed backup
        ' (-1) means nothing is written.
        If fBackup = 0 OrElse BackupFile(sPath, fBackup > 0) >= 0 Then
            Try
                ' The encoding is read from the existing file before it is overwritten, so the
                ' order matters. A new file gets Encoding.Default.
                If enc Is Nothing Then enc = GetEncoding(sPath)
                My.Computer.FileSystem.WriteAllText(sPath, sFile, bAppend, enc)
                Return True
            Catch ex As Exception
                ExMessage("Unable to write", sPath, ex.Message, True)
            End Try
        End If
        Return False
    End Function

    ' #### Purpose: Writes a file line by line from a string list
    ' #### Date   : 8/21/2014
    ' #### Ref    : 
    Friend Function WriteTextFile_List(sPath As String, ByRef listFile As List(Of String)) As Boolean
        Return WriteTextFile_List(sPath, listFile, False, -1, Nothing)
    End Function
    Friend Function WriteTextFile_List(sPath As String, ByRef listFile As List(Of String), ByRef bAppend As Boolean) As Boolean
        Return WriteTextFile_List(sPath, listFile, bAppend, -1, Nothing)
    End Function
    Friend Function WriteTextFile_List(sPath As String, ByRef listFile As List(Of String), ByRef bAppend As Boolean, fBackup As Integer) As Boolean
        Return WriteTextFile_List(sPath, listFile, bAppend, fBackup, Nothing)
    End Function
    Friend Function WriteTextFile_List(sPath As String, ByRef listFile As List(Of String), ByRef bAppend As Boolean, fBackup As Integer, enc As System.Text.Encoding) As Boolean
        Dim objStreamWrite As StreamWriter = Nothing
        WriteTextFile_List = False
        ' Same backup rule as WriteTextFile. The function value stays False after a backup or
        ' write failure.
        If fBackup = 0 OrElse BackupFile(sPath, fBackup > 0) >= 0 Then
            Try
                If enc Is Nothing Then enc = GetEncoding(sPath)
                objStreamWrite = My.Computer.FileSystem.OpenTextFileWriter(sPath, bAppend, enc)
                For Each sLine As String In listFile
                    ' WriteLine ends every line with a newline, the last one included.
                    objStreamWrite.WriteLine(sLine)
                Next sLine
                Return True
            Catch ex As Exception
                ExMessage("Unable to write", sPath, ex.Message, True)
            Finally
                If objStreamWrite IsNot Nothing Then
                    objStreamWrite.Close()
                    objStreamWrite.Dispose()
                End If
            End Try
        End If
    End Function

    ' #### Purpose: Check whether the specified file exists
    ' #### Date   : 4/4/2014
    ' #### Ref    : MP\Tools\frmDiff_Settings.vb
    Friend Function FileExists(ByRef sPath As String) As Boolean
        Return FileExists(sPath, False)
    End Function
    Friend Function FileExists(ByRef sPath As String, bMsg As Boolean) As Boolean
        ' An empty path returns False with no message.
        FileExists = False
        If sPath <> "" Then
            Try
                If My.Computer.FileSystem.FileExists(sPath) Then
                    Return True
                Else
                    If bMsg Then MsgBox("Can't find file """ & sPath & """")
                End If
            Catch ex As Exception
                If bMsg Then ExMessage("Unable to access file", sPath, ex.Message, True)
            End Try
        End If
    End Function

    ' #### Purpose: Check whether the specified folder exists
    ' #### Date   : 6/30/2012
    ' #### Ref    : http://www.codeproject.com/Tips/440774/How-to-verify-if-any-file-folder-exists-in-HDD
    Friend Function FolderExists(ByRef sFolder As String) As Boolean
        Return FolderExists(sFolder, False)
    End Function
    Friend Function FolderExists(ByRef sFolder As String, bMsg As Boolean) As Boolean
        FolderExists = False
        If sFolder <> "" Then
            Try
                If My.Computer.FileSystem.DirectoryExists(sFolder) Then
                    Return True
                Else
                    If bMsg Then MsgBox("Can't find folder """ & sFolder & """")
                End If
            Catch ex As Exception
                If bMsg Then ExMessage("Unable to access folder", sFolder, ex.Message, True)
            End Try
        End If
    End Function

    ' #### Purpose: Backup up and overwrite file
    ' #### Date   : 4/4/2014
    ' #### Ref    : 
    Friend Function CopyFile(sFile_Source As String, sFile_Dest As String) As Integer
        Return CopyFile(sFile_Source, sFile_Dest, False)
    End Function
    Friend Function CopyFile(sFile_Source As String, sFile_Dest As String, bMsg As Boolean) As Integer
        Try
            If FileExists(sFile_Source, False) Then
                ' An existing destination is overwritten. Returns 1 when copied, 0 when the source
                ' is missing and -1 on error.
                My.Computer.FileSystem.CopyFile(sFile_Source, sFile_Dest, True)
                Return 1
            Else
                If bMsg Then
                    MsgBox("File """ & sFile_Source & """ not found.")
                    Return 0
                Else
                    Return 0
                End If
            End If
        Catch ex As Exception
            ExMessage("Unable to copy files", sFile_Source, ex.Message, True)
            Return -1
        End Try
    End Function

    ' #### Purpose: Create Backup File
    ' #### Date   : 3/26/2014
    ' #### Ref    : 
    Friend Function BackupFile(ByRef sPath As String) As Integer
        BackupFile(sPath, False)
    End Function
    Friend Function BackupFile(ByRef sPath As String, bAlwaysBackup As Boolean) As Integer
        Try
            If bAlwaysBackup AndAlso FileExists(sPath, False) Then
                ' The backup is the full name plus ".bak" ("a.txt" becomes "a.txt.bak") and
                ' overwrites the previous one. Returns 1 when copied, 0 when not requested or the
                ' file is missing, and -1 on error.
                Dim sBackupFile As String = sPath & ".bak"
                My.Computer.FileSystem.CopyFile(sPath, sBackupFile, True)
                Return 1
            Else
                Return 0
            End If
        Catch ex As Exception
            ExMessage("Unable to write", sPath, ex.Message, True)
            Return -1
        End Try
    End Function
    Friend Function DeleteFile(ByRef sPath As String, bRecycle As Boolean) As Integer
        Try
            If FileExists(sPath, False) Then
                If bRecycle Then
                    ' Only error dialogs are shown. Without bRecycle the file is deleted
                    ' permanently.
                    My.Computer.FileSystem.DeleteFile(sPath, UIOption.OnlyErrorDialogs, RecycleOption.SendToRecycleBin)
                Else
                    My.Computer.FileSystem.DeleteFile(sPath)
                End If
                Return 1
            Else
                Return 0
            End If
        Catch ex As Exception
            ExMessage("Unable to delete", sPath, ex.Message, True)
            Return -1
        End Try
    End Function
    Friend Function CopyFolder(ByRef sFolder_Source As String, sFolder_Dest As String, bMsg As Boolean) As Boolean
        CopyFolder = False
        Try
            If FolderExists(sFolder_Source, False) Then
                ' Overwrite True merges into an existing destination, replacing files of the same
                ' name.
                My.Computer.FileSystem.CopyDirectory(sFolder_Source, sFolder_Dest, True)
                Return True
            Else
                If bMsg Then MsgBox("Folder """ & sFolder_Source & """ not found.")
            End If
        Catch ex As Exception
            ExMessage("Unable to copy files", sFolder_Source, ex.Message, True)
        End Try
    End Function
#End Region

#Region "POSITION UTILITIES"
    ''' <summary>
    ''' All angles are radians, and nDistance is the central angle in radians. nHeading lies in
    ''' 0..2*PI clockwise from north. From (0,0) to (0,0.01) the distance is 0.01 and the heading
    ''' PI/2.
    ''' </summary>
    Public Sub GreatCircle(Lat_Orig As Double, Lon_Orig As Double, Lat_Dest As Double, Lon_Dest As Double, ByRef nDistance As Double, ByRef nHeading As Double, bHeading As Boolean)
        Dim Lon_Diff As Double
        Dim mPrime_cos_L1, mPrime_cos_L2 As Double
        Dim mPrime_sin_L1, mPrime_sin_L2 As Double
        Dim CosD As Double
        'Great Circle Course and Distance between two Earth coordinates
        'And: Theta is measured in radians clockwise from the
        '      meridian of origin (longitude 1)
        'Range Theta is within 0+ to 2*Pi radians  N=0 E=Pi/2 S=Pi W=(3/2)*Pi
        'This requires additonal calculation for courses from
        'the aviation / nav standard of N=360 / E=90 / S=180 / and W=270
        '
        ' calculate difference in longitude
        Lon_Diff = (Lon_Dest - Lon_Orig)
        ' calculate some intermediate values
        mPrime_sin_L1 = Sin(Lat_Orig)
        mPrime_sin_L2 = Sin(Lat_Dest)
        mPrime_cos_L1 = Cos(Lat_Orig)
        mPrime_cos_L2 = Cos(Lat_Dest)
        '
        ' calculate CosD
        CosD = (mPrime_sin_L1 * mPrime_sin_L2) + (mPrime_cos_L1 * mPrime_cos_L2 * Cos(-Lon_Diff))
        ' Rounding can push CosD slightly past ±1, where Acos returns NaN.
        If CosD > 1 Then CosD = 1 Else If CosD < -1 Then CosD = -1
        ' calculate the Distance in radians
        nDistance = Acos(CosD)
        ' Coincident points give a distance of 0 and a heading of 0. Otherwise nHeading is left
        ' unchanged when bHeading is False.
        If nDistance > 0 Then
            'Compute bearing if Heading is requested
            If bHeading Then
                'if Cos(L1) ~= 0 then set bearing to north
                If mPrime_cos_L1 < 0.00001 Then
                    ' At a pole the formula below would divide by Cos(L1) ≈ 0, so the heading is
                    ' fixed instead.
                    If Lat_Orig > 0 Then
                        'Starting from the North Pole, all directions go South
                        nHeading = PI
                    Else
                        'Starting from the South Pole, all directions go North
                        nHeading = 2.0 * PI
                    End If
                Else
                    ' calculate heading
                    CosD = (mPrime_sin_L2 - mPrime_sin_L1 * Cos(nDistance)) / (Sin(nDistance) * mPrime_cos_L1)
                    If CosD > 1 Then CosD = 1 Else If CosD < -1 Then CosD = -1
                    nHeading = Acos(CosD)
                    ' test if heading is clockwise or counter clockwise
                    If Sin(-Lon_Diff) >= 0 Then
                        ' A destination at or west of the origin's meridian mirrors the angle. For
                        ' due north this turns 0 into 2*PI.
                        nHeading = (2.0 * PI) - nHeading
                    End If
                End If
            End If
        Else
            ' same place
            nHeading = 0
        End If
    End Sub

    ''' <summary>
    ''' Takes radians and returns nautical miles, treating the area as flat with longitude scaled by
    ''' the cosine of the mean latitude. One degree of latitude (0.0174533 rad) gives 60.
    ''' </summary>
    Friend Function CoarseDistance(nLat1 As Double, nLon1 As Double, nLat2 As Double, nLon2 As Double) As Double
        ' Purpose: Computes the distance between two given points (in nautical miles)
        ' Output distance in Nautical Miles
        ' Converts difference between latitude into nautical miles
        Dim x As Double = (nLat2 - nLat1) * 60 * (180 / PI)
        ' Converts difference between longitude into nautical miles
        Dim y As Double = (nLon2 - nLon1) * 60 * (180 / PI) * Cos((nLat1 + nLat2) / 2)
        ' Calculates the distance between the given points (in nautical miles)
        Return Math.Sqrt(x * x + y * y)
    End Function

    ' #### Purpose: Calculate Theta relative to 0 which is N
    ' #### Date   : 03/10/2011
    ' #### Note   : ActionElse uses the angle measured in Degress with North=0 and East=90.
    ' #### Output : -180 to +180 degrees where N=0 E=90 S=+-180 W=-90
    ' #### Ref    : bdslCfgFunctions
    Friend Function GetTheta(x As Single, y As Single, xRef As Single, yRef As Single) As Double
        ' Get difference
        x -= xRef
        ' Screen y grows downward, so the difference is reversed to make up positive.
        y = yRef - y 'Intentionally swap yRef to reverse Y axis
        Dim D As Double, Theta As Double
        ' The same point gives D = 0 and a NaN result. Results are radians clockwise from up:
        ' right is PI/2, down is PI and down-left is 5*PI/4.
        D = Math.Sqrt(x * x + y * y)
        Theta = Math.Asin(x / D)
        ' Convert to azimuth
        If Theta > Math.PI Then Theta -= 2 * Math.PI
        ' Bottom Half
        If y < 0 Then Theta = Math.PI - Theta
        Return Theta
    End Function

    ' #### Purpose: Calculates the theta of two given coordinates (Used to retrieve the degree between two given points)
    ' #### Date   : 03/10/2011
    ' #### Ref    : bdslCfgFunctions
    Friend Function CalcTheta(x As Single, y As Single, xRef As Single, yRef As Single) As Double
        Dim XDelta As Single
        Dim YDelta As Single
        Dim HypoDistance As Double
        Dim Theta As Double
        ' Obtains Difference
        XDelta = x - xRef
        YDelta = y - yRef
        ' Calculates HypoteniusDistance
        HypoDistance = Sqrt(XDelta * XDelta + YDelta * YDelta)
        ' Calculates Theta
        Theta = Math.Acos(XDelta / HypoDistance)
        ' Gives radians from the +x axis, taking the sign of YDelta, in -PI..PI. Coincident points
        ' give NaN.
        If Math.Asin(YDelta / HypoDistance) < 0 Then Theta = -Theta
        Return Theta
    End Function

    ''' <summary>
    ''' Expects a one-character hemisphere, degrees, "*" and then minutes, as RadiansToDDMMmm
    ''' writes. Val stops at "*", so "N45* 30.0'" gives 45 + 30/60 = 45.5 degrees = 0.794125 rad.
    ''' Nothing, or text shorter than 3 characters, gives 0.
    ''' </summary>
    Friend Function DDMMmmToRadians(sPos As String) As Double
        Dim DecPos As Integer
        ' Convert positions format from DDMM.mmmm to radians
        DDMMmmToRadians = 0
        If Not sPos Is Nothing Then
            sPos = sPos.Trim()
            If sPos.Length >= 3 Then
                DDMMmmToRadians = Val(sPos.Substring(1))
                ' check decpos
                DecPos = sPos.IndexOf("*")
                If DecPos >= 0 Then
                    ' The added space keeps Substring in range when "*" is the last character.
                    DDMMmmToRadians += Val((sPos & " ").Substring(DecPos + 1)) / 60
                End If
                If sPos(0) = "S" Or sPos(0) = "W" Then
                    DDMMmmToRadians = -DDMMmmToRadians
                End If
            End If
        End If
        Return DDMMmmToRadians * (PI / 180)
    End Function

    Friend Function RadiansToDDMMmm(nPos As Double, bLat As Boolean) As String
        Dim sSign As String
        Dim nInt As Double
        If bLat Then
            If nPos < 0 Then sSign = "S" Else sSign = "N"
        Else
            If nPos < 0 Then sSign = "W" Else sSign = "E"
        End If
        nPos = Math.Abs(nPos * (180 / PI))
        nInt = Int(nPos)
        ' Degrees are padded to at least two digits. 45.5 degrees south gives "S45* 30.00000'".
        Return sSign & Format(nInt, "#00") & "* " & Format((nPos - nInt) * 60, "00.00000") & "'"
    End Function

    ' #### Purpose: Checks if format is DDDMM.MM format and converts it if not
    ' #### Date   : 4/8/2010
    ' #### Ref    : Basic Flight Phase 1, Orig in frmCNFM.vb 6/2021
    Friend Function PosToTToolsFormat(sPos As String) As String
        ' Input  sPos   a position in either TT format DDDMM.mmm
        '               or Garmin DDD.MMM        (no star)
        ' Output sPos   always in TT format
        If sPos.IndexOf("*") = -1 Then
            ' Text without "*" gets "*" in place of its first space and a closing "'", so "N45
            ' 30.5" becomes "N45*30.5 '". Commas become points in every case. sPos must not be
            ' Nothing.
            Dim iLen As Integer = (sPos & " ").IndexOf(" ")
            sPos = (sPos).Substring(0, iLen) & "*" & (sPos & " ").Substring(iLen + 1) & "'"
        End If
        Return sPos.Replace(",", ".")
    End Function

    ' #### Purpose: Converts a DDD.mmmmmm Position to DDD* mm.mmm'
    ' #### Date   : 4/9/2010
    ' #### Ref    : 
    Friend Function FormatPos(nPos As Double, nFormat As Integer) As String
        Dim fPos As Double
        Dim sPos As String = ""
        ' nFormat determines the output format
        '  0 is DDD.mmmmmm
        '  1 is DDD* mm.mmm
        '  2 is DDD* mm" ss.s'
        If nFormat = 0 Then Return Format(nPos, "0.00000000")
        If nPos < 0 Then
            nPos = -nPos
            sPos = "-"
        End If
        sPos &= Math.Floor(nPos).ToString()   ' degrees
        fPos = (nPos - Math.Floor(nPos)) * 60 ' remainder
        If nFormat = 1 Then
            Return sPos & " " & Format(fPos, "00.000000")
        Else
            Return sPos & " " & Format(Math.Floor(fPos), "00") & " " & Format((fPos - Math.Floor(fPos)) * 60, "00.0000")
        End If
    End Function

    ' #### Purpose: Converts a Position of any format to DDD.dddddd
    '                and returns True if Pos entered was in a correct format
    ' #### Date   : 4/16/2012
    ' #### Ref    : 
    Friend Function EvaluatePos(sPos As String, ByRef nPosSave As Double, nMax As Integer, sLead As String) As Boolean
        Dim bHasMinus As Boolean = False
        Dim nPos As Double
        EvaluatePos = False
        sPos = sPos.Trim().Replace(",", ".")
        If sPos <> "" Then
            Dim iLng, iLast As Integer
            Dim sHemi As String = sPos.Substring(0, 1).ToUpper
            ' A leading non-digit is skipped only when it is a sign or a letter in sLead; any
            ' other leading letter makes the parse fail.
            If IsNumeric(sHemi) = False Then iLast += 1
            EvaluatePos = True
            ' S, W and a minus make the result negative, whether or not sLead contains them.
            bHasMinus = (sHemi = "-") Or (sHemi = "S") Or (sHemi = "W")
            If iLast = 0 Or ((sLead & "+-").IndexOf(sHemi, StringComparison.InvariantCultureIgnoreCase) <> -1) Then
                ' The "|" sentinel lets the digit scan look one character past the last real one
                ' without going out of range; sPosLen leaves it out.
                sPos = sPos.Substring(iLast).Trim & "|"
                iLast = 0
                Dim sPosLen As Integer = sPos.Length - 1
                Dim iLoopNumber As Integer = 1
                Dim sNext As String
                While iLast < sPosLen
                    iLng = 0
                    ' Grab Next Number
                    Do
                        sNext = sPos(iLast + iLng)
                        If "0123456789.".IndexOf(sNext, StringComparison.InvariantCultureIgnoreCase) = -1 Then Exit Do
                        iLng += 1
                    Loop

                    If iLng = 0 Then Exit While

                    Dim rPosArrayVal As Double = Val(sPos.Substring(iLast, iLng))
                    iLast += iLng

                    ' The fields are degrees (below nMax), minutes (below 60) and seconds (below
                    ' 60). A fourth field, or a field out of range, makes the parse fail.
                    If iLoopNumber = 1 Then
                        If rPosArrayVal >= nMax Then Exit While
                        nPos = rPosArrayVal
                    ElseIf iLoopNumber = 2 Then
                        If rPosArrayVal >= 60 Then Exit While
                        nPos += rPosArrayVal / 60
                    ElseIf iLoopNumber = 3 Then
                        If rPosArrayVal >= 60 Then Exit While
                        nPos += rPosArrayVal / 3600
                    Else
                        Exit While
                    End If
                    If "*'""".IndexOf(sPos(iLast)) >= 0 Then
                        iLast += 1
                    End If
                    ' Out of Numbers exiting
                    If iLast >= sPosLen Then
                        EvaluatePos = False
                        Exit While
                    End If
                    ' Skips separators up to the next digit, point or letter. Stopping on a letter
                    ' ends the parse as a failure.
                    iLng = 0
                    While iLast + iLng < sPosLen
                        sHemi = sPos.Substring(iLast + iLng, 1).ToUpper
                        If "0123456789.,ABCDEFGHIJKLMNOPQRSTUVWXYZ".IndexOf(sHemi) >= 0 Then
                            Exit While
                        End If
                        iLng += 1
                    End While
                    iLast += iLng
                    If "0123456789.,*'""".IndexOf(sHemi) = -1 Then Exit While
                    iLoopNumber += 1
                End While

            End If

        Else
            EvaluatePos = True

        End If
        If Not EvaluatePos Then
            If bHasMinus Then nPos = -nPos
            nPosSave = nPos
            Return True
        End If
        Return False
    End Function

    ' #### Purpose: Calculates Latitude and Longitude based on given distance, heading and Lat/Lon origin.
    ' #### Date   : 4/11/2010
    ' #### Ref    : 
    Friend Sub PositionFromDistAndHeading(nLat_Orig As Double, nLon_Orig As Double, nDistance As Double, nHeading As Double, ByRef nLat_Dest As Double, ByRef nLon_Dest As Double)
        ' Positions are radians and nHeading is radians clockwise from north. The distance is
        ' scaled into radians by a fixed factor. The branch threshold is exactly 100 times that
        ' factor, so distances under 100 input units take the flat approximation.
        Dim cos_nDist As Double
        Dim sin_nDist As Double
        Dim cos_nLat_Orig As Double
        Dim sin_nLat_Orig As Double
        Dim CosD As Double
        Dim c As Double
        ' scale distance to radians
        nDistance *= 1.5705214855349278E-07
        ' If it's small a straight line is close to the great circle
        If nDistance > 1.5705214855349278E-05 Then
            ' compute some values for future use
            sin_nLat_Orig = Sin(nLat_Orig)
            cos_nLat_Orig = Cos(nLat_Orig)
            sin_nDist = Sin(nDistance)
            cos_nDist = Cos(nDistance)
            ' calculate latitude of destination ptr
            CosD = (sin_nLat_Orig * cos_nDist) + (cos_nLat_Orig * sin_nDist * Cos(nHeading))
            ' Rounding can push CosD just past ±1, where Asin returns NaN.
            If CosD > 1 Then CosD = 1 Else If CosD < -1 Then CosD = -1
            nLat_Dest = Asin(CosD)
            ' calculate longitude of destination ptr
            c = Atan2(Sin(nHeading) * sin_nDist * cos_nLat_Orig, cos_nDist - sin_nLat_Orig * Sin(nLat_Dest))
            ' IEEERemainder wraps the longitude into -PI..PI, and the checks below keep it inside
            ' that range at the boundary.
            nLon_Dest = Math.IEEERemainder(nLon_Orig + c + Math.PI, (2.0 * Math.PI)) - Math.PI
            ' fix second coordinate boundary if outside -180...180  range
            If nLon_Dest > Math.PI Then
                nLon_Dest = nLon_Dest - (2.0 * Math.PI)
            ElseIf nLon_Dest < -Math.PI Then
                nLon_Dest = nLon_Dest + (2.0 * Math.PI)
            End If
        Else
            ' simple computations if distance is small
            nLat_Dest = nLat_Orig + nDistance * Cos(nHeading)
            ' calculate longitude of ptr
            c = Cos((nLat_Orig + nLat_Dest) / 2)
            ' At a pole the cosine is zero, so the division is skipped and a fixed longitude is
            ' used instead.
            If c <> 0 Then
                nLon_Dest = nLon_Orig + nDistance * Sin(nHeading) / Cos((nLat_Orig + nLat_Dest) / 2)
            Else
                ' at a pole
                nLon_Dest = 57.29577951308232
            End If
        End If
    End Sub

    ' #### Purpose: Returns a numeric value of the Lat/Long value
    ' #### Date   : 4/13/2010
    ' #### Ref    : 
    Friend Function GetNumericPos(sPos As String) As Double
        ' Space-separated fields are read right to left, and each step divides the running value
        ' by 60. So "N45 30 15" gives 45 + 30/60 + 15/3600 = 45.504167. A leading -, S or W makes
        ' the result negative. sPos must not be Nothing.
        Dim bHasMinus As Boolean
        Dim iCount, RegDength As Integer
        ' Returns LAT/LONG Value as a number excluding type
        GetNumericPos = 0
        bHasMinus = sPos.StartsWith("-") Or sPos.StartsWith("S", StringComparison.OrdinalIgnoreCase) Or sPos.StartsWith("W", StringComparison.OrdinalIgnoreCase)
        ' The first character is cut off when it is a sign or a hemisphere letter, that is when the
        ' first field is not a number; "45 30 15" keeps its first digit.
        If bHasMinus Or Not IsNumeric(sPos.Split(" "c)(0)) Then sPos = (sPos & " ").Substring(1)
        RegDength = Len(sPos)

        For iCount = RegDength - 1 To 0 Step -1
            If (sPos(iCount) = " ") Or (iCount = 0) Then
                GetNumericPos = GetNumericPos / 60 + Val(sPos.Substring(iCount, RegDength - iCount))
                RegDength = iCount
            End If
        Next
        If bHasMinus Then GetNumericPos *= -1

    End Function

#End Region

    Friend Function DeepCopy(obj As Object) As Object
        'Several attempts were made to deepcopy an object graph.
        'This is the most straightforward way I found.  Other methods involved manually creating a new object, 
        'cloning every property, and this had a huge performance hit on both the code size and run speed...  
        'in one case I saw ~5 seconds being saved by implementing the deep copy functionality this way.

        Dim memStream As MemoryStream = New MemoryStream(1000)
        Dim formatter As BinaryFormatter = New BinaryFormatter()

        ' Every type in the object graph must be serializable, or Serialize throws.
        formatter.Serialize(memStream, obj)
        ' Serialize leaves the position at the end, so reading must start again from 0.
        memStream.Seek(0, SeekOrigin.Begin)
        Dim newObject As Object = formatter.Deserialize(memStream)
        memStream.Close()

        Return newObject
    End Function

    Friend Class AsciiCompare : Implements IComparer(Of String)
        'Compares shorter strings with less than longer ones. ie Program Files < Program Files (x86) but "a" < "."
        'http://stackoverflow.com/questions/16290963/sort-strings-the-same-way-as-explorer-does (improved upon)
        Friend Overloads Function Compare(x As String, y As String) As Integer Implements IComparer(Of String).Compare
            ' Both paths return the same ordinal, case-insensitive comparison, so "Program Files"
            ' sorts before "Program Files (x86)" and "." before "a". The i = y.Length check stops
            ' before indexing past the end of y. Neither string may be Nothing.
            For i As Integer = 0 To x.Length - 1
                If i = y.Length Then
                    Exit For
                ElseIf x(i) <> y(i) Then
                    Return String.Compare(x, y, StringComparison.OrdinalIgnoreCase)
                End If
            Next
            Return String.Compare(x, y, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

End Module
