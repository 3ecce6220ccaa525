' Lets the user reshape a chain of lat/lon vertices into smooth cubic Bezier curves and writes
' back a denser vertex list. The shared BezierControls list is projected to metres, fitted to the
' picture box in pixels, and given one in-handle and one out-handle per control. Dragging a handle
' or changing the rate rebuilds the curve array and samples extra sub-vertices along each segment.
' Zoom and scrolling move every point on screen in place. Pressing Go converts the sub-vertices
' back to lat/lon and splices them into the data array.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Math

Public Class Bezier

    Private Declare Function GetKeyState Lib "user32" (ByVal nVirtKey As Long) As Integer

    ''' <summary>
    ''' Pixels the pointer must move, on either axis, after a press before a handle starts following
    ''' it.
    ''' </summary>
    Private Const MOUSE_BREAKOUT = 3

    ''' <summary>
    ''' Half-width in pixels of the square hit box around a handle.
    ''' </summary>
    Private Const SELECTSIZE_MIN = 5


    Private Shared frmBezier As Bezier = Nothing
    Private Shared tmrZoom As Timer = New Timer
    ''' <summary>
    ''' The controls being edited, shared across instances; it must hold each control's Lat/Lon
    ''' before Open is called, and every screen operation rewrites its X/Y fields in place.
    ''' </summary>
    Friend Shared BezierControls As New List(Of BezierControl)
    Private Shared bCTRL As Boolean
    Private Shared SubVertices As New List(Of SubVertex)
    ''' <summary>
    ''' Border in pixels kept clear on each side when fitting the points and when deciding whether
    ''' the scroll bars are needed.
    ''' </summary>
    Private Const BDR = 40
    Private Shared nZoom As Double = 1.0 'Cumulative zoom scalar
    Private Shared bBreakout As Boolean
    Private Shared nTimedZoomCount As Integer
    Private Shared gpObj As New GP
    ''' <summary>
    ''' Flattened curve points for DrawBeziers: start, then for each later control its in-handle,
    ''' point and out-handle, ending at the last point, so it holds 3*(controls-1)+1 entries; it is
    ''' empty until BezierVertices runs.
    ''' </summary>
    Private Shared ptBezier() As PointF
    Private iCaptured As Integer = -1 'Index of selected object
    Private bCaptured_In As Boolean
    Private ptCenter As PointF 'Center reference for zoom
    Private xMouse, yMouse As Integer
    Private xMouse_Captured, yMouse_Captured As Integer
    Private oMouseOver As Button = Nothing
    Private sCursorPos As String
    Private iCaptured_MouseOffset_X, iCaptured_MouseOffset_Y As Integer 'Distance from mouse to center
    Private xMouse_Start, yMouse_Start As Integer
    Private Const ZOOM_AMOUNT As Single = 0.25

    ''' <summary>
    ''' One vertex of the chain. Lat/Lon are the source position and X/Y its pixel position.
    ''' X_in/Y_in is the handle toward the previous control and X_out/Y_out the handle toward the
    ''' next.
    ''' </summary>
    <Serializable()> _
    Friend Class BezierControl
        Implements ICloneable
        Friend Lat As Double = 0.0
        Friend Lon As Double = 0.0
        Friend X As Single = 0.0
        Friend Y As Single = 0.0
        Friend X_in As Single = 0.0
        Friend Y_in As Single = 0.0
        Friend X_out As Single = 0.0
        Friend Y_out As Single = 0.0
        Friend Flag As Integer = 0

        Friend Sub New()
        End Sub

        Friend Sub New(ByVal lat_ As Double, ByVal lon_ As Double)
            Lat = lat_
            Lon = lon_
        End Sub

        ''' <summary>
        ''' Every field is a value type, so the memberwise copy already yields an independent copy.
        ''' </summary>
        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function

        Friend Function DeepCopy() As BezierControl
            Return Common.DeepCopy_Object(Me)
        End Function
    End Class

    ''' <summary>
    ''' A sample point on the curve, in pixels, to be written out between two controls.
    ''' </summary>
    Private Class SubVertex
        Implements ICloneable
        Friend Lat As Double = 0.0
        Friend Lon As Double = 0.0
        Friend X As Single
        Friend Y As Single
        ''' <summary>
        ''' Index of the curve segment it lies on, which is also the index of the control that
        ''' starts that segment.
        ''' </summary>
        Friend iVertex As Integer

        Friend Sub New(ByVal x_ As Single, ByVal y_ As Single, ByVal i As Integer)
            X = x_
            Y = y_
            iVertex = i
        End Sub

        Friend Function Clone() As Object Implements System.ICloneable.Clone
            Return Me.MemberwiseClone
        End Function

        Friend Function DeepCopy() As SubVertex
            Return Common.DeepCopy_Object(Me)
        End Function
    End Class

    ''' <summary>
    ''' Entry point: keeps the caller's object, shows the editor modally and disposes it once the
    ''' dialog closes.
    ''' </summary>
    Friend Shared Sub Open(ByRef gp As Common.GP)
        gpObj = gp
        frmBezier = New Bezier
        frmBezier.ShowDialog()
        frmBezier.Dispose()
    End Sub

    ''' <summary>
    ''' Docks both scroll bars inside the picture box and sets the default sampling rate, which is
    ''' in degrees of turn per sub-vertex, before laying out the controls.
    ''' </summary>
    Private Sub Main_Panel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        Dim sPolyLines As New List(Of String)
        Dim sPolyLines_Tail As New List(Of String)

        Try
            Text = "SYRITIA-GP Ground Poly Editor (Version 2.2.23)"
            BackColor = Color.Gainsboro
            pbBezier.Controls.AddRange(New Control() {sb_H})
            sb_H.Dock = DockStyle.Bottom
            pbBezier.Controls.AddRange(New Control() {sb_V})
            sb_V.Dock = DockStyle.Right
            tbRate.Text = "1.0"
            InitializeControls()

        Catch ex As Exception
            ExMessage("Problem on start-up", "", ex.Message, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every activation, so the scroll bars and drawing follow any size change made while
    ''' the form was inactive.
    ''' </summary>
    Private Sub Bezier_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        CalcScrollBars()
        EnableControls()
        RefreshData()
    End Sub

    ''' <summary>
    ''' Builds the initial screen layout: project, fit to the panel, then place handles, so that
    ''' each segment starts out as a straight line.
    ''' </summary>
    Private Sub InitializeControls()

        Dim bcTemp As BezierControl

        ' An empty curve array keeps DrawData and Zoom from using a stale curve; no curve is drawn
        ' until a drag or a rate change calls BezierVertices.
        ReDim ptBezier(-1)
        SubVertices.Clear()
        pbBezier.Invalidate()

        LatLon2XY()
        InitializeVertices()

        ' Each handle sits one third of the way toward its neighbour, which makes the cubic run
        ' straight along the chord. The first control's in-handle and the last control's
        ' out-handle coincide with the point, so they are neither drawn nor hit-testable.
        For i = 0 To BezierControls.Count - 1
            bcTemp = BezierControls(i)
            If i > 0 Then
                bcTemp.X_in = bcTemp.X - (bcTemp.X - BezierControls(i - 1).X) / 3
                bcTemp.Y_in = bcTemp.Y - (bcTemp.Y - BezierControls(i - 1).Y) / 3
            Else
                bcTemp.X_in = bcTemp.X
                bcTemp.Y_in = bcTemp.Y
            End If
            If i < BezierControls.Count - 1 Then
                bcTemp.X_out = bcTemp.X - (bcTemp.X - BezierControls(i + 1).X) / 3
                bcTemp.Y_out = bcTemp.Y - (bcTemp.Y - BezierControls(i + 1).Y) / 3
            Else
                bcTemp.X_out = bcTemp.X
                bcTemp.Y_out = bcTemp.Y
            End If
        Next

        ' The points are already centred and fitted, so this second pass leaves X/Y unchanged. It
        ' mainly resets the zoom and the scroll bars.
        InitializeVertices()

    End Sub

    ''' <summary>
    ''' Flat projection about the centre of the lat/lon bounding box, with the same constant factor
    ''' on both axes, giving the metre positions noted below.
    ''' </summary>
    Private Shared Sub LatLon2XY()

        Dim nLatMax As Double = Double.MinValue
        Dim nLatMin As Double = Double.MaxValue
        Dim nLonMax As Double = Double.MinValue
        Dim nLonMin As Double = Double.MaxValue
        Dim nCenterLat, nCenterLon As Double
        Dim k_lon As Double

        For Each BezierControl_ In BezierControls
            With BezierControl_
                If .Lat > nLatMax Then nLatMax = .Lat
                If .Lat < nLatMin Then nLatMin = .Lat
                If .Lon > nLonMax Then nLonMax = .Lon
                If .Lon < nLonMin Then nLonMin = .Lon
            End With
        Next

        nCenterLat = (nLatMax - nLatMin) / 2 + nLatMin
        nCenterLon = (nLonMax - nLonMin) / 2 + nLonMin
        ' Math.Cos takes radians, so Lat/Lon are used as radians. Longitude differences shrink by
        ' the cosine of the centre latitude; for a centre of 0.8 rad the factor is about 0.697.
        k_lon = Cos(nCenterLat)

        For Each BC As BezierControl In BezierControls
            With BC
                .X = (.Lon - nCenterLon) * k_lon * 6367311.808277457  'Compute screen loc (m)
                ' Latitude is subtracted from the centre so that north points up, because screen Y
                ' grows downward.
                .Y = (nCenterLat - .Lat) * 6367311.808277457 'Compute screen loc (m)
            End With
        Next

    End Sub

    ''' <summary>
    ''' Scales the metre coordinates into panel pixels, keeping the aspect ratio and a BDR margin
    ''' all round.
    ''' </summary>
    Private Sub InitializeVertices()
        Dim x_min, y_min, x_max, y_max, xCenter, yCenter, kScale As Double
        Dim x_max_Lat, y_max_Lat As Double
        Dim x_min_Lat, y_min_Lat As Double

        x_max = Single.MinValue
        x_min = Single.MaxValue
        y_max = Single.MinValue
        y_min = Single.MaxValue

        For Each BezierControl_ In BezierControls
            With BezierControl_
                If .X > x_max Then x_max = .X
                If .X < x_min Then x_min = .X
                If .Y > y_max Then
                    y_max = .Y
                    y_max_Lat = .Lat
                End If
                If .Y < y_min Then
                    y_min = .Y
                    y_min_Lat = .Lat
                End If
            End With
        Next

        xCenter = (x_max - x_min) / 2 + x_min
        yCenter = (y_max - y_min) / 2 + y_min
        ' Metres per pixel for the tighter axis. For example, a 1000 m by 500 m extent in a 600 by
        ' 400 panel gives max(1000/520, 500/320), about 1.92.
        kScale = Max((x_max - x_min) / (pbBezier.Width - BDR - BDR), (y_max - y_min) / (pbBezier.Height - BDR - BDR))
        For Each BezierControl_ In BezierControls
            With BezierControl_
                .X = (.X - xCenter) / kScale + pbBezier.Width / 2 'Compute screen loc
                .Y = (.Y - yCenter) / kScale + pbBezier.Height / 2 'Compute screen loc
            End With
        Next
        ' Recomputed from the latitudes at the Y extremes and the fit scale; Zoom divides it by
        ' each zoom factor.
        nScale_M = (y_min_Lat - y_max_Lat) * 6367311.808277457 / (y_max - y_min) * kScale 'MPP

        nZoom = 1.0
        CalcScrollBars()
    End Sub

    ''' <summary>
    ''' Moves the captured handle by the pointer delta in pixels, then resamples the whole curve.
    ''' </summary>
    Private Sub DragHandle(ByVal nX As Integer, ByVal nY As Integer)
        If bCaptured_In Then
            BezierControls(iCaptured).X_in += nX
            BezierControls(iCaptured).Y_in += nY
        Else
            BezierControls(iCaptured).X_out += nX
            BezierControls(iCaptured).Y_out += nY
        End If
        BezierVertices()
    End Sub

    ''' <summary>
    ''' Rebuilds the curve array from the controls, then samples sub-vertices along each cubic
    ''' segment. It needs at least two controls.
    ''' </summary>
    Private Sub BezierVertices()
        Dim i, j As Integer
        Dim t, TotalAngle, ChangeInAngle, SubVertexDensity As Double

        ' Upper bound (n-1)*3 gives 3n-2 points. For three controls that is seven: P0, out0, in1,
        ' P1, out1, in2, P2.
        ReDim ptBezier(0 To (BezierControls.Count - 1) * 3)

        ptBezier(0) = New PointF(BezierControls(0).X, BezierControls(0).Y)
        ' i is still 0 here, so this fills index 1 with the first control's out-handle.
        ptBezier(i + 1) = New PointF(BezierControls(0).X_out, BezierControls(0).Y_out)

        i = 2
        For j = 1 To BezierControls.Count - 2
            ptBezier(i) = New PointF(BezierControls(j).X_in, BezierControls(j).Y_in)
            ptBezier(i + 1) = New PointF(BezierControls(j).X, BezierControls(j).Y)
            ptBezier(i + 2) = New PointF(BezierControls(j).X_out, BezierControls(j).Y_out)
            i += 3
        Next
        ' After the For loop, j equals Count-1 (also when the loop body never runs), so these two
        ' slots take the last control's in-handle and point.
        ptBezier(i) = New PointF(BezierControls(j).X_in, BezierControls(j).Y_in)
        ptBezier(i + 1) = New PointF(BezierControls(j).X, BezierControls(j).Y)

        SubVertices.Clear()

        ' Each pass handles one segment, ptBezier(i) to ptBezier(i+3), with i+1 and i+2 as its
        ' handles.
        For i = 0 To ptBezier.Count - 3 Step 3
            ' Turn at the segment start: the bearing of the out-handle minus the bearing of the
            ' chord, both seen from the start point.
            ChangeInAngle = GetTheta(ptBezier(i + 1).X, ptBezier(i + 1).Y, ptBezier(i).X, ptBezier(i).Y) - GetTheta(ptBezier(i + 3).X, ptBezier(i + 3).Y, ptBezier(i).X, ptBezier(i).Y)
            ' Adds the turn at the end, between the in-handle and the chord seen from the end
            ' point, giving the total bend of the segment.
            TotalAngle = Abs(GetTheta(ptBezier(i + 2).X, ptBezier(i + 2).Y, ptBezier(i + 3).X, ptBezier(i + 3).Y) - GetTheta(ptBezier(i).X, ptBezier(i).Y, ptBezier(i + 3).X, ptBezier(i + 3).Y)) + Abs(ChangeInAngle)
            ' Wraps a sum above pi into the negative range; the Abs in the next step makes the
            ' sign irrelevant.
            If TotalAngle > PI Then TotalAngle -= PI * 2
            If TotalAngle < -PI Then TotalAngle += PI * 2
            ' Number of rate-sized steps in the bend, with the rate converted from degrees. For
            ' 0.5 rad at a rate of 1.0 this is about 28.6.
            SubVertexDensity = Abs(TotalAngle / (Val(tbRate.Text) * PI / 180))
            If SubVertexDensity > 0.25 Then
                ' Turns the density into a parameter step, capped at 0.99. With density 28.6 the
                ' step is about 0.035, giving samples at t = 0.035 up to 0.977, which is 28
                ' sub-vertices; a density of 0.25 or less adds none.
                SubVertexDensity = CSng(Min(0.99, 1 / SubVertexDensity))
                t = SubVertexDensity
                Do While t < 1
                    ' Cubic Bernstein form B(t) = (1-t)^3 P0 + 3t(1-t)^2 P1 + 3t^2(1-t) P2 + t^3
                    ' P3. Endpoints are never sampled because t starts one step in and stays below
                    ' 1.
                    SubVertices.Add(New SubVertex(CSng(ptBezier(i).X * Pow(1 - t, 3) + ptBezier(i + 1).X * 3 * t * Pow(1 - t, 2) + ptBezier(i + 2).X * 3 * Pow(t, 2) * (1 - t) + ptBezier(i + 3).X * Pow(t, 3)), CSng(ptBezier(i).Y * Pow(1 - t, 3) + ptBezier(i + 1).Y * 3 * t * Pow(1 - t, 2) + ptBezier(i + 2).Y * 3 * Pow(t, 2) * (1 - t) + ptBezier(i + 3).Y * Pow(t, 3)), i \ 3))
                    t += SubVertexDensity
                Loop
            End If

        Next
        RefreshData()
    End Sub

    ''' <summary>
    ''' Bearing of (x, y) from the reference point, measured from screen-up. The Y difference is
    ''' flipped so that up is positive, and Asin gives the angle within ±pi/2.
    ''' </summary>
    Private Function GetTheta(ByVal x As Single, ByVal y As Single, ByVal xRef As Single, ByVal yRef As Single) As Double
        Dim radius, theta As Double
        x -= xRef
        y = yRef - y
        radius = Sqrt(x * x + y * y)
        theta = Asin(x / radius)
        If theta > PI Then theta -= 2 * PI
        ' Below the reference, the angle is reflected to pi minus theta to cover the lower
        ' half-plane.
        If y < 0 Then theta = PI - theta

        Return theta
    End Function

    Private Sub EnableControls()

    End Sub

    ''' <summary>
    ''' Refresh repaints the form and panel, then DrawData draws on top of the cleared panel.
    ''' </summary>
    Private Sub RefreshData()
        pbBezier.Refresh()
        Refresh()
        DrawData()
    End Sub

    Private Sub pbData_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbBezier.Paint
        DrawData()
    End Sub

    ''' <summary>
    ''' Replaces the base painting with the panel drawing.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        DrawData()
    End Sub

    ''' <summary>
    ''' Draws straight onto a Graphics created from the panel, not the one in the paint arguments.
    ''' Order: grey curve, green handle lines with circles, black control squares, blue sub-vertex
    ''' arrows.
    ''' </summary>
    Private Sub DrawData()
        Dim PenColor_Data As Color = Color.Black
        Dim PenColor_Bezier As Color = Color.Green
        Dim PenColor_UnselBezier As Color = Color.Gray
        Dim PenColor_Inactive As Color = Color.Blue
        Dim PenColor_Selected As Color = Color.Red
        Dim pen_ As Pen = Nothing
        Dim rChip As Rectangle = New Rectangle(-3, -3, 6, 6)
        Dim ptArrow() As Point = New Point() {New Point(-3, -2), New Point(0, 4), New Point(3, -2)}

        pen_ = New Pen(PenColor_Bezier)
        Dim brush As New SolidBrush(Color.Gray)
        Dim graphics_ As Graphics = pbBezier.CreateGraphics()


        Try
            If BezierControls.Count > 0 Then
                If ptBezier.Count > 0 Then
                    pen_.Color = PenColor_UnselBezier
                    graphics_.DrawBeziers(pen_, ptBezier)
                End If
                pen_.Color = PenColor_Bezier
                For i = 0 To BezierControls.Count - 1
                    With BezierControls(i)
                        ' A handle is drawn only when it differs from its point; the captured one
                        ' is drawn in red.
                        If .X_in <> .X Or .Y_in <> .Y Then
                            graphics_.DrawLine(pen_, .X, .Y, .X_in, .Y_in)
                            graphics_.TranslateTransform(.X_in, .Y_in)
                            If i = iCaptured And bCaptured_In Then
                                pen_.Color = PenColor_Selected
                                graphics_.DrawEllipse(pen_, rChip)
                                pen_.Color = PenColor_Bezier
                            Else
                                graphics_.DrawEllipse(pen_, rChip)
                            End If
                            graphics_.ResetTransform()
                        End If
                        If .X_out <> .X Or .Y_out <> .Y Then
                            graphics_.DrawLine(pen_, .X, .Y, .X_out, .Y_out)
                            graphics_.TranslateTransform(.X_out, .Y_out)
                            If i = iCaptured And Not bCaptured_In Then
                                pen_.Color = PenColor_Selected
                                graphics_.DrawEllipse(pen_, rChip)
                                pen_.Color = PenColor_Bezier
                            Else
                                graphics_.DrawEllipse(pen_, rChip)
                            End If
                            graphics_.ResetTransform()
                        End If
                    End With
                Next


                'Draw controls
                Dim xRef, yRef As Single

                pen_.Color = PenColor_Data
                ' Controls are drawn as 6-pixel squares centred on each point by moving the origin
                ' there.
                For Each BC As BezierControl In BezierControls
                    graphics_.TranslateTransform(BC.X - xRef, BC.Y - yRef)
                    graphics_.DrawRectangle(pen_, rChip)
                    graphics_.ResetTransform()
                Next
                pen_.Color = PenColor_Inactive
                ' Each sub-vertex is marked with a small arrow-shaped polygon at its position.
                For Each SV As SubVertex In SubVertices
                    graphics_.TranslateTransform(SV.X, SV.Y)
                    graphics_.DrawPolygon(pen_, ptArrow)
                    graphics_.ResetTransform()
                Next

            End If

        Catch ex As Exception
            ' A drawing failure is treated as too much zoom and is answered by zooming out by
            ' half.
            MsgBox("Maximum zoom has been exceeded")
            Zoom(False, 0.5)
        Finally
            graphics_.Dispose()
            pen_.Dispose()
            brush.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Runs when the rate box loses focus. A positive number resamples the curve; anything else
    ''' puts the focus back in the box.
    ''' </summary>
    Private Sub tbRate_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbRate.LostFocus
        Dim Z As Single
        If Single.TryParse(tbRate.Text, Z) AndAlso Z > 0 Then
            BezierVertices()
            EnableControls()
        Else
            MsgBox("Invalid entry.  Must be positive.")
            tbRate.Focus()
        End If
    End Sub

    Private Sub tbLineWidth_Enter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbRate.KeyDown
        If e.KeyCode = Keys.Enter Then pbBezier.Focus()
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        Dim lat1, lon1, lat2, lon2 As Double
        Dim x1, y1, x2, y2 As Single
        Dim i As Integer
        Dim sNewLines As New List(Of String)

        For i = 0 To 3
            sNewLines.Add(data(i))
        Next
        ' New count: every control plus every sub-vertex currently sampled.
        sNewLines(3) = (BezierControls.Count + SubVertices.Count).ToString

        For i = 0 To BezierControls.Count - 2
            lat1 = BezierControls(i).Lat
            lon1 = BezierControls(i).Lon
            x1 = BezierControls(i).X
            y1 = BezierControls(i).Y
            lat2 = BezierControls(i + 1).Lat
            lon2 = BezierControls(i + 1).Lon
            x2 = BezierControls(i + 1).X
            y2 = BezierControls(i + 1).Y
            sNewLines.Add(lat1.ToString & "|" & lon1.ToString)
            For j = 0 To SubVertices.Count - 1
                If SubVertices(j).iVertex = i Then
                    ' Maps a sub-vertex back by linear interpolation within its segment,
                    ' separately per axis. With y1=100, y2=200 and Y=150 the latitude lands
                    ' halfway between lat1 and lat2; a zero span on an axis keeps the start value.
                    sNewLines.Add(If(y2 = y1, lat1, lat1 + (lat2 - lat1) * (SubVertices(j).Y - y1) / (y2 - y1)).ToString & "|" & If(x2 = x1, lon1, lon1 + (lon2 - lon1) * (SubVertices(j).X - x1) / (x2 - x1)).ToString)
                End If
            Next
        Next
        ' After the loop i equals Count-1, so this writes the last control, which has no segment
        ' of its own.
        sNewLines.Add(BezierControls(i).Lat.ToString & "|" & BezierControls(i).Lon.ToString)

        ' data(3) still holds the old count here, so this skips the old vertex block and keeps the
        ' lines that follow it.
        For i = 4 + CInt(data(3)) To data.Count - 1
            sNewLines.Add(data(i))
        Next

        ' Replaces the shared data array with the new lines before closing.
        ReDim data(sNewLines.Count - 1)

        For i = 0 To sNewLines.Count - 1
            data(i) = sNewLines(i)
        Next
        Close()

    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Close()
    End Sub

    ''' <summary>
    ''' Hit-tests the handles, not the points, from the last control back to the first, trying the
    ''' in-handle before the out-handle.
    ''' </summary>
    Private Sub pbData_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbBezier.MouseDown
        Dim i As Integer
        If e.Button = Windows.Forms.MouseButtons.Left Then
            xMouse = e.X
            yMouse = e.Y
            xMouse_Captured = e.X
            yMouse_Captured = e.Y

            For i = BezierControls.Count - 1 To 0 Step -1
                If Abs(xMouse - BezierControls(i).X_in) <= SELECTSIZE_MIN And Abs(yMouse - BezierControls(i).Y_in) <= SELECTSIZE_MIN Then
                    bCaptured_In = True
                    iCaptured_MouseOffset_X = (xMouse - BezierControls(i).X_in)
                    iCaptured_MouseOffset_Y = (yMouse - BezierControls(i).Y_in)
                    Exit For
                End If
                If Abs(xMouse - BezierControls(i).X_out) <= SELECTSIZE_MIN And Abs(yMouse - BezierControls(i).Y_out) <= SELECTSIZE_MIN Then
                    bCaptured_In = False
                    iCaptured_MouseOffset_X = (xMouse - BezierControls(i).X_out)
                    iCaptured_MouseOffset_Y = (yMouse - BezierControls(i).Y_out)
                    Exit For
                End If
            Next
            ' With no hit, the For loop ends with i at -1, which means nothing is captured.
            iCaptured = i
            bBreakout = False

            DrawData()
        End If
        EnableControls()
    End Sub

    Private Sub pbData_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbBezier.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' Once the pointer has moved MOUSE_BREAKOUT pixels from the press, the flag stays set
            ' until the next press, which removes jitter on clicks.
            If Not bBreakout Then bBreakout = Abs(e.X - xMouse_Captured) >= MOUSE_BREAKOUT Or Abs(e.Y - yMouse_Captured) >= MOUSE_BREAKOUT
            ' The delta is measured from the previous move event, because xMouse/yMouse are
            ' updated on every move.
            If iCaptured >= 0 And bBreakout Then DragHandle(e.X - xMouse, e.Y - yMouse)
        End If
        xMouse = e.X
        yMouse = e.Y
    End Sub

    ''' <summary>
    ''' Releases the handle and recomputes the scroll bars, since the extents may have changed.
    ''' </summary>
    Private Sub Process_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pbBezier.MouseUp
        If iCaptured >= 0 Then
            iCaptured = -1
            CalcScrollBars()
        End If
        DrawData()
    End Sub

    ''' <summary>
    ''' Press-and-hold zoom: one immediate 25% step, then a 1% step on each 200 ms tick.
    ''' </summary>
    Private Sub btnZoom_MouseDown(ByVal sender As Object, ByVal e As EventArgs) Handles btnZoomIn.MouseDown, btnZoomOut.MouseDown
        oMouseOver = sender
        ' The timer is shared and outlives the form, so removing the handler first keeps it
        ' attached only once.
        RemoveHandler tmrZoom.Tick, AddressOf ZoomByTime
        AddHandler tmrZoom.Tick, AddressOf ZoomByTime
        tmrZoom.Interval = 200
        tmrZoom.Start()
        nTimedZoomCount = 0
        ZoomByTime(Nothing, Nothing)
    End Sub

    Private Sub ZoomByTime(ByVal sender As Object, ByVal e As EventArgs)
        If nTimedZoomCount < 100 Then
            nTimedZoomCount += 1
            ' The first call makes the large step and later ticks the small one; after 100 steps
            ' the timer stops on its own.
            Zoom(oMouseOver Is btnZoomIn, IIf(nTimedZoomCount > 1, 0.01, ZOOM_AMOUNT))
        Else
            tmrZoom.Stop()
        End If
    End Sub

    Private Sub btnZoom_MouseUp(ByVal sender As Object, ByVal e As EventArgs) Handles btnZoomIn.MouseUp, btnZoomOut.MouseUp, btnZoomIn.MouseLeave, btnZoomOut.MouseLeave, btnZoomIn.MouseCaptureChanged, btnZoomOut.MouseCaptureChanged
        tmrZoom.Stop()
    End Sub

    Private Sub Bezier_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        tmrZoom.Stop()
        RemoveHandler tmrZoom.Tick, AddressOf ZoomByTime
    End Sub

    ''' <summary>
    ''' The wheel is caught at form level and acts only while the cursor, in form client
    ''' coordinates, is over a zoom button or the panel.
    ''' </summary>
    Private Sub pbData_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Dim rBtnZoom_In, rBtnZoomOut, rpbBezier As Rectangle
        Dim mPosn As Point = PointToClient(MousePosition)
        rBtnZoom_In = New Rectangle(btnZoomIn.Location, btnZoomIn.Size)
        rBtnZoomOut = New Rectangle(btnZoomOut.Location, btnZoomOut.Size)
        rpbBezier = New Rectangle(pbBezier.Location, pbBezier.Size)
        If rBtnZoom_In.Contains(mPosn) Or rBtnZoomOut.Contains(mPosn) Or rpbBezier.Contains(mPosn) Then
            Zoom(e.Delta > 0, ZOOM_AMOUNT)
        End If
    End Sub

    ''' <summary>
    ''' Zooms about the panel centre. Zoom in multiplies by 1+n and zoom out by 1/(1+n), so 0.25
    ''' gives 1.25 and 0.8, and one in followed by one out cancels.
    ''' </summary>
    Private Sub Zoom(ByVal bZoomIn As Boolean, ByVal nChange As Single)
        Dim nZoom_Old As Double = nZoom
        Dim dZoom As Single = 0.0

        Try
            ' Does nothing when the button for that direction is disabled.
            If bZoomIn And btnZoomIn.Enabled Then
                dZoom = 1 + nChange
            ElseIf Not bZoomIn And btnZoomOut.Enabled Then
                dZoom = 1 / (1 + nChange)
            Else
                Exit Sub
            End If
            nZoom *= dZoom
            nScale_M /= dZoom

            For Each BC As BezierControl In BezierControls
                With BC
                    ZoomPoint(.X, .Y, dZoom)
                    ZoomPoint(.X_in, .Y_in, dZoom)
                    ZoomPoint(.X_out, .Y_out, dZoom)
                End With
            Next
            If ptBezier.Count > 0 Then BezierVertices()

            CalcScrollBars()
        Catch ex As System.OverflowException
            MsgBox("Maximum zoom has been exceeded")
            Zoom(False, 0.5)
        Finally
            RefreshData()
        End Try

    End Sub

    ''' <summary>
    ''' Scales one point about the panel centre; a point at the centre stays where it is.
    ''' </summary>
    Private Sub ZoomPoint(ByRef x As Single, ByRef y As Single, ByVal kZoom As Double)
        x = (x - pbBezier.Width / 2) * kZoom + pbBezier.Width / 2
        y = (y - pbBezier.Height / 2) * kZoom + pbBezier.Height / 2
    End Sub

    ''' <summary>
    ''' Shows each scroll bar only when the controls plus the BDR margin extend past the visible
    ''' area; handles do not count toward the extent.
    ''' </summary>
    Private Sub CalcScrollBars()
        Dim x_max As Integer
        Dim x_min As Integer
        Dim y_max As Integer
        Dim y_min As Integer
        Dim w_PB As Integer
        Dim h_PB As Integer
        If gpObj IsNot Nothing Then
            Try
                x_max = Int32.MinValue
                x_min = Int32.MaxValue
                y_max = Int32.MinValue
                y_min = Int32.MaxValue
                For Each BC As BezierControl In BezierControls
                    x_max = Max(CInt(BC.X), x_max)
                    x_min = Min(CInt(BC.X), x_min)
                    y_max = Max(CInt(BC.Y), y_max)
                    y_min = Min(CInt(BC.Y), y_min)
                Next

                If pbBezier.Width > 10 And pbBezier.Height > 10 And (x_max <> 0 Or x_min <> 0 Or y_max <> 0 Or y_min <> 0) Then
                    w_PB = pbBezier.Width
                    h_PB = pbBezier.Height

                    ' The horizontal bar is tested again after the vertical one, because the
                    ' vertical bar narrows the width, and the horizontal bar in turn reduces the
                    ' height used for the vertical test.
                    sb_H.Visible = (x_min - BDR < 0 Or x_max + BDR > w_PB)
                    If sb_H.Visible Then h_PB -= sb_H.Height
                    sb_V.Visible = (y_min - BDR < 0 Or y_max + BDR > h_PB)
                    If sb_V.Visible Then w_PB -= sb_V.Width
                    sb_H.Visible = (x_min - BDR < 0 Or x_max + BDR > w_PB)

                    If sb_H.Visible Then
                        sb_H.LargeChange = w_PB \ 2
                        sb_H.SmallChange = 1

                        ' The range starts at or below 0 and ends at or beyond the visible width,
                        ' less LargeChange.
                        sb_H.Minimum = Min(x_min - BDR, 0) 'value at far left
                        sb_H.Maximum = Max(x_max + BDR, w_PB) - sb_H.LargeChange 'Value at far right
                        sb_H.Value = Max(Min((x_max + BDR) \ (sb_H.Maximum - sb_H.Minimum), sb_H.Maximum), sb_H.Minimum)
                    End If
                    If sb_V.Visible Then
                        sb_V.LargeChange = h_PB \ 2
                        sb_V.SmallChange = 1

                        sb_V.Minimum = Min(y_min - BDR, 0) 'value at far left
                        sb_V.Maximum = Max(y_max + BDR, h_PB) - sb_V.LargeChange 'Value at far right
                        sb_V.Value = Max(Min((y_max + BDR) \ (sb_V.Maximum - sb_V.Minimum), sb_V.Maximum), sb_V.Minimum)
                    End If

                End If

            Catch ex As Exception
                Return
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Scrolling shifts every point, handle included, against the scroll delta; scrolling right by
    ''' 10 moves everything 10 pixels left. The curve is resampled only when it has been built.
    ''' </summary>
    Private Sub sbScroll(ByVal sender As Object, ByVal se As System.Windows.Forms.ScrollEventArgs) Handles sb_H.Scroll, sb_V.Scroll
        Dim nOffset As Single = se.NewValue - se.OldValue

        If nOffset <> 0 Then
            For Each BC As BezierControl In BezierControls
                If nOffset <> 0 Then
                    If sender Is sb_H Then
                        BC.X -= nOffset
                        BC.X_in -= nOffset
                        BC.X_out -= nOffset
                    Else
                        BC.Y -= nOffset
                        BC.Y_in -= nOffset
                        BC.Y_out -= nOffset
                    End If
                End If
            Next
            If ptBezier.Count > 0 Then BezierVertices()
            RefreshData()
        End If
    End Sub

End Class
