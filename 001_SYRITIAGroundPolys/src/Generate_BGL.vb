Imports System.IO

''' <summary>
''' Compile dialog. Open validates the GP data and shows the form. Continue partitions and groups
''' the shapes, writes the ASM or bglcomp XML, compiles it and copies the textures. The outcome is
''' kept in shared fields so Open can read it after the form is disposed.
''' </summary>
Friend Class Generate_BGL

    Friend Shared frmGenerate_BGL As Generate_BGL = Nothing
    Private Shared listTexturesUsed As New List(Of String)

    Private Const INI_LINE_VISIBILITY As String = "Line Visibility"         'do not translate
    Private Const INI_POLY_VISIBILITY As String = "Poly Visibility"         'do not translate
    Private Const INI_GROUP_SIZE As String = "Group Size"                   'do not translate
    Private Const INI_COMPILE_SPECIAL As String = "Compile Special"         'do not translate
    Private Const INI_COMPILE_LOCAL As String = "Compile Local Elev."       'do not translate
    Private Const INI_COMPILE_FS8 As String = "Compile FS8-Style"           'do not translate
    Private Const INI_DX10 As String = "Compile for DX-10"                  'do not translate
    Private Const INI_ELEV_OFFSET As String = "Elevation Offset"            'do not translate

    Private Const FSX_PARTITION_SIZE As Integer = 100           '100 m., as per SDK
    Private Shared bReturn As Boolean
    Private Shared bAlarm_N As Boolean
    Private Shared bALarm_W As Boolean
    Private Shared nLat_QMID10 As Double
    Private Shared nLon_QMID10 As Double

    Private data() As String
    Private bDX10 As Boolean = False
    Private bCompiling As Boolean = False
    Private fFSVer As Integer = -1
    Private Shared nElevRef As Single = 0.0
    Private listGP As New List(Of Common.GP)

    Public Event GP_ConfirmEdit(ByVal fConfirm As Integer, ByVal SaveData As DataObject)

    Friend Shared Function Open(ByRef data_() As String) As Boolean
        Common.listErrors.Clear()
        ' Preset to abort so every early exit below returns False. The Load handler clears it once
        ' the data is accepted.
        Common.bAbort = True
        bReturn = False
        ' Entries 0 to 3 hold the output path, reference, simulator version and compiler folder,
        ' and GP records begin at entry 4. At least five entries are therefore required.
        If data_.GetUpperBound(0) > 3 Then
            Dim strRef() As String = Split(data_(1), "|")                       'do not translate
            ' Both fields must parse as numbers. They are used as radians here and by Math.Cos
            ' when converting the group size.
            If Double.TryParse(strRef(0), Common.nLat_Ref) And Double.TryParse(strRef(1), Common.nLon_Ref) Then
                Dim r As Double = Math.PI / 512.0   '0.3515625 degrees of latitude, QMID 10
                ' This is the QMID 10 boundary at or north of the ARP. Fix truncates toward zero
                ' and the count from the pole is never negative, so the boundary is never south of
                ' nLat_Ref. Example: nLat_Ref 0.5 rad spans 174 whole cells of 0.0061359 rad from
                ' the pole, giving a boundary at 0.50315 rad.
                nLat_QMID10 = Math.PI / 2.0 - Fix((Math.PI / 2.0 - Common.nLat_Ref) / r) * r
                r = Math.PI / 384.0   '0.46875 degrees of longitude, QMID 10
                ' This is the QMID 10 boundary at or west of the ARP, counted eastward from -PI.
                ' Example: nLon_Ref -1.0 rad spans 261 whole cells of 0.0081812 rad, giving a
                ' boundary at -1.00630 rad.
                nLon_QMID10 = -Math.PI + Fix((Common.nLon_Ref + Math.PI) / r) * r
                bAlarm_N = False
                bALarm_W = False

                ' The third field is optional. A trailing F (either case) marks feet, otherwise
                ' the value is in metres. Example: "100F" becomes about 30.48 m. Unparsable text
                ' leaves 0.
                If strRef.Length > 2 Then       'Reference elevation
                    If strRef(2).EndsWith("F", StringComparison.OrdinalIgnoreCase) Then
                        r = 0.304801            'feet
                        strRef(2) = strRef(2).Substring(0, strRef(2).Length - 1)
                    Else
                        r = 1.0
                    End If
                    Single.TryParse(strRef(2), nElevRef)
                    nElevRef *= CSng(r)
                End If

                frmGenerate_BGL = New Generate_BGL
                frmGenerate_BGL.data = data_
                frmGenerate_BGL.ShowDialog()

                If listErrors.Count > 0 Then
                    MsgBox_List.Open(listErrors, "Compilation Errors", "Some of the ground poly vertices bounded as follows cannot be triangulated.")             'do not translate
                End If
            Else
                MsgBox("Invalid reference position.")       'do not translate
            End If
        Else
            MsgBox("Invalid GP data.")       'do not translate
        End If
        ' True only if a Continue run finished with no error and no abort. Closing the dialog any
        ' other way leaves bReturn False.
        Return (bReturn And Not bAbort)
    End Function

    Private Sub Main_Panel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim bFSX_Mdl As Boolean = False
        Dim sErr As String = ""
        Me.Text = "Compile Parameters"

        ' FS9 and FSX (including "P32") compile to ASM. Any other version starting with P3
        ' compiles through bglcomp.exe in the folder given by data(3).
        Select Case data(2).ToUpper
            Case "FS9"              'do not translate
                fFSVer = 0          'FS9
            Case "FSX", "P32"        'do not translate
                fFSVer = 1          'FSX
            Case Else
                If data(2).ToUpper.StartsWith("P3") Then
                    fFSVer = 5      'P3D
                Else
                    sErr = "Invalid version"            'do not translate
                End If
        End Select

        If sErr = "" Then
            GetIniFile()

            Me.tbVisibility_Lines.Text = nVisibility_Lines.ToString
            ' A stored 0 means no limit, and the LostFocus handler shows it as "Unlimited".
            If nVisibility_Lines = 0 Then tbVisibility_Lines_LostFocus(Nothing, Nothing)
            Me.tbVisibility_Polys.Text = nVisibility_Polys.ToString
            If nVisibility_Polys = 0 Then tbVisibility_Polys_LostFocus(Nothing, Nothing)
            Me.rbElev_Local.Checked = bCompile_LocalElev
            Me.rbSpecial.Checked = bCompile_Special
            Me.gbSpecial.Enabled = Me.rbSpecial.Checked
            Me.chkFS8.Checked = bCompile_FS8

            bAbort = False
            bReturn = False
            ' The extremes start inverted so the first GP accepted in GetGPs sets them.
            Common.nLatMin = Double.MaxValue
            Common.nLatMax = Double.MinValue
            Common.nLonMin = Double.MaxValue
            Common.nLonMax = Double.MinValue
            sErr = GetGPs(data, listGP)

            If sErr = "" Then
                If fFSVer = 0 Or fFSVer = 1 Then
                    sPath_Compiler = ""
                Else
                    sPath_Compiler = data(3) & "\bglcomp.exe"               'do not translate
                End If
            End If

            If (sPath_Compiler <> "") AndAlso (Not Files_General_IO.FileExists(sPath_Compiler)) Then
                sErr = "Compiler not found"                             'do not translate
            Else
                If sPath_Compiler = "" Then
                    chkDX10.Checked = bDX10
                    ' DX-10 is offered only for FSX, and only when the texture list could be
                    ' built.
                    chkDX10.Enabled = MakeTextureList(listTexture, False, bFSX_Mdl) And (fFSVer = 1)
                    rbElev_ARP.Checked = Not bCompile_Special
                    lblOffset.Enabled = False
                    tbOffset.Enabled = False
                    lblOffset_mm.Enabled = False
                    chkFS8.Enabled = False
                Else
                    rbElev_Local.Checked = True
                    rbElev_ARP.Enabled = False
                    gbSpecial.Enabled = False
                    rbSpecial.Enabled = False
                    chkDX10.Enabled = False
                    If fFSVer = 1 Then
                        nElevOffset = 10                  '10 mm
                    End If
                    If nElevOffset > 0 Then tbOffset.Text = nElevOffset.ToString
                End If
                If nGroupSize > 0 Then
                    Me.tbGroupSize.Text = nGroupSize.ToString
                Else
                    Me.tbGroupSize.Text = "Airport"            'do not translate
                End If
                ' A group size of 0 means one airport-wide group. This call stores 0 and keeps the
                ' "Airport" text.
                If nGroupSize = 0 Then tbGroupSize_LostFocus(Nothing, Nothing)
            End If
        End If

        ' Closing here still runs Form_Closing, so the ini file is rewritten with the current
        ' settings.
        If sErr <> "" Then
            MsgBox(sErr)
            ' Closed once the dialog runs: Form_Closed disposes the form, which ShowDialog must not
            ' meet while it is still being shown.
            BeginInvoke(New MethodInvoker(AddressOf Close))
        End If
    End Sub

    Private Sub GetIniFile()
        Dim data As New List(Of String)
        ' Values that do not parse leave 0, which means unlimited visibility, airport-wide
        ' grouping and no offset. Booleans are true only for the text "True", which matches
        ' Boolean.ToString in SaveIniFile.
        If Files_Text.ReadTextFile_List(Application.StartupPath & "\SYRITIA-GP.ini", data) > 0 Then        'do not translate
            Integer.TryParse(Files_Text.GetIniVar(INI_LINE_VISIBILITY, data), nVisibility_Lines)
            Integer.TryParse(Files_Text.GetIniVar(INI_POLY_VISIBILITY, data), nVisibility_Polys)
            Integer.TryParse(Files_Text.GetIniVar(INI_GROUP_SIZE, data), nGroupSize)
            bCompile_LocalElev = Files_Text.GetIniVar(INI_COMPILE_LOCAL, data).Equals("True", StringComparison.OrdinalIgnoreCase)                   'do not translate
            bCompile_Special = Files_Text.GetIniVar(INI_COMPILE_SPECIAL, data).Equals("True", StringComparison.OrdinalIgnoreCase)                   'do not translate
            bCompile_FS8 = Files_Text.GetIniVar(INI_COMPILE_FS8, data).Equals("True", StringComparison.OrdinalIgnoreCase)                   'do not translate
            bDX10 = Files_Text.GetIniVar(INI_DX10, data).Equals("True", StringComparison.OrdinalIgnoreCase)                   'do not translate
            Integer.TryParse(Files_Text.GetIniVar(INI_ELEV_OFFSET, data), nElevOffset)
            data.Clear()
        End If
    End Sub

    Private Sub SaveIniFile()
        Dim data As New List(Of String)

        ' The existing file is read first so that lines for other keys are written back with it.
        Files_Text.ReadTextFile_List(Application.StartupPath & "\SYRITIA-GP.ini", data)                'do not translate
        Files_Text.UpdateIniFile(INI_LINE_VISIBILITY, nVisibility_Lines.ToString, data)
        Files_Text.UpdateIniFile(INI_POLY_VISIBILITY, nVisibility_Polys.ToString, data)
        Files_Text.UpdateIniFile(INI_GROUP_SIZE, nGroupSize.ToString, data)
        Files_Text.UpdateIniFile(INI_COMPILE_LOCAL, bCompile_LocalElev.ToString, data)
        Files_Text.UpdateIniFile(INI_COMPILE_SPECIAL, bCompile_Special.ToString, data)
        Files_Text.UpdateIniFile(INI_COMPILE_FS8, bCompile_FS8.ToString, data)
        Files_Text.UpdateIniFile(INI_DX10, bDX10.ToString, data)
        Files_Text.UpdateIniFile(INI_ELEV_OFFSET, nElevOffset.ToString, data)
        Files_Text.WriteTextFile_List(Application.StartupPath & "\SYRITIA-GP.ini", data)        'do not translate
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        SaveIniFile()
    End Sub

    Private Sub Form_Closed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Me.Dispose()
        frmGenerate_BGL.Dispose()
        frmGenerate_BGL = Nothing
    End Sub

    Private Sub rbSpecial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbSpecial.CheckedChanged
        Me.gbSpecial.Enabled = Me.rbSpecial.Checked
        bCompile_Special = Me.rbSpecial.Checked
    End Sub


    Private Sub rbLocalElev_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles rbElev_Local.CheckedChanged
        bCompile_LocalElev = Me.rbElev_Local.Checked
    End Sub

    Private Sub tbLineWidth_Enter(ByVal sender As Object, ByVal e As KeyEventArgs) Handles tbVisibility_Lines.KeyDown, tbVisibility_Polys.KeyDown, tbGroupSize.KeyDown
        If e.KeyCode = Keys.Enter Then btnGo.Focus()
    End Sub

    Private Sub tbVisibility_Lines_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbVisibility_Lines.LostFocus
        Dim I As Integer

        ' Text that does not parse, such as "Unlimited", yields 0, so the placeholder text
        ' round-trips to no limit. Only negative numbers are refused.
        Int32.TryParse(Me.tbVisibility_Lines.Text, I)
        If I >= 0 Then        'OK
            nVisibility_Lines = I
            If I = 0 Then      'Modify text for presentation
                Me.tbVisibility_Lines.Text = "Unlimited"            'do not translate
            End If
        Else                'must be a positive number
            MsgBox("Must be a positive number")         'do not translate
            Me.tbVisibility_Lines.Focus()
        End If
    End Sub

    Private Sub tbVisibility_Polys_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbVisibility_Polys.LostFocus
        Dim I As Integer

        Int32.TryParse(Me.tbVisibility_Polys.Text, I)
        If I >= 0 Then        'OK
            nVisibility_Polys = I
            If I = 0 Then      'Modify text for presentation
                Me.tbVisibility_Polys.Text = "Unlimited"            'do not translate
            End If
        Else                'must be a positive number
            MsgBox("Must be a positive number")                   'do not translate
            Me.tbVisibility_Polys.Focus()
        End If
    End Sub


    Private Sub tbGroupSize_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles tbGroupSize.LostFocus
        Dim I As Integer

        ' "Airport" and other non-numeric text parse as 0, which means one group for the whole
        ' airport.
        Int32.TryParse(Me.tbGroupSize.Text, I)
        If I >= 0 Then        'OK
            nGroupSize = I
            If I = 0 Then      'Modify text for presentation
                Me.tbGroupSize.Text = "Airport"                    'do not translate
                nGroupSize = 0
            End If
        Else                'must be a positive number
            MsgBox("Must be a positive number")                   'do not translate
            Me.tbGroupSize.Focus()
        End If
    End Sub

    Private Sub chkIllum_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chkIllum.CheckedChanged
        bIllum = chkIllum.Checked
    End Sub

    ''' <summary>
    ''' Handled on Click rather than CheckedChanged so that setting Checked from code during Load
    ''' does not overwrite bDX10.
    ''' </summary>
    Private Sub chkDX10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkDX10.Click
        bDX10 = chkDX10.Checked
    End Sub

    Private Sub ChkFS8_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkFS8.CheckedChanged
        bCompile_FS8 = chkFS8.Checked
    End Sub


    Private Sub tbOffset_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOffset.LostFocus
        Dim I As Integer

        ' 0 or non-numeric text means no offset, and the box is blanked.
        Int32.TryParse(Me.tbOffset.Text, I)
        If I >= 0 Then        'OK
            nElevOffset = I
            If I = 0 Then      'Modify text for presentation
                Me.tbOffset.Text = ""              'blank
            End If
        Else                'must be a positive number
            MsgBox("Must be a positive number")       'do not translate
            Me.tbOffset.Focus()
        End If
    End Sub


    Private Sub btnGo_Click(sender As Object, e As EventArgs) Handles btnGo.Click
        Dim listUserGroup As New List(Of Integer)
        Dim dataObj As DataObject = New DataObject()
        Dim sErr, sSuffix As String
        Dim i, j, k, nLen As Integer
        Dim latRef_sw As Double
        Dim lonRef_sw As Double
        Dim latRef_ne As Double
        Dim lonRef_ne As Double
        Dim nGroupDist_lat As Double                'latitude in radians, by group size
        Dim nGroupDist_Lon As Double

        Dim listGP_Lines As New List(Of Common.GP)      'lines and line-based polys
        Dim listGP_Polys As New List(Of Common.GP)      'polys
        Dim listGroup As New List(Of Common.GP)
        Dim listGP_Current As List(Of Common.GP)        'current poly or line list

        Dim listOUT As New List(Of String)
        Dim sPath_asm As String
        Dim bStatus As Boolean
        Dim nViz As Integer
        Dim nMaximum As Integer          'of user groups

        Dim lat As Double
        Dim lon As Double

        ' Guards against a second click while Application.DoEvents runs inside the compile loops.
        If Not bCompiling Then      'block re-entrancy
            bAbort = False
            bCompiling = True
            sErr = ""
            sSuffix = ""

            sPath_bgl = ""

            'Get textures, converting lines to polys
            GetTextureDefs(listTexture)
            GetLineDefs(listTexture)

            ' FS8-style output always takes the ASM path. This clears the shared compiler path for
            ' the rest of the run.
            If (sPath_Compiler <> "") And bCompile_FS8 Then sPath_Compiler = ""

            If sPath_Compiler = "" Then                                 'ASM
                sPath_asm = Application.StartupPath & "\SYRITIA-GP.asm"     'do not translate
                ' Removes the output of an earlier run before anything new is written.
                Files_General_IO.DeleteFile(sPath_asm, False)
            Else                                                        'XML
                sPath_asm = Application.StartupPath & "\SYRITIA-GP.xml"     'do not translate
                Files_General_IO.DeleteFile(sPath_asm, False)
            End If

            ProgressBar.NewProgressBar_1(1, "Preparing .BGL file", "btnGo_Click", ProgressBarStyle.Marquee, True)  'do not translate

            ' If the model folder cannot be created, the run aborts before any output is written.
            If Not bAbort Then bAbort = Not Files_General_IO.CreateFolder(Application.StartupPath & "\SYRITIA_GP\Mdls", True)

            If Not bAbort Then
                sPath_bgl = data(0)
                nPolys = 0
                nLines_Generic = 0          'for information only
                nLines_Patterned = 0        'for information only
                nPartitions_Polys = 0
                nPartitions_Lines = 0
                nTriangles = 0
                listGroupCount.Clear()
                ' One counter per layer group, indices 0 to 63.
                For i = 0 To 63
                    listGroupCount.Add(0)
                Next


                If sPath_Compiler <> "" Then
                    GetMaterials(Nothing)

                    ' The flags stay set for the rest of the run once any GP centre lies north (or
                    ' west) of the QMID 10 boundary beyond the ARP. Only the bglcomp path is
                    ' checked.
                    For Each gp As Common.GP In listGP
                        If Not bAlarm_N Then bAlarm_N = ((nLat_Ref < nLat_QMID10) AndAlso (gp.latCtr > nLat_QMID10))
                        If Not bALarm_W Then bALarm_W = ((nLon_Ref > nLon_QMID10) AndAlso (gp.lonCtr < nLon_QMID10))
                        Application.DoEvents()
                    Next
                End If

                ' After this call, nMaximum holds the highest user group number, or 0 when no GP
                ' has a user group.
                PartitionGPs(listGP, listGP_Lines, listGP_Polys, nMaximum)

                If Not bAbort Then

                    nLen = listGP_Lines.Count + listGP_Polys.Count

                    'Group size as angles
                    nGroupDist_lat = (nGroupSize * 1.5705214855349278E-07)
                    ' Converts metres to radians, with longitude widened by 1/cos(latitude).
                    ' Example: a 500 m group size at latitude 0.8 rad gives 7.853E-05 rad of
                    ' latitude and 1.127E-04 rad of longitude.
                    nGroupDist_Lon = nGroupDist_lat / Math.Cos(nLat_Ref)

                    'visibility Layers
                    If (Not bCompile_Special) Or (nVisibility_Lines = nVisibility_Polys) Then
                        ' With no separate line visibility, every shape goes through the poly
                        ' pass, so the line pass finds an empty list.
                        listGP_Polys.AddRange(listGP_Lines)     'merge the generic (& patterned) lines otherwise sort
                        listGP_Lines.Clear()                    'to make later processing easier
                    Else
                        'sort the line order, as we don't know (or care) if patterned lines are already partitioned
                        listGP_Lines.Sort(New Common.Compare_GP_LatMax)
                    End If

                    ' MakeUserGroup reads the last element's latMax and walks the list backwards,
                    ' so this order decides which end the autogroups start from.
                    listGP_Polys.Sort(New Common.Compare_GP_LatMax)

                    k = 1
                    ' Each outer pass handles one user group, counting nMaximum down to 0. Group 0
                    ' then takes every ungrouped GP, split into autogroups when a group size is
                    ' set.
                    Do While (listGP_Polys.Count + listGP_Lines.Count) > 0
                        j = 1
                        ' On the first pass (j = 1) the line list is used with line visibility,
                        ' and on the second (j = 2) the poly list with poly visibility.
                        Do
                            If j > 1 Then
                                listGP_Current = listGP_Polys
                                nViz = nVisibility_Polys
                            Else
                                listGP_Current = listGP_Lines
                                nViz = nVisibility_Lines
                            End If

                            If listGP_Current.Count > 0 Then
                                listUserGroup.Clear()
                                listGroup.Clear()

                                MakeUserGroup(listGP_Current, listGroup, listUserGroup, nMaximum, latRef_sw, latRef_ne, lonRef_sw, lonRef_ne, nGroupDist_lat, nGroupDist_Lon)

                                If (Not bAbort) And (listGroup.Count > 0) Then
                                    listUserGroup.Sort()

                                    ' With local or special elevation, each group is referenced at
                                    ' the centre of its bounding box. Otherwise every group uses
                                    ' the ARP.
                                    If bCompile_LocalElev Or bCompile_Special Then
                                        lat = 0.5 * (latRef_ne + latRef_sw)
                                        lon = 0.5 * (lonRef_ne + lonRef_sw)
                                    Else    'Fixed elevation: use the ARP
                                        lat = nLat_Ref
                                        lon = nLon_Ref
                                    End If

                                    For i = 0 To (listUserGroup.Count - 1)         'For each unique layer ...
                                        If bCompile_Special And (nVisibility_Lines <> nVisibility_Polys) Then
                                            If j = 1 Then
                                                sSuffix = "_Lines"              'do not translate
                                            Else
                                                sSuffix = "_Polys"              'do not translate
                                            End If
                                        Else
                                            sSuffix = ""
                                        End If
                                        If nMaximum > 0 Then
                                            sSuffix = "_UserGroup_" & nMaximum.ToString & sSuffix       'do not translate
                                        End If
                                        If bCompile_Special And (nGroupSize > 0) Then
                                            sSuffix = sSuffix & "_" & k.ToString                        'do not translate
                                        End If

                                        GetTextures(listGroup, listTEXT)
                                        For Each tx As TEXT In listTEXT
                                            ' Names are stored in upper case so the duplicate check does not
                                            ' depend on case. Names starting with "<" are left out of the copy
                                            ' list.
                                            tx.Name = tx.Name.ToUpper          'absolute case consistency in case used for file names
                                            If Not tx.Name.StartsWith("<") Then
                                                If listTexturesUsed.IndexOf(tx.Name) < 0 Then listTexturesUsed.Add(tx.Name)
                                            End If
                                        Next tx

                                        If sPath_Compiler = "" Then
                                            asmProcessing.MakeASMData(listGroup, listUserGroup(i), sSuffix, nViz, lat, lon)
                                        Else
                                            mdlProcessing.MakeMdlFiles(listGroup, listUserGroup(i), listOUT, lat, lon, nElevRef, fFSVer)
                                        End If
                                        If bAbort Then Exit For
                                    Next

                                    If nMaximum > 0 Then        'user group
                                        k = 1           'reset autogroups counter
                                    Else
                                        k += 1      'increment autogroups output file
                                    End If
                                End If      'not abort, make asm or xml
                            End If      'listGP_Current.Count > 0

                            ' Both lists are done for this user group, so move on to the next
                            ' lower group number.
                            If bAbort Or (j = 2) Then
                                If nMaximum > 0 Then nMaximum -= 1
                                Exit Do
                            End If

                            j = 2
                            Application.DoEvents()
                        Loop            'lines/polys

                        ' An empty suffix means neither user groups nor autogroups apply, so a
                        ' single pass has already taken everything.
                        If bAbort Or (sSuffix = "") Then Exit Do
                        k += 1                      'increment autogroups output file
                    Loop                'zero or more "users" groups


                    If Not bAbort Then

                        bStatus = False

                        If sPath_Compiler = "" Then
                            If asmProcessing.ASM_Header(False) Then
                                ' Group 63 is added last, at the lat/lon left by the final group
                                ' written.
                                asmProcessing.AddGroup(63, 0, lat, lon, 0, "", 10000, True)
                                bStatus = asmProcessing.ASM_Footer()
                            End If
                        Else
                            ' The FSData header is put in front only after all model lines are
                            ' collected, and the closing tag goes last.
                            listOUT.Insert(0, "<FSData version=" & Chr(34) & "9.0" & Chr(34) _
                                 & vbCrLf & "  xmlns:xsi='http://www.w3.org/2001/XMLSchema-instance'" _
                                 & vbCrLf & "  xsi:noNamespaceSchemaLocation=" & Chr(34) & "bglcomp.xsd" & Chr(34) & ">" & vbCrLf)

                            listOUT.Add("</FSData>")        'do not translate
                            bStatus = Files_Text.WriteTextFile_List(Application.StartupPath & "\SYRITIA-GP.xml", listOUT)     'do not translate
                        End If

                        If bStatus Then
                            If Common.Compile(sErr) Then
                                ' The compiler output in the startup folder is copied over the
                                ' target named in data(0), and the textures go next to it.
                                Files_General_IO.CopyFile(Application.StartupPath & "\SYRITIA-GP.bgl", sPath_bgl, True)        'do not translate
                                CopyTextures(Path.GetDirectoryName(sPath_bgl))
                            End If
                        Else
                            If sErr <> "" Then sErr &= vbCrLf & vbCrLf
                            sErr &= "No objects to compile"                     'do not translate
                        End If
                    End If
                End If
            End If

            ProgressBar.CloseProgressBar_1()
            If (Not bAbort) And (sErr <> "") Then MsgBox(sErr)

            ' Shared lists are cleared on every outcome, including abort, so the next Open starts
            ' empty.
            listUserGroup.Clear()
            listTexturesUsed.Clear()
            Common.listTexture.Clear()
            Common.listTEXT.Clear()

            listGP.Clear()
            Files_General_IO.DeleteFolder(Application.StartupPath & "\SYRITIA_GP\Mdls", False, False)     'clean up, just in case

            bCompiling = False
            ' Read by Open after the dialog closes.
            bReturn = ((sErr = "") And Not bAbort)

            ' The QMID warning is shown only after a successful bglcomp compile.
            If (sPath_Compiler <> "") And (bAlarm_N Or bALarm_W) And bReturn Then
                If bAlarm_N And bALarm_W Then
                    sErr = "northwest"
                ElseIf bAlarm_N Then
                    sErr = "north"
                Else
                    sErr = "west"
                End If

                sErr &= " to a "
                If bAlarm_N Then sErr &= "Latitude > " & (nLat_QMID10 * (180.0 / Math.PI)).ToString
                If bALarm_W Then
                    If bAlarm_N Then sErr &= " and "
                    sErr &= "Longitude < " & (nLon_QMID10 * (180.0 / Math.PI)).ToString
                End If

                MsgBox("One or both QMID 10 area boundaries lie within your airport area. Due to a fundamental operation of PV3/4, " _
                    & "any GPs on the north or west side of a QMID boundary opposite the ARP will not display properly. " _
                    & vbCrLf & vbCrLf _
                    & "If your airport is so affected, there are two workarounds (with possible side-effects):" _
                    & vbCrLf & "   * check ""Generate FS8-Style GPs"" (custom materials will not be used), or" _
                    & vbCrLf & "   * move your ARP " & sErr & " (may defeat AI traffic).")     'do not translate
            End If
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads GP records from entry 4 onward. Only GPs that span less than 1.0 in each axis and keep
    ''' at least one poly with valid UVs are kept, and each one kept widens the shared lat/lon
    ''' extremes. Returns the last error text, or an empty string on success.
    ''' </summary>
    Private Function GetGPs(ByRef data() As String, ByRef listGP As List(Of Common.GP)) As String
        Dim gp As Common.GP
        Dim sErr As String = ""
        Dim lChar As Integer = 4       'line 0 = fName, Line 1 = reference; Line 2 = fVersion, Line 3 = compiler folder

        Do While lChar < data.Count
            gp = New Common.GP
            ' fromStringArray returns the next entry to read, or a negative value on failure,
            ' which aborts the whole read.
            lChar = gp.fromStringArray(data, lChar, sErr, True)

            If lChar < 0 Then
                bAbort = True
                Exit Do
            End If

            GetLatLonExtremes(gp, -1)
            ' A GP too large in either axis is skipped and reading continues, but the returned
            ' error closes the dialog.
            If (gp.latMax - gp.latMin < 1.0) And (gp.lonMax - gp.lonMin < 1.0) Then             'range check
                ' Walks backwards so RemoveAt does not shift polys still to be checked.
                For i As Integer = gp.Poly.Count - 1 To 0 Step -1
                    If Not ValidatePolyUVs(gp.Poly(i)) Then
                        listErrors.Add(GetPolyBounds(gp.Poly(i).Vertex))
                        gp.Poly.RemoveAt(i)
                    End If
                Next

                If gp.Poly.Count > 0 Then
                    listGP.Add(gp)
                    If gp.latMin < nLatMin Then nLatMin = gp.latMin
                    If gp.latMax > nLatMax Then nLatMax = gp.latMax
                    If gp.lonMin < nLonMin Then nLonMin = gp.lonMin
                    If gp.lonMax > nLonMax Then nLonMax = gp.lonMax
                End If

                'Skip to the next non-null line
                Do While lChar <= data.GetUpperBound(0) AndAlso data(lChar).Trim = ""
                    lChar += 1
                Loop
            Else
                sErr = "One or more ground poly objects are located at a very large distance from the Airport Reference Point or are extremely large and cannot be handled."             'do not translate
            End If

            If bAbort Then Exit Do
        Loop
        Return sErr
    End Function

    ''' <summary>
    ''' Rebuilds listTEXT with one entry per distinct texture name (case-insensitive), primary and
    ''' backing, for the GPs of one group.
    ''' </summary>
    Private Sub GetTextures(ByRef listGP As List(Of Common.GP), ByRef listTEXT As List(Of TEXT))
        Dim i As Integer                    'textures iterator
        listTEXT.Clear()

        For Each gp As Common.GP In listGP
            i = listTEXT.Count - 1
            Do While i >= 0
                If gp.Texture.Equals(listTEXT(i).Name, StringComparison.OrdinalIgnoreCase) Then Exit Do
                i -= 1
            Loop

            If i < 0 Then CollectTexture(gp.Texture)

            'Include the non-empty backing string if not the same as the primary, even on line polygons
            If gp.BackTexture <> "" Then    'do not translate
                i = listTEXT.Count - 1
                Do While i >= 0
                    If gp.BackTexture.Equals(listTEXT(i).Name, StringComparison.OrdinalIgnoreCase) Then Exit Do
                    i -= 1
                Loop
                If i < 0 Then CollectTexture(gp.BackTexture)
            End If
            If bAbort Then Exit Sub
        Next
    End Sub

    Private Sub CollectTexture(ByVal sTexture As String)
        Dim s As String

        ' Names starting with "<" get no TEXT entry. A night map is added only when DX-10 is off
        ' and a file of the texture name plus _LM.bmp exists in the Textures folder.
        If Not sTexture.StartsWith("<") Then
            'All polygons get a texture
            listTEXT.Add(New TEXT(1, sTexture, "TEXTURE_BUILDING"))      'do not translate
            If Not bDX10 Then
                'Is there a night lighting texture?
                s = Application.StartupPath & "\Textures\" & sTexture & "_LM.bmp"       'do not translate
                If Files_General_IO.FileExists(s) Then
                    listTEXT.Add(New TEXT(1, sTexture & "_LM", "TEXTURE2_NIGHT"))        'do not translate
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves GPs from list into listGP_Group for one output group, collects their distinct layers
    ''' in listLayers, and returns the group bounds through the ByRef lat/lon arguments. There are
    ''' three modes. Without special compile or a group size, it takes everything. With nUserGroup
    ''' &gt; 0, it takes that user group. With nUserGroup = 0 and a group size, it cuts autogroups
    ''' poly by poly.
    ''' </summary>
    Private Sub MakeUserGroup(ByRef list As List(Of Common.GP), ByRef listGP_Group As List(Of Common.GP), ByRef listLayers As List(Of Integer), ByVal nUserGroup As Integer, _
                              ByRef latMin_group As Double, ByRef latMax_group As Double, ByRef lonMin_group As Double, ByRef lonMax_group As Double, _
                              ByVal dlat As Double, ByVal dLon As Double)
        'Objective: partition a single layer into user or automatic groups

        Dim i As Integer
        Dim gp As Common.GP
        Dim gp_temp As Common.GP
        Dim l As Integer

        If bCompile_Special And nGroupSize > 0 And nUserGroup = 0 Then       'auto-grouping, special compile
            latMax_group = list(list.Count - 1).latMax
            ' The first autogroup band runs from the last GP's latMax down by the group size.
            ' Example: 200 m gives 3.141E-05 rad.
            latMin_group = latMax_group - (nGroupSize * 1.5705214855349278E-07)
        Else
            latMin_group = Double.MaxValue
            latMax_group = Double.MinValue
            lonMin_group = Double.MaxValue
            lonMax_group = Double.MinValue
        End If


        For i = (list.Count - 1) To 0 Step -1                                                       'Backwards as we are removing items from the list
            gp = list(i)
            If Not bCompile_Special Or nGroupSize <= 0 Then             'Not the equal visibility case
                If listLayers.IndexOf(gp.Layer) < 0 Then listLayers.Add(gp.Layer)
                If gp.latMin < latMin_group Then latMin_group = gp.latMin
                If gp.latMax > latMax_group Then latMax_group = gp.latMax
                If gp.lonMin < lonMin_group Then lonMin_group = gp.lonMin
                If gp.lonMax > lonMax_group Then lonMax_group = gp.lonMax
                listGP_Group.Add(gp)
                list.RemoveAt(i)
            ElseIf gp.Group > 0 AndAlso gp.Group = nUserGroup Then      'specified user group
                If listLayers.IndexOf(gp.Layer) < 0 Then listLayers.Add(gp.Layer)
                If gp.latMin < latMin_group Then latMin_group = gp.latMin
                If gp.latMax > latMax_group Then latMax_group = gp.latMax
                If gp.lonMin < lonMin_group Then lonMin_group = gp.lonMin
                If gp.lonMax > lonMax_group Then lonMax_group = gp.lonMax
                listGP_Group.Add(gp)
                list.RemoveAt(i)
            ElseIf nUserGroup = 0 AndAlso gp.latMin <= (latMin_group + dlat) Then       'Special case: autogroups of size nGroupSize
                If listLayers.IndexOf(gp.Layer) < 0 Then listLayers.Add(gp.Layer)       'set up the layer loop in main code
                ' gp_temp collects the polys taken into this group, and the rest stay in gp for a
                ' later group.
                gp_temp = gp.DeepCopy                       'duplicate
                gp_temp.Poly.Clear()                        'delete redundant copy of the polys list
                l = gp.Poly.Count - 1
                ' A poly is taken only if the group box, including it and all polys already taken,
                ' stays within dlat by dLon. The extremes are recomputed with the candidate
                ' included before the test.
                For j As Integer = (gp.Poly.Count - 1) To 0 Step -1
                    gp_temp.Poly.Add(gp.Poly(j))
                    GetLatLonExtremes(gp_temp, -1)
                    If j = l And listGP_Group.Count = 0 Then        'the first poly of a new group sets the group bounds
                        latMin_group = gp_temp.latMin
                        latMax_group = gp_temp.latMax
                        lonMin_group = gp_temp.lonMin
                        lonMax_group = gp_temp.lonMax
                        gp.Poly.RemoveAt(j)
                    ElseIf (gp_temp.latMax - latMin_group <= dlat) AndAlso ((latMax_group - gp_temp.latMin) <= dlat) AndAlso _
                        (gp_temp.lonMax - lonMin_group <= dLon) AndAlso ((lonMax_group - gp_temp.lonMin) <= dLon) Then      '...below and bounded by the partition limits
                        gp.Poly.RemoveAt(j)
                        If gp_temp.latMin < latMin_group Then latMin_group = gp_temp.latMin
                        If gp_temp.latMax > latMax_group Then latMax_group = gp_temp.latMax
                        If gp_temp.lonMin < lonMin_group Then lonMin_group = gp_temp.lonMin
                        If gp_temp.lonMax > lonMax_group Then lonMax_group = gp_temp.lonMax
                    Else            'ignore this poly
                        gp_temp.Poly.RemoveAt(gp_temp.Poly.Count - 1)
                    End If
                Next
                If gp.Poly.Count > 0 Then
                    GetLatLonExtremes(gp, -1)
                Else            'This GP is exhausted
                    ' All of this GP's polys were taken, so the GP leaves the source list. i is
                    ' still valid because the loop walks backwards.
                    list.RemoveAt(i)
                End If

                If gp_temp.Poly.Count > 0 Then      'Adding the normal next GP 
                    listGP_Group.Add(gp_temp)
                ElseIf bCompile_Special And nGroupSize > 0 Then      'The first poly in a "equal visibility" is the first in the next group
                    Exit For
                End If
                If bAbort Then Exit For
            End If
        Next
    End Sub

    Private Sub CopyTextures(ByVal sPath As String)
        Dim i As Integer
        Dim j As Integer
        Dim FilesList As List(Of String)

        ' A target folder ending in "scenery" is swapped for the sibling "texture" folder, so
        ' ...\Addon\scenery becomes ...\Addon\texture. Any other folder gets an "SYRITIA_GP Textures"
        ' subfolder.
        If sPath.EndsWith("scenery", StringComparison.OrdinalIgnoreCase) Then
            sPath = sPath.Substring(0, sPath.Length - 7) & "texture"            'do not translate
        Else
            sPath &= "\SYRITIA_GP Textures"                                             'do not translate
        End If
        ProgressBar.CloseProgressBar_1()
        For i = listTexturesUsed.Count - 1 To 0 Step -1
            FilesList = New List(Of String)
            ' Every file whose name starts with the texture name matches, so the _LM night map is
            ' copied with its day texture. Extensions are lower-cased for the extension tests;
            ' the rest of the path keeps its case for file systems that heed it.
            For Each s As String In My.Computer.FileSystem.GetFiles(Application.StartupPath & "\Textures", FileIO.SearchOption.SearchTopLevelOnly, _
                                                     listTexturesUsed.Item(i) & "*")
                FilesList.Add(Path.ChangeExtension(s, Path.GetExtension(s).ToLower))
            Next
            If FilesList.Count > 0 Then
                For j = FilesList.Count - 1 To 0 Step -1
                    ' FS9 takes only .bmp files, while other versions take .dds and .bmp.
                    If fFSVer = 0 Then
                        If Not FilesList(j).EndsWith(".bmp") Then              'do not translate
                            FilesList.RemoveAt(j)
                        End If
                    Else
                        If Not (FilesList(j).EndsWith(".dds") Or FilesList(j).EndsWith(".bmp")) Then           'do not translate
                            FilesList.RemoveAt(j)
                        ElseIf FilesList(j).EndsWith(".bmp") AndAlso FilesList.Contains(System.IO.Path.ChangeExtension(FilesList(j), ".dds")) Then    'do not translate
                            FilesList.RemoveAt(j)
                        End If
                    End If
                Next

                For Each s As String In FilesList
                    Files_General_IO.CopyFile(s, sPath & "\" & Path.GetFileName(s), True)
                Next
                ' The texture name is replaced by the paths of its copied files. These are
                ' appended past the backwards index, so they are not processed again.
                listTexturesUsed.RemoveAt(i)
                listTexturesUsed.AddRange(FilesList)
            Else
                ' A name with no matching files is replaced by its expected path in the Textures
                ' folder.
                listTexturesUsed.Item(i) = Application.StartupPath & "\Textures\" & listTexturesUsed.Item(i)           'do not translate
            End If
        Next
        listTexturesUsed.Sort()

        Files_Text.WriteTextFile_List(Application.StartupPath & "\SYRITIA-GP_TexturesUsed.txt", listTexturesUsed)    'do not translate
    End Sub

    ''' <summary>
    ''' Returns True when every layer plus nInc stays within 5 to 62. Otherwise it asks for a new
    ''' increment into nInc and returns False. Cancel or non-numeric input leaves 0.
    ''' </summary>
    Private Function CheckP3DLayers(ByRef listGP As List(Of Common.GP), ByRef nInc As Integer) As Boolean
        Dim i As Integer
        i = listGP.Count - 1
        Do While i >= 0
            If (listGP.Item(i).Layer + nInc >= 63) Or (listGP.Item(i).Layer + nInc < 5) Then Exit Do
            i -= 1
        Loop
        If i >= 0 Then
            Integer.TryParse(InputBox("Application of the specified increment results in the layer of one or more polys or lines becoming higher than the maximum (62) or lower than the minimum (5). Click Cancel or enter 0 to cancel the compile" & vbCrLf & vbCrLf & _
                "Please enter a new layer increment:" & vbCrLf, "", "", -1, -1), nInc)                'do not translate
        End If
        Return i < 0
    End Function

    ''' <summary>
    ''' Builds the backing GP for gp: a copy drawn with BackTexture. Polygon types 0 and 2 get
    ''' outline polys BackWidth_M wide, one layer above. Lines get line polys, one layer below. The
    ''' UVs repeat the texture size over the source GP's bounding box.
    ''' </summary>
    Private Function PolyOutline(ByVal gp As Common.GP) As Common.GP
        Dim polyFrame As Common.Poly = gp.Poly.Item(0)
        Dim gpOut As New Common.GP
        Dim listLL As New List(Of Geography.LatLon)
        Dim v0 As Common.Vertex
        Dim nU As Double                                        'converters for U,V direction
        Dim nV As Double
        Dim i As Integer
        Dim tx As Common.Texture

        i = listTexture.Count - 1
        Do While i >= 0
            If listTexture.Item(i).Name.Equals(gp.BackTexture, StringComparison.OrdinalIgnoreCase) Then Exit Do
            i -= 1
        Loop

        ' An unknown texture or a zero size leaves every UV at 0. If only one side is zero, it
        ' takes the other side's value.
        If (i >= 0) AndAlso (listTexture.Item(i).Size_M <> New System.Drawing.SizeF(0, 0)) Then
            tx = listTexture.Item(i)
            If tx.Size_M.Width = 0 Then tx.Size_M.Width = tx.Size_M.Height
            If tx.Size_M.Height = 0 Then tx.Size_M.Height = tx.Size_M.Width
        Else
            tx = New Common.Texture
            tx.Size_M.Width = 0
            tx.Size_M.Height = 0
        End If

        gpOut = gp.DeepCopy
        gpOut.Texture = gp.BackTexture

        If gp.Type = 0 Or gp.Type = 2 Then           'polygon or line polygon
            gpOut.Layer += 1
            ' This rewinds gp's own first poly in place, not only the copy.
            If PolyWindingIsCCW_LL(gp.Poly.Item(0).Vertex) Then RewindPoly(gp.Poly.Item(0).Vertex)
            For Each v0 In gp.Poly.Item(0).Vertex
                listLL.Add(New Geography.LatLon(v0.Lat, v0.Lon))
            Next
            gpOut.Poly = MakeOutlinePolys(listLL, gp.BackWidth_M)     'Here is the conversion from line to polygon
        Else                        'line
            gpOut.Layer -= 1
            gpOut.LinePosn.Clear()
            gpOut.Poly = MakeLinePolys(gp.LinePosn, gp.BackWidth_M)
        End If

        ' Example: a texture 10 m wide over a longitude span of 1.0E-04 rad gives nU = 100000, so
        ' U runs from 0 to 10 across the box.
        nU = tx.Size_M.Width / (gp.lonMax - gp.lonMin)          'texture scale
        nV = tx.Size_M.Height / (gp.latMax - gp.latMin)

        For Each polyFrame In gpOut.Poly
            For Each v0 In polyFrame.Vertex
                v0.U = CSng((v0.Lon - gp.lonMin) * nU)
                v0.V = CSng((v0.Lat - gp.latMin) * nV)
            Next
        Next
        Return gpOut
    End Function
    Private Function LineBacking(ByVal gp As Common.GP) As Common.GP
        'Easy enough ...
        Return PolyOutline(gp)
    End Function

    ''' <summary>
    ''' Splits each GP into frames no larger than the partition size and sorts them into the poly
    ''' and line lists. A backing GP is added wherever BackWidth_M and BackTexture are both set.
    ''' nUserGroup returns the highest Group value.
    ''' </summary>
    Private Sub PartitionGPs(ByRef listGP As List(Of Common.GP), ByRef listGP_Lines As List(Of Common.GP), ByRef listGP_Polys As List(Of Common.GP), ByRef nUserGroup As Integer)
        Dim nPartitionSize As Single

        nUserGroup = 0       'Find out how many user groups exist

        ' FS9 without special compile is not partitioned; a size of -1 makes both partition
        ' routines do nothing.
        If bCompile_Special Or (fFSVer <> 0) Then       'GPs must be processed for partitioning
            If bCompile_Special And nGroupSize > 0 Then
                'Limit any individual gp to the FSX max GP size or Group Size, whichever is less
                nPartitionSize = CSng(Math.Min(nGroupSize, FSX_PARTITION_SIZE))
            Else
                nPartitionSize = FSX_PARTITION_SIZE
            End If
            ' Example: the 100 m FSX limit becomes 1.5705E-05 rad.
            nPartitionSize = nPartitionSize * 1.5705214E-07F     'as an angle; the shape of a partition can vary with latitude
        Else                                                        'Creating separate and non-partitioned Generic Polys and/or Generic Lines asms
            nPartitionSize = -1
        End If

        'manage polys and lines
        For Each gp As Common.GP In listGP
            If gp.Group > nUserGroup Then nUserGroup = gp.Group
            If (gp.Type = 0) Or (gp.Type = 2) Then  'polys and line polys (RFs)
                nPolys += 1
                listGP_Polys.Add(gp)
                If (gp.BackWidth_M > 0) And (gp.BackTexture <> "") Then      'deal with any background GPs for RF or Generic Polys
                    'Turn the outline of this poly into a line, then partition it
                    listGP_Lines.Add(PolyOutline(gp))
                    ' The backing is partitioned right after it is added, then its extremes are
                    ' recomputed for grouping.
                    PartitionLine(listGP_Lines(listGP_Lines.Count - 1), nPartitionSize)
                    nPartitions_Lines += listGP_Lines.Item(listGP_Lines.Count - 1).Poly.Count
                    GetLatLonExtremes(listGP_Lines(listGP_Lines.Count - 1), -1)
                End If
                PartitionPoly(gp, nPartitionSize)
                nPartitions_Polys += gp.Poly.Count
            Else                                                    'not a poly; its in the line list
                If gp.LineType = "" Then        'generic lines
                    nLines_Generic += 1
                Else
                    nLines_Patterned += 1
                End If
                listGP_Lines.Add(gp)                                    'Generic or patterned line
                If (gp.BackWidth_M > 0) And (gp.BackTexture <> "") Then      'deal with any background GP for line based patterned lines
                    listGP_Lines.Add(LineBacking(gp))
                    PartitionLine(listGP_Lines(listGP_Lines.Count - 1), nPartitionSize)
                    nPartitions_Lines += listGP_Lines.Item(listGP_Lines.Count - 1).Poly.Count
                    GetLatLonExtremes(listGP_Lines(listGP_Lines.Count - 1), -1)
                End If
                PartitionLine(gp, nPartitionSize)
                nPartitions_Lines += gp.Poly.Count
            End If
            If bAbort Then Exit Sub
        Next
    End Sub


    ''' <summary>
    ''' Each frame is a quad whose edges 0-&gt;1 and 3-&gt;2 run along the line. A frame longer than
    ''' the partition size has its tail moved to a new frame inserted right after it. That frame is
    ''' checked on the next pass, so a long frame ends up in pieces of the partition size.
    ''' </summary>
    Private Sub PartitionLine(ByRef gp As Common.GP, ByVal nPartitionSize As Single)
        Dim i As Integer                'loop index for poly frames
        Dim nSize_Lon As Single
        Dim fLat As Double              'sign of direction, first edge
        Dim fLon As Double              'sign of direction, second edge
        Dim gp_q As Double              'latitude span of the first edge
        Dim gp_q2 As Double             'latitude span of the second edge
        Dim gp_w As Double              'longitude span of the first edge
        Dim gp_w2 As Double             'longitude span of the second edge
        Dim nCos As Double              'cosine of the latitude at middle
        Dim width As Double
        Dim height As Double
        Dim q As Common.Vertex
        Dim r As Common.Vertex
        Dim p As Common.Poly
        Dim bSplitLaterally As Boolean
        Dim bOverLimit As Boolean
        Dim poly As New List(Of Common.Vertex)

        i = 0
        If nPartitionSize > 0 Then
            Do While i < gp.Poly.Count
                nSize_Lon = nPartitionSize      'reset loop variable

                'each "i" is a frame
                poly = gp.Poly(i).Vertex
                ' Needs at least four vertices in every frame.
                gp_q = poly(1).Lat - poly(0).Lat
                gp_q2 = poly(2).Lat - poly(3).Lat
                height = Math.Max(Math.Abs(gp_q), Math.Abs(gp_q2))
                nCos = Math.Cos((poly(0).Lat + poly(1).Lat) / 2.0)       'latitude at middle
                gp_w = poly(1).Lon - poly(0).Lon
                gp_w2 = poly(2).Lon - poly(3).Lon
                width = Math.Max(Math.Abs(gp_w), Math.Abs(gp_w2)) * nCos

                ' The longer side is the one cut, with longitude scaled by cos(latitude) so both
                ' sides are in comparable units.
                bSplitLaterally = height > width                'the orientation determines which side to be split
                If bSplitLaterally Then
                    bOverLimit = height > nSize_Lon
                    If bOverLimit Then
                        fLat = Math.Sign(gp_q)
                        fLon = Math.Sign(gp_q2)
                    End If
                Else
                    bOverLimit = width > nSize_Lon
                    ' Converts the limit to longitude. Example: 1.5705E-05 rad at latitude 0.8 rad
                    ' becomes 2.254E-05 rad.
                    nSize_Lon /= CSng(nCos)
                    If bOverLimit Then
                        fLat = Math.Sign(gp_w)
                        fLon = Math.Sign(gp_w2)
                    End If
                End If
                If bOverLimit Then                       'split at the partition limit
                    q = SplitLineEdge(poly(0), poly(1), bSplitLaterally, nSize_Lon * fLat)
                    r = SplitLineEdge(poly(3), poly(2), bSplitLaterally, nSize_Lon * fLon)
                    p = New Common.Poly
                    p.Vertex.Add(New Common.Vertex(q.Lat, q.Lon, q.U, q.V))
                    p.Vertex.Add(poly(1))
                    p.Vertex.Add(poly(2))
                    p.Vertex.Add(New Common.Vertex(r.Lat, r.Lon, r.U, r.V))
                    gp.Poly.Insert(i + 1, p)
                    ' The shortened frame now ends at the new vertices, and the tail frame shares
                    ' these same vertex objects.
                    poly(1) = p.Vertex(0)
                    poly(2) = p.Vertex(3)
                End If
                i += 1
            Loop
        End If
    End Sub

    ''' <summary>
    ''' Returns the point nLimit (signed) along the edge from V0 in latitude or longitude, with the
    ''' other coordinate and U, V interpolated by the same fraction. Example: V0.Lat 0, V1.Lat
    ''' 4.0E-05 and nLimit 1.0E-05 give d = 0.25.
    ''' </summary>
    Private Function SplitLineEdge(ByRef V0 As Common.Vertex, ByRef V1 As Common.Vertex, bLat As Boolean, nLimit As Double) As Common.Vertex
        Dim d As Double                                           'fraction of FirstPoint to nextPoint along a vector 
        Dim fLat As Double                                        'lattitude of split between this and previous segment
        Dim fLon As Double                                        'longitude of split between this and previous segment

        If bLat Then
            'Split laterally
            d = nLimit / (V1.Lat - V0.Lat)
            fLat = V0.Lat + nLimit
            fLon = V0.Lon + ((V1.Lon - V0.Lon) * d)       'where we got to, as a fraction
        Else
            'Split longitudinally
            d = nLimit / (V1.Lon - V0.Lon)
            fLat = V0.Lat + ((V1.Lat - V0.Lat) * d)       'where we got to, as a fraction
            fLon = V0.Lon + nLimit
        End If

        Return New Common.Vertex(fLat, fLon, 0, 0, CSng(V0.U + ((V1.U - V0.U) * d)), CSng(V0.V + ((V1.V - V0.V) * d)))

    End Function

    ''' <summary>
    ''' Longitude cuts are made first, then latitude. Frames created by a cut are appended and Count
    ''' is re-read on every pass, so the new frames are cut too.
    ''' </summary>
    Private Sub PartitionPoly(ByVal gp As Common.GP, ByVal nPartitionSize As Single)
        Dim i As Integer

        If nPartitionSize > 0 Then
            i = 0
            Do While i < gp.Poly.Count 'frames could be inserted during processing
                SplitPoly(gp.Poly, i, False, nPartitionSize)
                i += 1
            Loop

            i = 0
            Do While i < gp.Poly.Count
                SplitPoly(gp.Poly, i, True, nPartitionSize)
                i += 1
            Loop
        End If
    End Sub


    ''' <summary>
    ''' Cuts frame iP at nLimit, one partition size east (or north) of its lowest vertex. The part
    ''' within the limit stays at index iP, and each excursion beyond it becomes a separate frame
    ''' appended to listPoly.
    ''' </summary>
    Private Sub SplitPoly(ByRef listPoly As List(Of Common.Poly), ByVal iP As Integer, ByVal bLat As Boolean, ByVal nPartitionSize As Single)
        Dim i As Integer
        Dim iMin As Integer
        Dim nLimit As Double
        Dim Poly As New Common.Poly
        Dim nextPoly As New Common.Poly
        Dim bOverLimit As Boolean

        ' The perimeter walk below relies on counter-clockwise vertex order.
        If Not PolyWindingIsCCW_LL(listPoly.Item(iP).Vertex) Then RewindPoly(listPoly.Item(iP).Vertex)
        iMin = 0
        'Get the parititioning limit for this step

        If bLat Then
            For i = 1 To listPoly.Item(iP).Vertex.Count - 1
                If listPoly.Item(iP).Vertex.Item(i).Lat < listPoly.Item(iP).Vertex.Item(iMin).Lat Then iMin = i    'from the last partitioning run
            Next
            nLimit = listPoly.Item(iP).Vertex.Item(iMin).Lat + nPartitionSize
        Else
            For i = 1 To listPoly.Item(iP).Vertex.Count - 1
                If listPoly.Item(iP).Vertex.Item(i).Lon < listPoly.Item(iP).Vertex.Item(iMin).Lon Then iMin = i
            Next
            ' The longitude limit is widened by 1/cos of the westmost vertex's latitude.
            nLimit = listPoly.Item(iP).Vertex.Item(iMin).Lon + (nPartitionSize / Math.Cos(listPoly.Item(iP).Vertex.Item(iMin).Lat))
        End If
        'tag for OverLimit
        bOverLimit = False

        For Each v As Common.Vertex In listPoly.Item(iP).Vertex
            If (bLat And (v.Lat > nLimit)) OrElse ((Not bLat) And (v.Lon > nLimit)) Then
                v.Flag = 1              'flagged for partitioning
                bOverLimit = True
            Else
                v.Flag = -1
            End If
        Next

        ' If no vertex passes the limit, the frame is left unchanged.
        If bOverLimit Then
            ' The lowest vertex is always within the limit. Step back from it to the nearest
            ' over-limit vertex, then forward one, to reach the first in-limit vertex after a
            ' crossing.
            Do While listPoly(iP).Vertex(iMin).Flag < 0
                iMin -= 1
                If iMin < 0 Then iMin = listPoly.Item(iP).Vertex.Count - 1      'tracking backwards one step
            Loop
            iMin += 1                           'go back up one step, into the next ascending edge
            ' Rotate the list to start at that vertex. The closing edge into it then gives the
            ' first cut point.
            If iMin >= listPoly.Item(iP).Vertex.Count Then iMin = 0                                             'cicle back to the beginning

            'reorder so that it does wrap-around along iMin
            listPoly.Item(iP).Vertex.AddRange(listPoly.Item(iP).Vertex.GetRange(0, iMin))
            listPoly.Item(iP).Vertex.RemoveRange(0, iMin)

            'Get the initial insert along the South or West
            Poly.Vertex.Add(SplitPolyEdge(listPoly.Item(iP).Vertex(listPoly.Item(iP).Vertex.Count - 1), listPoly.Item(iP).Vertex(0), nLimit, bLat))

            'go up around the perimiter, moving vertices <= nLimit into poly and the others into nextPoly
            Do While listPoly.Item(iP).Vertex.Count > 0
                ' In-limit vertices go to Poly. Leaving the limit adds one cut point to both Poly
                ' and a new nextPoly, and re-entering adds the return cut point, which ends that
                ' excursion.
                If listPoly.Item(iP).Vertex.Item(0).Flag < 0 Then         'to Poly
                    If nextPoly.Vertex.Count > 0 Then      'entering the upper straw
                        nextPoly.Vertex.Add(SplitPolyEdge(nextPoly.Vertex.Item(nextPoly.Vertex.Count - 1), listPoly.Item(iP).Vertex.Item(0), nLimit, bLat))
                        ' Compare the return cut point with the span between Poly's first and last
                        ' points: longitude for latitude cuts, latitude for longitude cuts. If it
                        ' falls outside, the excursion's vertices go back into the source frame
                        ' and the walk stops.
                        If ((bLat = True) And ((nextPoly.Vertex.Item(nextPoly.Vertex.Count - 1).Lon < Poly.Vertex.Item(0).Lon) OrElse (nextPoly.Vertex.Item(nextPoly.Vertex.Count - 1).Lon > Poly.Vertex.Item(Poly.Vertex.Count - 1).Lon))) OrElse ((bLat = False) AndAlso ((nextPoly.Vertex.Item(nextPoly.Vertex.Count - 1).Lat > Poly.Vertex.Item(0).Lat) OrElse (nextPoly.Vertex.Item(nextPoly.Vertex.Count - 1).Lat < Poly.Vertex.Item(Poly.Vertex.Count - 1).Lat))) Then
                            'see if the insert is crossing over; if so, we are done
                            listPoly.Item(iP).Vertex.InsertRange(0, nextPoly.Vertex.GetRange(0, nextPoly.Vertex.Count - 1))
                            nextPoly = New Common.Poly
                            listPoly.Item(iP).Vertex.Add(Poly.Vertex.Item(0))
                            Exit Do       'last entry into nextPoly from main
                        Else
                            ' Otherwise the excursion is complete and becomes its own frame at the
                            ' end of listPoly.
                            Poly.Vertex.Add(nextPoly.Vertex.Item(nextPoly.Vertex.Count - 1))      'Copy last nextPoly addition to poly
                            listPoly.Add(nextPoly)                                              'now the top poly is in the list
                            nextPoly = New Common.Poly
                        End If
                    End If
                    'From here on, add the vertex we saved to poly
                    Poly.Vertex.Add(listPoly.Item(iP).Vertex.Item(0))            'Still Defined!!
                Else                                                        'Already over the threshold
                    If nextPoly.Vertex.Count = 0 Then       'starting the upper straw
                        nextPoly.Vertex.Add(SplitPolyEdge(Poly.Vertex.Item(Poly.Vertex.Count - 1), listPoly.Item(iP).Vertex.Item(0), nLimit, bLat))
                        Poly.Vertex.Add(nextPoly.Vertex.Item(0))
                    End If
                    nextPoly.Vertex.Add(listPoly.Item(iP).Vertex.Item(0))                       'to nextPoly
                End If
                listPoly.Item(iP).Vertex.RemoveAt(0)

            Loop

            'All under-limit vertices should now be in poly
            'All over-limit vertices are now in nextPoly
            If listPoly.Item(iP).Vertex.Count = 0 Then listPoly.RemoveAt(iP)       'lost gp exhausted its last frame
            ' The in-limit part takes index iP. Any vertices left in the source frame move up one
            ' index and are cut again on a later pass.
            listPoly.Insert(iP, Poly)

            If nextPoly.Vertex.Count > 0 Then
                ' The last excursion is closed with Poly's first cut point.
                nextPoly.Vertex.Add(Poly.Vertex.Item(0))
                listPoly.Add(nextPoly)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the point where edge V0-&gt;V1 crosses latitude or longitude nLimit, with U and V
    ''' interpolated by the same fraction. Example: V0.Lon 0, V1.Lon 2.0E-05 and nLimit 5.0E-06 give
    ''' a proportion of 0.25.
    ''' </summary>
    Private Function SplitPolyEdge(ByRef V0 As Common.Vertex, ByRef V1 As Common.Vertex, ByVal nLimit As Double, ByVal bLat As Boolean) As Common.Vertex
        Dim nLat As Double          'lattitude of split between this and previous segment
        Dim nLon As Double          'longitude of split between this and previous segment
        Dim nProportion As Double   'fraction of FirstPoint to nextPoint along a vector 

        If bLat Then
            nLat = nLimit
            nProportion = (nLimit - V0.Lat) / (V1.Lat - V0.Lat)
            nLon = V0.Lon + ((V1.Lon - V0.Lon) * nProportion)       'where we got to, as a fraction
        Else
            nProportion = (nLimit - V0.Lon) / (V1.Lon - V0.Lon)
            nLat = V0.Lat + ((V1.Lat - V0.Lat) * nProportion)       'where we got to, as a fraction
            nLon = nLimit
        End If

        Return New Common.Vertex(nLat, nLon, 0, 0, CSng(V0.U + ((V1.U - V0.U) * nProportion)), CSng(V0.V + ((V1.V - V0.V) * nProportion)))
    End Function

End Class
