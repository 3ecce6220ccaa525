' Handles mouse, wheel and button editing of a ground-polygon object on a picture box: picking and
' box-selecting vertices, then moving, rotating, resizing or flipping the selected (Flag) vertices
' in screen pixels. Every transform works on gpObj in place and calls UpdateUV after each vertex
' moves, so U/V stays tied to the texture rectangle at ptTexture with size sizeTextureImage_P.
' Rotate and resize pivot on the shared ptCenter, which the caller must set first through
' FindCenter. gpRef holds a deep copy taken when an operation starts, and UpdateTracker compares
' against it to build the readout. Zooming rescales the texture rectangle and every vertex about
' the picture-box centre.
Imports SYRITIA_GroundPolys.Common
Imports ASToFra.ObjectModel3D

Partial Friend Class GPEditor
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mirrors each selected vertex about the centre of the selection's bounding box, on X or Y
    ''' depending on which button raised the event. The undo snapshot is taken before any vertex
    ''' changes.
    ''' </summary>
    Private Sub mnuFlip_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFlip_H.Click, btnFlip_V.Click

        'UPDATE UNDO TO SAVE VERTICES
        SaveVerticesForUndo()

        'CALC CENTER
        Dim ptCenter As PointF = FindCenter(True)
        ClearFunctions()

        'FLIP OBJECT
        For Each polygon As Poly In gpObj.Poly
            For Each v As Vertex In polygon.Vertex
                If v.Flag Then
                    If sender Is btnFlip_H Then
                        ' Reflection across ptCenter.X: with a centre X of 100, a vertex at X 130
                        ' moves to 70, and one at 70 moves to 130.
                        v.X = ptCenter.X + ptCenter.X - v.X
                    ElseIf sender Is btnFlip_V Then
                        v.Y = ptCenter.Y + ptCenter.Y - v.Y
                    End If

                    'UPDATE UV
                    UpdateUV(v)
                End If
            Next
        Next

        RefreshData()

        'RESET OUR TEXTURE BUTTONS
        UpdateUVtbs()

        'CHECK LINETYPE
        CheckLineTypeGone()

        EnableControls()

        ' IIf returns Object, so ToString is needed to join the text.
        MsgBox("Object flipped " & IIf(sender Is btnFlip_H, "horizontally", "vertically").ToString)

        RefreshData()

        CheckLineTypeGone()

    End Sub

    ''' <summary>
    ''' A right click asks for an angle in degrees and rotates once. A left click toggles freehand
    ''' rotate mode, which pbData_MouseMove and the wheel then drive. The pivot comes from
    ''' FindCenter(False), the centre of the whole object rather than of the selection. gpRef is
    ''' captured so UpdateTracker can report the angle turned.
    ''' </summary>
    Private Sub mnuRotate_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnRotate_Freehand.MouseDown

        'UPDATE UNDO TO SAVE VERTICES
        SaveVerticesForUndo()

        'SETUP VARIABLES
        gpRef = gpObj.DeepCopy
        ptCenter = FindCenter(False)

        If e.Button = Windows.Forms.MouseButtons.Right Then
            'SHOW ROTATE DIALOG
            Dim nRotate As Single = ChangeEditor.Open("Rotate", "degrees")

            ' A result of zero is treated as False, so nothing rotates. For example, 90 degrees
            ' becomes about 1.5708 radians.
            If nRotate Then
                RotateObject(CSng(nRotate * (Math.PI / 180)))

            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then

            ' A second left click on the button leaves rotate mode. Entering it clears any other
            ' mode first.
            If bRotate Then
                bRotate = False
            Else
                ClearFunctions()
                bRotate = True
            End If

            RefreshData()
        End If

        EnableControls()

    End Sub

    ''' <summary>
    ''' Positive angles turn clockwise on screen because Y grows downward. So 90CW uses +π/2, 90CCW
    ''' uses −π/2, and 180 uses π, all about the centre of the whole object.
    ''' </summary>
    Private Sub btnRotate_Fixed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRotate_90CW.Click, btnRotate_90CCW.Click, btnRotate_180.Click

        'SAVE PREVIOUS OBJECT
        gpRef = gpObj.DeepCopy
        SaveVerticesForUndo()
        ptCenter = FindCenter(False)

        'BREAK OUT OF BUTTON FUNCTIONS
        ClearFunctions()

        'DETERMINE WHICH BUTTON CLICKED
        Dim kAngle As Double
        If sender Is btnRotate_90CW Then
            kAngle = Math.PI / 2
        ElseIf sender Is btnRotate_90CCW Then
            kAngle = -Math.PI / 2
        ElseIf sender Is btnRotate_180 Then
            kAngle = Math.PI
        End If

        'ROTATE OBJECT
        RotateObject(CSng(kAngle))

        UpdateUVtbs()
        RefreshData()
    End Sub

    ''' <summary>
    ''' Each wheel event turns the selection by 5 degrees, or 0.5 degrees with Alt alone, in the
    ''' direction of the delta's sign. The pivot is whatever ptCenter already holds from entering
    ''' rotate mode.
    ''' </summary>
    Private Sub RotateObject_MouseWheel(ByVal eDelta As Integer)

        'SETUP VARIABLES
        FindCenter(True)
        Dim nRotate As Single = CSng(5 * Math.PI / 180) 'Default to 5 degrees
        ' This is an exact comparison, so Alt combined with another modifier keeps the normal
        ' speed.
        If ModifierKeys = Keys.Alt Then nRotate /= 10 'At 1/10 speed with ALT pressed

        RotateObject(nRotate * Math.Sign(eDelta))

        UpdateUVtbs()
        UpdateTracker()
        RefreshData()

    End Sub

    ''' <summary>
    ''' Converts each selected vertex to polar form about ptCenter, adds nRotate radians, and
    ''' converts back. For example, with the centre at (0,0), a vertex at (10,0) rotated by π/2
    ''' lands at (0,10), directly below the centre on screen.
    ''' </summary>
    Private Sub RotateObject(ByVal nRotate As Double)
        'ROTATE OBJECT
        Dim nRadius, nTheta As Double
        For Each polygon As Poly In gpObj.Poly
            For Each v As Vertex In polygon.Vertex
                If v.Flag Then
                    Dim nX As Single = v.X - ptCenter.X
                    nRadius = v.Y - ptCenter.Y
                    nRadius = Math.Sqrt(nX * nX + nRadius * nRadius)

                    ' CalcTheta gives the vertex's current angle in radians, from −π to π.
                    nTheta = CalcTheta(v.X, v.Y, ptCenter.X, ptCenter.Y)

                    nTheta += nRotate

                    'REPOSITION X/Y
                    If nRadius <> 0 Then
                        v.X = CSng(ptCenter.X + nRadius * (Math.Cos(nTheta)))
                        v.Y = CSng(ptCenter.Y + nRadius * (Math.Sin(nTheta)))
                    End If

                    'UPDATE U/V
                    UpdateUV(v)
                End If
            Next
        Next

        CheckLineTypeGone()

    End Sub

    ''' <summary>
    ''' Each wheel notch scales by 1.05 or 0.95, or by 1.005 or 0.995 with Alt. The step is applied
    ''' along X only, Y only, or both, depending on the active resize mode.
    ''' </summary>
    Private Sub ResizeObject_MouseWheel(ByVal eDelta As Integer)

        'SETUP VARIABLES
        FindCenter(True)
        Dim nQty As Single = 5 * Math.Sign(eDelta) 'Default % resize to 5%
        If ModifierKeys = Keys.Alt Then nQty /= 10 'At 1/10 speed with ALT pressed
        ' Converts the percentage to a factor: 5 becomes 1.05 and −0.5 becomes 0.995.
        nQty = 1 + nQty / 100

        If bResize_H Then
            ResizeObject(nQty, 1)
        ElseIf bResize_V Then
            ResizeObject(1, nQty)
        Else
            ResizeObject(nQty, nQty)
        End If

        UpdateUVtbs()
        UpdateTracker()
        RefreshData()

    End Sub

    ''' <summary>
    ''' Computes one incremental scale step per mouse move. In horizontal or vertical mode the
    ''' factor moves the captured vertex onto the mouse coordinate, clamped to between 0.5 and 2.
    ''' For example, with a centre X of 100, a vertex X of 150 and a mouse X of 200, the factor is
    ''' 100/50 = 2. Uniform mode uses the ratio of the current and previous mouse distances from the
    ''' centre, without clamping.
    ''' </summary>
    Private Sub ResizeObject_Mouse(ByVal xMouse_To As Integer, ByVal yMouse_To As Integer, ByVal xMouse_From As Integer, ByVal yMouse_From As Integer, ByVal iV As Integer, ByVal iPoly As Integer)

        'GET SCALING FACTOR
        Dim kResize_X As Single = 1, kResize_Y As Single = 1
        If bResize_H = True And gpObj.Poly(iPoly).Vertex(iV).X - ptCenter.X <> 0 Then
            ' If the mouse crosses to the other side of the centre, the ratio goes negative and
            ' the clamp turns it into 0.5, so the shape never mirrors.
            kResize_X = CSng(Math.Min(Math.Max((xMouse_To - ptCenter.X) / (gpObj.Poly(iPoly).Vertex(iV).X - ptCenter.X), 0.5), 2))
            kResize_Y = 1

        ElseIf bResize_V And ptCenter.Y - gpObj.Poly(iPoly).Vertex(iV).Y <> 0 Then
            kResize_X = 1
            ' Both differences are taken as centre minus point, so the sign convention matches the
            ' horizontal case.
            kResize_Y = CSng(Math.Min(Math.Max((ptCenter.Y - yMouse_To) / (ptCenter.Y - gpObj.Poly(iPoly).Vertex(iV).Y), 0.5), 2))

        ElseIf bResize Then
            Dim x_Old, y_Old, x_New, y_New As Single
            x_Old = xMouse_To - ptCenter.X
            y_Old = yMouse_To - ptCenter.Y
            x_New = xMouse_From - ptCenter.X
            y_New = yMouse_From - ptCenter.Y

            kResize_X = CSng(Math.Sqrt(x_Old * x_Old + y_Old * y_Old) / Math.Sqrt(x_New * x_New + y_New * y_New))
            kResize_Y = kResize_X
        End If

        ResizeObject(kResize_X, kResize_Y)

    End Sub

    ''' <summary>
    ''' Scales each selected vertex's offset from ptCenter. With the centre at (100,100) and factors
    ''' (2,1), a vertex at (120,130) moves to (140,130).
    ''' </summary>
    Private Sub ResizeObject(ByVal kResize_X As Single, ByVal kResize_Y As Single)
        For Each polygon As Poly In gpObj.Poly
            For Each v As Vertex In polygon.Vertex
                If v.Flag Then

                    v.X = CSng((v.X - ptCenter.X) * kResize_X) + ptCenter.X
                    v.Y = CSng((v.Y - ptCenter.Y) * kResize_Y) + ptCenter.Y

                    UpdateUV(v)

                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Shifts the selected vertices by a whole-pixel offset. Mouse-move callers pass the change
    ''' since the previous move event, so the drag builds up step by step.
    ''' </summary>
    Private Sub DragObject(ByVal nX As Integer, ByVal nY As Integer)

        For Each polygon As Poly In gpObj.Poly
            For Each v As Vertex In polygon.Vertex
                If v.Flag Then
                    v.X += nX
                    v.Y += nY

                    UpdateUV(v)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Returns the middle of the axis-aligned bounding box of all vertices, or of only the flagged
    ''' ones. This is not the average of the points. If nothing matches, the extremes stay at
    ''' Single.MinValue and MaxValue, which sum to 0, so the result is (0,0).
    ''' </summary>
    Private Function FindCenter(ByVal bSelected As Boolean) As PointF
        Dim ptCenter As New PointF

        'FIND EDGES
        Dim xMax As Single = Single.MinValue, xMin As Single = Single.MaxValue, yMax As Single = Single.MinValue, yMin As Single = Single.MaxValue

        For Each polygon As Poly In gpObj.Poly
            For Each v As Vertex In polygon.Vertex
                If bSelected = False OrElse v.Flag = True Then
                    xMax = Math.Max(v.X, xMax)
                    xMin = Math.Min(v.X, xMin)
                    yMax = Math.Max(v.Y, yMax)
                    yMin = Math.Min(v.Y, yMin)
                End If
            Next
        Next

        ptCenter.X = (xMax + xMin) / 2
        ptCenter.Y = (yMax + yMin) / 2
        Return ptCenter

    End Function

    ''' <summary>
    ''' A left click picks a colour from the dialog. A right click restores that colour's default.
    ''' NewBG redraws in every case, including when the dialog is cancelled.
    ''' </summary>
    Private Sub btnColor_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles btnColor_Vertices_Sel.MouseDown, btnColor_Lines.MouseDown, btnColor_Vertices_Unsel.MouseDown, btnColor_BG.MouseDown

        'DIALOG
        Dim dlg As New ColorDialog

        If e.Button = Windows.Forms.MouseButtons.Left Then
            'LEFT-CLICK?  CHOOSE A COLOR
            If dlg.ShowDialog = System.Windows.Forms.DialogResult.OK Then

                'CHANGE COLOR
                If sender Is btnColor_Lines Then
                    colorLINES = dlg.Color

                ElseIf sender Is btnColor_Vertices_Sel Then
                    colorSELECTED = dlg.Color

                ElseIf sender Is btnColor_Vertices_Unsel Then
                    colorUNSELECTED = dlg.Color

                ElseIf sender Is btnColor_BG Then
                    colorBACKGROUND = dlg.Color

                End If

            End If

        ElseIf e.Button = Windows.Forms.MouseButtons.Right Then
            'RIGHT-CLICKED?  RESET COLOR
            If sender Is btnColor_Lines Then
                colorLINES = Color.Black

            ElseIf sender Is btnColor_Vertices_Sel Then
                colorSELECTED = Color.Red


            ElseIf sender Is btnColor_Vertices_Unsel Then
                colorUNSELECTED = Color.Green

            ElseIf sender Is btnColor_BG Then
                colorBACKGROUND = SystemColors.ControlLightLight

            End If

        End If

        NewBG()
    End Sub

    ''' <summary>
    ''' Applies only to Type 1 objects that have a line pattern chosen. It works out, in screen
    ''' pixels, the band the pattern occupies on the texture. It then clears the pattern if any
    ''' polygon's edge midpoints fall outside that band.
    ''' </summary>
    Private Sub CheckLineTypeGone()
        'SEE IF OUR PATTERN IS GONE
        If gpObj.Type = 1 And cbLineType.SelectedIndex >= 0 Then
            'ONLY CHECK PATTERNS ON LINES

            Dim iPoly As Integer, lColl As Integer, lColl2 As Integer, bVertical As Boolean
            Dim vLine_H1 As Integer, vLine_H2 As Integer
            Dim kScale As Single

            With listTexture(cbTexture_Main.SelectedIndex).LineDefs(cbLineType.SelectedIndex)
                ' When UV.Y is zero or more, the pattern is a horizontal strip and the Y
                ' coordinates are tested. Otherwise it is a vertical strip and the X coordinates
                ' are tested.
                bVertical = CBool(.UV.Y >= 0)

                If bVertical Then
                    kScale = CSng(sizeTextureImage_P.Height / imageTexture.Height)

                    ' The texture pixel offset is scaled to screen pixels and negated, because V
                    ' grows upward while screen Y grows downward. For example, with UV.Y 20,
                    ' kScale 2, ptTexture.Y 300 and Width 10, nLine is 260 and the band runs from
                    ' 239 to 261.
                    Dim nLine As Double = -.UV.Y * kScale + ptTexture.Y

                    vLine_H2 = CInt(nLine) + 1
                    vLine_H1 = CInt(nLine - .Width * kScale) - 1
                Else
                    kScale = CSng(sizeTextureImage_P.Width / imageTexture.Width)

                    Dim nLine As Double = .UV.X * kScale + ptTexture.X

                    vLine_H1 = CInt(nLine) - 1
                    vLine_H2 = CInt(nLine + .Width * kScale) + 1
                End If
            End With

            ' Each polygon must have at least four vertices. The midpoints of the 0–3 and 1–2
            ' edges must both lie inside the band, which has a one-pixel margin on each side.
            For iPoly = gpObj.Poly.Count - 1 To 0 Step -1
                If bVertical Then
                    lColl = gpObj.Poly(iPoly).Vertex(3).Y + gpObj.Poly(iPoly).Vertex(0).Y

                    lColl = lColl \ 2

                    lColl2 = gpObj.Poly(iPoly).Vertex(2).Y + gpObj.Poly(iPoly).Vertex(1).Y

                    lColl2 = lColl2 \ 2
                Else
                    lColl = gpObj.Poly(iPoly).Vertex(3).X + gpObj.Poly(iPoly).Vertex(0).X

                    lColl = lColl \ 2

                    lColl2 = gpObj.Poly(iPoly).Vertex(2).X + gpObj.Poly(iPoly).Vertex(1).X

                    lColl2 = lColl2 \ 2

                End If

                'CHECK IF OUTSIDE OF THE VERTICALS
                If lColl < vLine_H1 OrElse lColl > vLine_H2 OrElse lColl2 < vLine_H1 OrElse lColl2 > vLine_H2 Then
                    'IF OUTSIDE, EXIT LOOP
                    Exit For
                End If
            Next

            ' iPoly only stays at zero or more when the loop exited early on an outside polygon. A
            ' completed loop leaves the counter at −1.
            If iPoly >= 0 Then
                gpObj.LineType = ""
                cbLineType.SelectedIndex = -1
                MsgBox("Line Pattern/Style deselected")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recomputes U/V for every vertex, selected or not, but only when a texture name is showing.
    ''' </summary>
    Private Sub UpdateUVs()
        If Not cbTexture_Main.Text = "" Then
            For Each polygon As Poly In gpObj.Poly
                For Each v As Vertex In polygon.Vertex
                    UpdateUV(v)
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Expresses the vertex position in texture units measured from ptTexture, with V increasing
    ''' upward. For example, with ptTexture at (100,400), a size of 200×200 and a vertex at
    ''' (150,300), U is 0.25 and V is 0.5. The check for a zero size prevents dividing by zero.
    ''' </summary>
    Private Function UpdateUV(ByRef v As Vertex) As PointF

        'IMAGE
        If sizeTextureImage_P <> New Size(0, 0) Then
            'CALC THE U/V OF THAT POINT
            v.U = CSng((v.X - ptTexture.X) / sizeTextureImage_P.Width)
            v.V = CSng((ptTexture.Y - v.Y) / sizeTextureImage_P.Height)
        End If
    End Function

    ''' <summary>
    ''' Pushes a deep copy onto listUndo with every vertex stored relative to ptTexture. The
    ''' snapshot therefore does not depend on where the texture sits in the picture box.
    ''' </summary>
    Private Sub SaveVerticesForUndo()


        'CLONE LAST OBJECT
        Dim gpTempRef As New GP
        gpTempRef = gpObj.DeepCopy

        'SHIFT OBJECT TO ITS R-POS OFFSET
        For iPoly As Integer = 0 To gpTempRef.Poly.Count - 1
            For iVertex As Integer = 0 To gpTempRef.Poly(iPoly).Vertex.Count - 1

                gpTempRef.Poly(iPoly).Vertex(iVertex).X -= ptTexture.X
                gpTempRef.Poly(iPoly).Vertex(iVertex).Y -= ptTexture.Y

            Next
        Next

        'ADD OUR COPY TO THE STACK
        listUndo.Add(gpTempRef)

        EnableControls()

    End Sub

    ''' <summary>
    ''' Selects every vertex, but only while a vertex is captured from the preceding mouse-down.
    ''' </summary>
    Private Sub pbData_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles pbData.DoubleClick

        'SELECT ALL
        If iCaptured >= 0 Then
            For Each polygon As Poly In gpObj.Poly
                For Each v As Vertex In polygon.Vertex
                    v.Flag = True
                Next
            Next
        End If

        EnableControls()

    End Sub

    ''' <summary>
    ''' Searches the polygon's vertices from last to first for one within nSelectSize pixels on both
    ''' axes, which is a square hit area. If none is found, the loop finishes and leaves iVertex at
    ''' −1, and that is the "not found" value callers test.
    ''' </summary>
    Private Function MouseOverVertex(ByRef polygon As Poly, ByVal nSelectSize As Integer) As Integer
        Dim iVertex As Integer
        For iVertex = polygon.Vertex.Count - 1 To 0 Step -1

            'ATTEMPT TO FIND THE CLICKED VERTEX

            If Math.Abs(xMouse - polygon.Vertex(iVertex).X) <= nSelectSize AndAlso Math.Abs(yMouse - polygon.Vertex(iVertex).Y) <= nSelectSize Then
                Exit For
            End If
        Next
        Return iVertex
    End Function

    ''' <summary>
    ''' Records the press point three times. xMouse/yMouse are updated on every move to give
    ''' per-move deltas. The Captured pair anchors the box selection and the 3-pixel drag threshold.
    ''' </summary>
    Private Sub pbData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbData.MouseDown


        'UPDATE COORD.
        xMouse = e.X : yMouse = e.Y
        xMouse_Captured = e.X : yMouse_Captured = e.Y
        xMouse_Start = e.X : yMouse_Start = e.Y


        If e.Button = Windows.Forms.MouseButtons.Left Then
            'UNCLICK BODY, YOU'LL SEE WHAT VERT YOU CLICKED BY THIS CODE

            'CHECK IF VERTEX IS CLICKED

            If Not bSelectBox Then
                ' Polygons are searched from the last one backward, so later polygons win when
                ' vertices overlap.
                For iPoly As Integer = gpObj.Poly.Count - 1 To 0 Step -1

                    ' The hit tolerance is 10 pixels while a function mode is active and 3 pixels
                    ' otherwise.
                    iCaptured = MouseOverVertex(gpObj.Poly(iPoly), CInt(IIf(IsFunction, 10, 3)))

                    iCaptured_Poly = iPoly

                    If iCaptured >= 0 Then

                        'SAVE VERTEX
                        Dim vClicked As Vertex = gpObj.Poly(iCaptured_Poly).Vertex(iCaptured)

                        iCaptured_MouseOffset_X = CInt(e.X - vClicked.X)
                        iCaptured_MouseOffset_Y = CInt(e.Y - vClicked.Y)

                        'SEE IF CTRL WAS HELD DOWN (HOTKEY THAT MULTI-SELECTION)
                        bCTRL = (Control.ModifierKeys And Keys.Control) = Keys.Control Or (IsFunction() And Not gpObj.Poly(iCaptured_Poly).Vertex(iCaptured).Flag = 0)

                        'SELECT THE VERTEX
                        For Each polygon As Poly In gpObj.Poly
                            ' Selects every vertex, in any polygon, at exactly the clicked
                            ' position, so shared corners move together. Others are deselected
                            ' unless bCTRL is set. bCTRL is set when Ctrl is held, or in a
                            ' function mode when the clicked vertex is already selected, which
                            ' keeps a multi-selection intact for dragging.
                            For Each v As Vertex In polygon.Vertex
                                If v.X = vClicked.X AndAlso v.Y = vClicked.Y Then
                                    v.Flag = True
                                ElseIf Not bCTRL Then
                                    v.Flag = False
                                End If
                            Next
                        Next

                        'RE-EVALUATE INFO
                        UpdateUVtbs()

                        Exit For

                    End If
                Next
            End If

            ' A click on empty space clears the whole selection. A later drag then becomes a box
            ' selection.
            If iCaptured < 0 Then

                'DEFAULT TO ONLY BOX SELECT THIS ONE
                For Each polygon As Poly In gpObj.Poly
                    For Each v As Vertex In polygon.Vertex
                        v.Flag = False
                    Next
                Next

                'RE-EVALUATE INFO
                UpdateUVtbs()

            End If

        End If


        ' This ensures a press without movement cannot drag anything until MouseMove sees the
        ' threshold crossed.
        bBreakout = False
        RefreshData()
    End Sub

    ''' <summary>
    ''' Does nothing unless an object is loaded, meaning it has a non-empty ID.
    ''' </summary>
    Private Sub pbData_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbData.MouseMove
        'DO WE HAVE AN OBJECT?
        If Not gpObj.ID = "" Then

            ' The mouse must move at least 3 pixels on either axis from the press point. For
            ' example, from a press at (100,100), a move to (102,101) does nothing and a move to
            ' (103,100) starts the operation.
            bBreakout = (Math.Abs(e.X - xMouse_Captured) >= 3) Or (Math.Abs(e.Y - yMouse_Captured) >= 3)

            If e.Button = Windows.Forms.MouseButtons.Left Then
                'ACTIVATE BOX SELECT WHEN HOLDING DOWN
                If iCaptured < 0 Then
                    ' Dragging from empty space turns on box selection, which Process_MouseUp then
                    ' resolves.
                    bSelectBox = True

                ElseIf bBreakout And gpObj.Poly(iCaptured_Poly).Vertex(iCaptured).Flag Then
                    polys_Save.Clear()
                    'CLONE POLY
                    For Each polygon As Poly In gpObj.Poly
                        polys_Save.Add(polygon.DeepCopy)
                    Next

                End If

                'MOVE OBJECT
                If iCaptured >= 0 AndAlso iCaptured_Poly >= 0 AndAlso (gpObj.Poly(iCaptured_Poly).Vertex(iCaptured).Flag <> 0 And bBreakout) Then

                    If bDrag Then
                        ' The offset is measured from the previous move event, not from the press,
                        ' because xMouse is reset at the end of each move.
                        DragObject(CInt(e.X - xMouse), CInt(e.Y - yMouse))

                        'USE GENERIC DRAG
                    ElseIf bDrag_H Then
                        DragObject(CInt(e.X - xMouse), 0)

                        'USE GENERIC DRAG
                    ElseIf bDrag_V Then
                        DragObject(0, CInt(e.Y - yMouse))

                    ElseIf bRotate Then
                        ' Turns the selection by the change in the mouse's angle about ptCenter
                        ' since the last event. For example, moving from directly right of the
                        ' centre to directly below it turns it +π/2.
                        RotateObject(CalcTheta(e.X, e.Y, ptCenter.X, ptCenter.Y) - CalcTheta(xMouse, yMouse, ptCenter.X, ptCenter.Y))

                    ElseIf bResize Or bResize_H Or bResize_V Then
                        ResizeObject_Mouse(e.X, e.Y, xMouse, yMouse, iCaptured, iCaptured_Poly)

                    End If

                    UpdateUVtbs()
                    UpdateTracker()

                    RefreshData()

                ElseIf bSelectBox Then
                    RefreshData()
                End If

            ElseIf e.Button = Windows.Forms.MouseButtons.Middle And nZoom > 1 And bBreakout Then

                ' Middle-drag panning only works when zoomed in. A pixel delta is converted to
                ' scroll units as a fraction of the picture width. For example, 50 pixels across a
                ' 500-pixel box with a usable range of 1000 gives 100.
                Dim Value As Integer = CInt(((e.X - xMouse) * (sb_H.Maximum - sb_H.Minimum - sb_H.LargeChange) / pbData.Width))

                If Value Then
                    'DMIn will be zero based, so use the min value for the scrollbar as zero
                    Dim DMin As Integer = Math.Max(sb_H.Minimum, Math.Min(sb_H.Value + Value, sb_H.Maximum - sb_H.LargeChange))
                    If DMin <> sb_H.Value Then
                        sb_H.Value = DMin

                        DoScroll(Value, True)
                    End If

                End If

                Value = CInt(((e.Y - yMouse) * (sb_V.Maximum - sb_V.Minimum - sb_V.LargeChange) / pbData.Height))



                If Value Then
                    'DMIn will be zero based, so use the min value for the scrollbar as zero
                    Dim DMin As Integer = Math.Max(sb_V.Minimum, Math.Min(sb_V.Value + Value, sb_V.Maximum - sb_V.LargeChange))
                    If DMin <> sb_V.Value Then
                        sb_V.Value = DMin

                        DoScroll(Value, False)
                    End If

                End If

                RefreshData()

            End If
        End If

        'UPDATE COORD.
        xMouse = e.X : yMouse = e.Y

        EnableControls()

    End Sub

    ''' <summary>
    ''' Releasing after a function drag drops the captured vertex, rechecks the line pattern and
    ''' resizes the scroll bars. Releasing after a box drag applies the box. A plain release on
    ''' empty space focuses the picture and leaves all modes.
    ''' </summary>
    Private Sub Process_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbData.MouseUp
        If iCaptured >= 0 And IsFunction() Then
            iCaptured = -1

            'CHECK IF OUR LINE PATTERN IS GONE
            CheckLineTypeGone()

            CalcScrollBars()

        ElseIf iCaptured < 0 Then
            If bSelectBox Then
                'SELECT THE VERTICES INSIDE THE BOX
                bCTRL = (Control.ModifierKeys And Keys.Control) = Keys.Control

                For Each polygon As Poly In gpObj.Poly
                    For Each v As Vertex In polygon.Vertex
                        If Not (bCTRL And v.Flag <> 0) Then
                            ' The box is the rectangle from the press point to the last mouse
                            ' position, with its edges included. With Ctrl held, vertices already
                            ' selected stay selected.
                            v.Flag = ((v.X <= Math.Max(xMouse_Captured, xMouse) AndAlso v.X >= Math.Min(xMouse_Captured, xMouse)) AndAlso (v.Y <= Math.Max(yMouse_Captured, yMouse) AndAlso v.Y >= Math.Min(yMouse_Captured, yMouse)))
                        End If
                    Next
                Next

                'RE-EVALUATE INFO
                UpdateUVtbs()

            Else

                'FOCUS KEYBOARD
                pbData.Focus()

                'RELEASE FUNCTIONS
                ClearFunctions()
            End If
        End If

        ' Box mode and the tracker readout always end with the button release.
        bSelectBox = False
        sTracker = ""

        EnableControls()
        NewBG()
    End Sub


    ''' <summary>
    ''' The wheel rotates or resizes when one of those modes is active. Otherwise it zooms, but only
    ''' while the pointer, in form client coordinates, is over a zoom button or the picture box.
    ''' </summary>
    Private Sub pbData_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel

        Dim ptMouse As Point = PointToClient(Control.MousePosition)

        If bRotate Then
            RotateObject_MouseWheel(e.Delta)

        ElseIf bResize Or bResize_H Or bResize_V Then
            ResizeObject_MouseWheel(e.Delta)

        ElseIf New Rectangle(btnZoomIn.Location, btnZoomIn.Size).Contains(ptMouse) Or New Rectangle(btnZoomOut.Location, btnZoomOut.Size).Contains(ptMouse) Or New Rectangle(pbData.Location, pbData.Size).Contains(ptMouse) Then
            Zoom_MouseWheel(e.Delta)

        End If
    End Sub

    ''' <summary>
    ''' Returns the angle of (x,y) about the reference point in radians, from −π to π. Acos gives 0
    ''' to π, and the sign is taken from the Y offset. For example, an offset of (0,−5), which is
    ''' above on screen, gives −π/2.
    ''' </summary>
    Friend Function CalcTheta(ByVal x As Single, ByVal y As Single, ByVal xRef As Single, ByVal yRef As Single) As Double
        'Calc Theta

        x -= xRef
        y -= yRef

        Dim nRadius As Double = Math.Sqrt(CDbl(x * x + y * y))
        ' A point on the centre has no angle; 0 keeps it there rather than NaN.
        If nRadius = 0 Then Return 0

        Dim nTheta As Double = Math.Acos(x / nRadius)

        If Math.Asin(y / nRadius) < 0 Then nTheta = -nTheta

        Return nTheta

    End Function

    ''' <summary>
    ''' Builds the sTracker text from how far the captured vertex has moved compared with its copy
    ''' in gpRef. The text is a distance in sDim units for drags, degrees for rotation, or a
    ''' percentage for resizing.
    ''' </summary>
    Private Sub UpdateTracker()

        Dim iPoly As Integer = iCaptured_Poly, iV As Integer = iCaptured

        If (iPoly >= 0 And iPoly < gpRef.Poly.Count) AndAlso (iV >= 0 And iV < gpRef.Poly(iPoly).Vertex.Count) Then

            If bDrag Or bDrag_H Or bDrag_V Then
                'Drag

                Dim x_Old As Single = gpRef.Poly(iPoly).Vertex(iV).X - gpObj.Poly(iPoly).Vertex(iV).X
                Dim y_Old As Single = gpRef.Poly(iPoly).Vertex(iV).Y - gpObj.Poly(iPoly).Vertex(iV).Y

                ' The pixel distance is converted to display units by dividing by kDim and by
                ' nScale_M, which Zoom keeps inversely proportional to nZoom.
                Dim kDist As Double = Math.Sqrt(CDbl(x_Old * x_Old + y_Old * y_Old)) / kDim / nScale_M

                sTracker = "Drag: " & kDist.ToString("0.0##") & sDim

            ElseIf bRotate Or bResize Or bResize_H Or bResize_V Then
                Dim x_Old As Single = gpRef.Poly(iPoly).Vertex(iV).X - ptCenter.X
                Dim y_Old As Single = ptCenter.Y - gpRef.Poly(iPoly).Vertex(iV).Y

                Dim x_New As Single = gpObj.Poly(iPoly).Vertex(iV).X - ptCenter.X
                Dim y_New As Single = ptCenter.Y - gpObj.Poly(iPoly).Vertex(iV).Y

                If bRotate Then
                    'ROTATE
                    Dim kAngle As Double = Math.Atan(x_Old / y_Old)
                    If y_Old < 0 Then kAngle += Math.PI
                    kAngle = (kAngle * (180 / Math.PI) + 360) Mod 360

                    Dim kRotate As Double = Math.Atan(x_New / y_New)
                    If y_New < 0 Then kRotate += Math.PI
                    kRotate = (kRotate * (180 / Math.PI) + 360) Mod 360

                    ' The difference is wrapped into −180 to 180 so the readout shows the shorter
                    ' turn.
                    kRotate = (kRotate - kAngle) Mod 360

                    If kRotate < -180 Then
                        kRotate += 360
                    ElseIf kRotate > 180 Then
                        kRotate -= 360
                    End If

                    sTracker = "Rotate: " & kRotate.ToString("0.0") & " deg."

                    Exit Sub

                End If

                'RESIZE
                Dim kResize As Double
                If bResize Then
                    ' Uniform resizing compares the distances of the new and original positions
                    ' from the centre. For example, 150 against 100 reads as 150.0%.
                    kResize = Math.Sqrt(CDbl(x_New * x_New + y_New * y_New)) / Math.Sqrt(CDbl(x_Old * x_Old + y_Old * y_Old))
                ElseIf bResize_H Then
                    kResize = x_New / x_Old
                Else
                    kResize = y_New / y_Old
                End If

                sTracker = "Resize: " & (kResize * 100).ToString("0.0") & "%"
            End If
        End If
    End Sub
    ''' <summary>
    ''' Holding a zoom button zooms once by ZOOM_AMOUNT straight away, then by 0.01 every 200 ms for
    ''' up to 100 steps. Removing the handler before adding it stops repeated presses from stacking
    ''' handlers.
    ''' </summary>
    Private Sub btnZoom_MouseDown(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZoomOut.MouseDown, btnZoomIn.MouseDown
        oMouseOver = sender
        RemoveHandler tmrZoom.Tick, AddressOf ZoomByTime
        AddHandler tmrZoom.Tick, AddressOf ZoomByTime
        tmrZoom.Interval = 200
        tmrZoom.Start()

        nTimedZoomCount = 0
        ZoomByTime(Nothing, Nothing)


    End Sub

    Private Sub ZoomByTime(ByVal sender As System.Object, ByVal e As System.EventArgs)
        'RepeatButton_Tick
        If nTimedZoomCount < 100 Then
            nTimedZoomCount += 1

            Zoom(oMouseOver Is btnZoomIn, CType(IIf(nTimedZoomCount > 1, 0.01, ZOOM_AMOUNT), Single))

        Else
            tmrZoom.Stop()
        End If
    End Sub

    ''' <summary>
    ''' Stops the repeat zoom on release, when the pointer leaves, or when mouse capture is lost.
    ''' </summary>
    Private Sub btnZoom_MouseUp(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnZoomOut.MouseUp, btnZoomOut.MouseLeave, btnZoomOut.MouseCaptureChanged, btnZoomIn.MouseUp, btnZoomIn.MouseLeave, btnZoomIn.MouseCaptureChanged
        tmrZoom.Stop()
    End Sub

    ''' <summary>
    ''' A positive wheel delta zooms in. With Alt held the step is a tenth of ZOOM_AMOUNT.
    ''' </summary>
    Private Sub Zoom_MouseWheel(ByVal eDelta As Integer)

        Dim nQty As Single = ZOOM_AMOUNT
        If ModifierKeys = Keys.Alt Then nQty /= 10 'At 1/10 speed with ALT pressed

        Zoom(eDelta > 0, CType(nQty, Single))

    End Sub

    ''' <summary>
    ''' Zooming in multiplies by 1 + nChange and zooming out multiplies by its reciprocal, so one
    ''' step in followed by one step out returns to the same scale. For example, 0.1 gives 1.1 and
    ''' about 0.909. The texture size, the texture origin and every vertex are scaled about the
    ''' picture-box centre. An overflow is passed to LimitZoom, and NewBG runs even when the
    ''' matching button is disabled and the method exits early.
    ''' </summary>
    Private Sub Zoom(ByVal bZoomIn As Boolean, ByVal nChange As Single)

        Dim kZoom As Single = 0

        Try
            nZoom_Old = nZoom

            If bZoomIn And btnZoomIn.Enabled Then
                'ZOOM IN
                kZoom = 1 + nChange

            ElseIf Not bZoomIn And btnZoomOut.Enabled Then
                'ZOOM OUT
                kZoom = 1 / (1 + nChange)

            Else
                Exit Sub

            End If

            nZoom *= kZoom
            nScale_M /= kZoom

            sizeTextureImage_P = New SizeF(sizeTextureImage_P.Width * kZoom, sizeTextureImage_P.Height * kZoom)

            Dim xPos As Single = ptTexture.X
            Dim yPos As Single = ptTexture.Y


            'NEW CENTER
            ZoomPoint(xPos, yPos, kZoom)
            ptTexture.Y = yPos
            ptTexture.X = xPos

            'ZOOM VERTICES
            For Each polygon As Poly In gpObj.Poly
                For Each v As Vertex In polygon.Vertex
                    ZoomPoint(v.X, v.Y, kZoom)
                Next
            Next

            CalcScrollBars()

        Catch ex As OverflowException
            LimitZoom()

        Finally
            NewBG()
        End Try
    End Sub

    ''' <summary>
    ''' Scales a point's offset from the picture-box centre. For example, with a width of 400, X 300
    ''' and kZoom 2, the result is (300 − 200)·2 + 200 = 400.
    ''' </summary>
    Private Sub ZoomPoint(ByRef x As Single, ByRef y As Single, ByVal kZoom As Double)
        x = CSng((x - pbData.Width / 2) * kZoom + pbData.Width / 2)
        y = CSng((y - pbData.Height / 2) * kZoom + pbData.Height / 2)
    End Sub

    ''' <summary>
    ''' Marks the maximum as reached, restores the previous zoom value and records it as the limit.
    ''' It then zooms out with a change of 1, a factor of 0.5, provided the zoom-out button is
    ''' enabled.
    ''' </summary>
    Private Sub LimitZoom()
        bMaximumZoom = True
        MsgBox("Maximum zoom has been exceeded")
        nZoom = nZoom_Old
        nZoom_Max = nZoom_Old
        Zoom(False, 1)
    End Sub
End Class
