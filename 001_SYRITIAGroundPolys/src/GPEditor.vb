' Opens the ground-poly editor for one object passed in as an array of text lines, or processes
' the object silently when its type is -1. Open makes sure working copies of the texture folders
' and the texture and line definition files exist, then parses the header and the "lat|lon" vertex
' lines into the Shared gpObj and PosnFromSYRITIA. In silent mode it recomputes UVs against the
' named texture and writes the object back through the ByRef array. Otherwise it shows a modal
' GPEditor. Nearly all editor state lives in Shared fields, so it outlives each dialog and must be
' reset at the start of Open.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Math
Imports System.Threading
Imports ASToFra.Coordinates
Imports ASToFra.ObjectModel3D
Imports Common
Imports ShadowEditor
Imports Settings_Editor_App
Imports Settings_Editor_App.IniIO
Imports Settings_Editor_App.My
Imports Settings_Editor_App.Settings_Editor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class GPEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the dialog that Open creates; it is replaced by a new instance each time the editor is
    ''' shown.
    ''' </summary>
    Private Shared frmGPEditor As GPEditor = Nothing
    ''' <summary>
    ''' Lower bound that also seeds nClientWidth and nClientHeight before any layout runs.
    ''' </summary>
    Private Const MIN_CLIENT_SIZE As Integer = 50

    ''' <summary>
    ''' Entry names for editor settings: dimension units, UV display format, initial window size and
    ''' start position, and default layer.
    ''' </summary>
    Private Const INI_DIM_FT As String = "Use Ft. for Dimensions"
    Private Const INI_UV_DECIMAL As String = "Show UVs as Decimal"
    Private Const INI_WIDTH As String = "Initial Width"
    Private Const INI_HEIGHT As String = "Initial Height"
    Private Const INI_STARTUP_X As String = "Startup X"
    Private Const INI_STARTUP_Y As String = "Startup Y"
    Private Const INI_DEFAULT_LAYER As String = "Default Layer"

    Private Const INI_ As String = ""

    Private Const BDR As Integer = 40

    Private Const MOUSE_BREAKOUT As Integer = 3
    Private Const SELECTSIZE_MIN As Integer = 3
    Private Const MAX_PREVIEW_SIZE As Integer = 256

    ''' <summary>
    ''' These view and interaction flags are Shared, so they keep their values between dialogs
    ''' unless code resets them.
    ''' </summary>
    Private Shared tmrStartUp As New System.Windows.Forms.Timer
    Private Shared bStartup As Boolean = True
    Private Shared bResize_H As Boolean
    Private Shared bResize_V As Boolean
    Private Shared bResize As Boolean
    Private Shared bBreakout As Boolean
    Private Shared ptCenter As PointF
    Private Shared bCTRL As Boolean
    Private Shared tmrZoom As New System.Windows.Forms.Timer
    Private Shared nTimedZoomCount As Integer
    Private Shared nZoom As Double = 1
    Private Shared nZoom_Old As Double = 1
    ''' <summary>
    ''' Starts at Double.MaxValue, so zoom has no effective upper limit until something assigns a
    ''' real maximum.
    ''' </summary>
    Private Shared nZoom_Max As Double = Double.MaxValue
    Private Shared bSelectBox As Boolean = False
    Private Shared bDrag_H As Boolean = False
    Private Shared bDrag_V As Boolean = False
    Private Shared bDrag As Boolean = False
    Private Shared bRotate As Boolean = False

    Private Shared nWidth_MaterialName_Max As Integer
    Private Shared nWidth_TextureName_Max As Integer
    Private Shared nWidth_LineTypeName_Max As Integer
    Private Shared bNoShow As Boolean = False
    Private Shared imageTexture As Bitmap = Nothing

    Private Shared sizeTextureImage_P As SizeF
    Private Shared sizeTexture_M As SizeF
    Private Shared ptTexture As PointF
    Private Shared colorLINES As Color = Color.Black
    Private Shared colorSELECTED As Color = Color.Red
    Private Shared colorUNSELECTED As Color = Color.Green
    Private Shared colorTRIANGLES As Color = Color.CornflowerBlue
    Private Shared colorBACKGROUND As Color = SystemColors.ControlLightLight
    Private Shared colorREFLINES As Color = Color.Gray
    Private Shared listTriangle As New List(Of Triangle)
    Private Shared listVertex_LatLon() As PointF = {}
    ''' <summary>
    ''' List of GP objects kept alongside the working object gpObj.
    ''' </summary>
    Private Shared listUndo As New List(Of GP)
    ''' <summary>
    ''' Working object, rebuilt by every call to Open and filled from the incoming lines.
    ''' </summary>
    Private Shared gpObj As New GP
    Private Shared gpRef As New GP
    ''' <summary>
    ''' True when non-blank lines follow the vertex list, so the whole stored object is parsed and
    ''' not just its outline.
    ''' </summary>
    Private Shared bEdit As Boolean
    Private Shared polys_Save As New List(Of Poly)
    ''' <summary>
    ''' Vertex positions parsed from the incoming lines, in input order; cleared on each Open.
    ''' </summary>
    Private Shared PosnFromSYRITIA As New List(Of Geography.LatLon)
    ''' <summary>
    ''' Open's result: 1 when silent UV update and validation both succeed, 0 by default or on any
    ''' error, and -1 when the user cancels.
    ''' </summary>
    Private Shared fSaved As Integer
    Private Shared nLineLength_Max As Double
    Private Shared nDefaultLayer As Integer
    Private Shared iMouseOverItem_LineType As Integer
    Private Shared bUndimensionedLine As Boolean = False
    Private Shared sTracker As String = ""
    Private Shared sTTImage_TextureName As String
    Private Shared sTTImage_LineType As String

    Private WithEvents sb_H As New HScrollBar
    Private WithEvents sb_V As New VScrollBar
    Private WithEvents tt As New ToolTip
    Private nClientWidth As Integer = MIN_CLIENT_SIZE
    Private nClientHeight As Integer = MIN_CLIENT_SIZE
    Private iCB As Integer = -1


    Private imageTT As Bitmap
    Private bmpImage As Bitmap
    Private bmpBG As Bitmap

    Private xMouse As Integer
    Private yMouse As Integer
    Private xMouse_Captured As Integer
    Private yMouse_Captured As Integer

    Private oMouseOver As Button = Nothing
    Private iCaptured As Integer
    Private iCaptured_Poly As Integer
    Private sCursorPos As String
    Private iCaptured_MouseOffset_X As Integer
    Private iCaptured_MouseOffset_Y As Integer
    Private xMouse_Start As Integer
    Private yMouse_Start As Integer
    Private Shared bFixedCoverage As Boolean = False
    Private Shared bNot24Bit As Boolean = False

    Private Const ZOOM_AMOUNT As Single = 0.25

    '  required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTexture_Back As System.Windows.Forms.Label
    Friend WithEvents gbZoom As System.Windows.Forms.GroupBox
    Friend WithEvents gbColor As System.Windows.Forms.GroupBox
    Friend WithEvents gbFlip As System.Windows.Forms.GroupBox
    Friend WithEvents gbRotate As System.Windows.Forms.GroupBox
    Friend WithEvents gbResize As System.Windows.Forms.GroupBox
    Friend WithEvents gbDrag As System.Windows.Forms.GroupBox
    Friend WithEvents tbTextureSize_X As System.Windows.Forms.TextBox
    Friend WithEvents tbTextureSize_Y As System.Windows.Forms.TextBox
    Friend WithEvents lblTextureSize_Y As System.Windows.Forms.Label
    Friend WithEvents lblTextureSize As System.Windows.Forms.Label
    Friend WithEvents cbLineType As System.Windows.Forms.ComboBox
    Friend WithEvents lblLineType As System.Windows.Forms.Label
    Friend WithEvents btnColor_BG As System.Windows.Forms.Button
    Friend WithEvents btnDefaultLayer As System.Windows.Forms.Button
    Friend WithEvents lblGroup As System.Windows.Forms.Label
    Friend WithEvents tbGroup As System.Windows.Forms.TextBox
    Friend WithEvents cbMaterial As System.Windows.Forms.ComboBox
    Friend WithEvents lblMaterial As System.Windows.Forms.Label
    Friend WithEvents chkTile As System.Windows.Forms.CheckBox
    Friend WithEvents btnSelectAll As System.Windows.Forms.Button

    Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Long) As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Expects data(0) = ID, data(1) = type, data(2) = layer, data(3) = vertex count, then one
    ''' "lat|lon" line per vertex. ByRef because silent mode replaces the array with
    ''' gpObj.toStringArray. Returns fSaved.
    ''' </summary>
    Friend Shared Function Open(ByRef data() As String) As Integer

        Dim sMsg As String = ""
        Dim data_Split() As String
        Dim nVertexCount As Integer
        Dim iVertex As Integer
        Dim lat As Double
        Dim lon As Double
        Dim iTexture As Integer
        Dim i As Integer

        ' fSaved is Shared and would keep the previous call's value, so it is cleared first; gpObj
        ' and PosnFromSYRITIA are likewise reset further down.
        fSaved = 0
        bNoShow = False
        ' The mipped base set is preferred over the plain base set. Nothing is copied when the
        ' working Textures folder already exists, so user changes there are kept.
        If Not FolderExists(Application.StartupPath & "\Textures") Then
            If FolderExists(Application.StartupPath & "\Textures_Base_Mipped") Then
                CopyFolder(Application.StartupPath & "\Textures_Base_Mipped", Application.StartupPath & "\Textures", True)
            ElseIf FolderExists(Application.StartupPath & "\Textures_Base") Then
                CopyFolder(Application.StartupPath & "\Textures_Base", Application.StartupPath & "\Textures", True)
            End If
        End If

        ' As with the textures, each working copy is made only when it is missing, so an existing
        ' file or folder is never overwritten.
        If Not FolderExists(Application.StartupPath & "\Textures_Dpy") And FolderExists(Application.StartupPath & "\Textures_Dpy_Base") Then
            CopyFolder(Application.StartupPath & "\Textures_Dpy_Base", Application.StartupPath & "\Textures_Dpy", True)
        End If
        If Not FileExists(Application.StartupPath & "\Texture_Def.txt") And FileExists(Application.StartupPath & "\Texture_Def_Base.txt") Then
            CopyFile(Application.StartupPath & "\Texture_Def_Base.txt", Application.StartupPath & "\Texture_Def.txt", True)
        End If
        If Not FileExists(Application.StartupPath & "\Lines_Def.txt") And FileExists(Application.StartupPath & "\Lines_Def_Base.txt") Then
            CopyFile(Application.StartupPath & "\Lines_Def_Base.txt", Application.StartupPath & "\Lines_Def.txt", True)
        End If

        gpObj = New GP
        ' Five lines is the minimum (four header lines plus one vertex), and the vertex count must
        ' parse. Anything else ends with "Invalid data" and a result of 0.
        If data IsNot Nothing AndAlso data.Count >= 5 AndAlso Integer.TryParse(data(3), nVertexCount) Then

            gpObj.ID = data(0)
            Integer.TryParse(data(1), gpObj.Type)           'define it as Linear vs Poly
            ' Type 1 is linear and 0 is a polygon. Type -1 sets bNoShow, so the object is
            ' processed without opening the editor.
            If gpObj.Type = 1 Or gpObj.Type = 0 Or gpObj.Type = -1 Then

                bNoShow = (gpObj.Type = -1)
                '  yes, assigning the ByRef value within gpObj.GP is intentional
                If Integer.TryParse(data(2), gpObj.Layer) And gpObj.Layer >= 5 And gpObj.Layer <= 62 Then
                    ' Finds the last non-blank line, so trailing empty lines do not count as extra
                    ' data.
                    i = data.GetUpperBound(0)
                    While i >= 0
                        If data(i).Trim <> "" Then Exit While
                        i -= 1
                    End While
                    bEdit = (i > 3 + nVertexCount)

                    PosnFromSYRITIA.Clear()
                    For iVertex = 4 To 3 + nVertexCount
                        data_Split = Split(data(iVertex), "|")
                        ' A bad vertex records the message but the loop carries on, so PosnFromSYRITIA
                        ' can hold fewer points than nVertexCount; any message set here stops all
                        ' later processing.
                        If data_Split.Count >= 2 AndAlso Double.TryParse(data_Split(0), lat) AndAlso Double.TryParse(data_Split(1), lon) Then
                            PosnFromSYRITIA.Add(New Geography.LatLon(lat, lon))
                        Else
                            sMsg = "Invalid vertex lat/lon"
                        End If
                    Next
                    Common.nScale_M = -1
                    If sMsg = "" Then
                        If bEdit Then
                            ' After the For loop, iVertex is 4 + nVertexCount, the first line past
                            ' the vertices, so parsing continues from there.
                            gpObj.fromStringArray(data, iVertex, sMsg, False)
                            ' Keeps only the parity of the type, so 3 becomes 1 and 2 becomes 0.
                            ' VB's Mod keeps the sign of the dividend, so -1 stays -1.
                            gpObj.Type = gpObj.Type Mod 2
                        End If
                    End If

                    If sMsg = "" Then
                        ' New outlines are always accepted. A parsed polygon must have exactly one
                        ' poly, and a parsed line needs at least two line positions.
                        If Not bEdit Or (gpObj.Type = 0 And gpObj.Poly.Count = 1) _
                                 Or (gpObj.Type = 1 And gpObj.LinePosn.Count >= 2) Then

                            MakeTextureList(listTexture, Not bNoShow, bNot24Bit)

                            GetLineDefs(listTexture)
                            If bNoShow Then
                                ' Case-insensitive search from the end of the list. If nothing
                                ' matches, or the list is empty, the loop leaves iTexture at -1.
                                For iTexture = listTexture.Count - 1 To 0 Step -1
                                    If listTexture(iTexture).Name.Equals(gpObj.Texture, StringComparison.OrdinalIgnoreCase) Then Exit For
                                Next
                                If iTexture >= 0 Then
                                    If gpObj.Type = 0 Then
                                        If UpdatePolyUVs(iTexture) AndAlso ValidatePolyUVs(gpObj.Poly(0)) Then
                                            fSaved = 1
                                        Else
                                            fSaved = 0
                                        End If
                                    Else
                                        ' As for a polygon, the updated polys are validated only
                                        ' if the UV update succeeded.
                                        If UpdateLineUVs(iTexture) AndAlso ValidatePolyUVs(gpObj.Poly(0)) Then
                                            fSaved = 1
                                        Else
                                            fSaved = 0
                                        End If
                                    End If
                                Else
                                    fSaved = 0
                                End If
                                ' Shows the bounds in degrees. Yes clears bNoShow and opens the
                                ' editor. No keeps silent mode and returns 0. Cancel keeps silent
                                ' mode and returns -1.
                                If fSaved = 0 Then
                                    GetLatLonExtremes(gpObj, -1)
                                    Select Case MsgBox(MakeBoundsString(gpObj) & _
                                                                             "must be edited before it can be compiled in its current form/location." & vbCrLf & vbCrLf & _
                                                                                       "Do you want to edit it now?", vbYesNoCancel)
                                        Case MsgBoxResult.Yes
                                            bNoShow = False
                                        Case MsgBoxResult.Cancel
                                            fSaved = -1
                                    End Select
                                End If
                            End If

                            ' In silent mode the caller's array is replaced whatever fSaved is,
                            ' including after No or Cancel.
                            If bNoShow Then
                                data = gpObj.toStringArray
                            Else
                                If fSaved >= 0 Then
                                    frmGPEditor = New GPEditor()
                                    frmGPEditor.Showdialog()
                                End If
                            End If
                        Else
                            sMsg = "Data appears to be corrupted"
                        End If
                    End If

                Else
                    sMsg = "Invalid layer number"
                End If
            Else
                sMsg = "Invalid object type"
            End If

        Else
            sMsg = "Invalid data"
        End If

        ' In silent mode an error is not shown. Only gpObj's lat/lon extremes are recomputed, and
        ' fSaved stays 0.
        If sMsg <> "" Then
            If bNoShow Then
                GetLatLonExtremes(gpObj, -1)
            Else
                MsgBox(sMsg)
            End If
        End If

        Return fSaved

    End Function

    ''' <summary>
    ''' Builds the header of the bounds message from gp's extremes, which must already be set by
    ''' GetLatLonExtremes as both callers do. Radians are converted to degrees, e.g. 0.5 rad × 180/π
    ''' ≈ 28.648. The text ends in a blank line so the caller's question follows.
    ''' </summary>
    Private Shared Function MakeBoundsString(ByVal gp As GP) As String

        Return "Ground poly object bounded by:" & vbCrLf & vbCrLf & _
                                                    "    Latitude - min: " & (gp.latMin * (180 / PI)).ToString & "  max: " & (gp.latMax * (180 / PI)).ToString & vbCrLf & _
                                                    "    Longitude - min: " & (gp.lonMin * (180 / PI)).ToString & "  max: " & (gp.lonMax * (180 / PI)).ToString & vbCrLf & vbCrLf

    End Function

End Class
