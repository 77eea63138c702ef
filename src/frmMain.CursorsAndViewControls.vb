' Drives two measurement cursors, A and B, over the primary trace's curve in a ZedGraph control,
' and handles the zoom levels and the toolbar and menu items that change how traces are viewed.
' Cursor positions are stored as point indices (Aindex, Bindex, Activeindex) into the curve named
' by TraceInfo(PrimaryTraceIndex, 0). ScrollTimer_Tick moves the active cursor while the mouse
' button is held. ScaleCursors keeps A at or before B and redraws the lines and readouts, and
' DoZoom sets the axes around the active cursor and then calls ScaleCursors. Handlers that change
' IOR, offset, unit or sensitivity first update curve points or shared settings, then rerun
' AnalyzeTrace, DoZoom or ScaleCursors and invalidate the graph so it repaints.
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports System.IO
Imports System.Math
Imports EvvaZo.modZedGraph
Imports EvvaZo.modMain
Imports System.Runtime.InteropServices
Imports ZedGraph
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Changes the active cursor
    Private Sub ChangeActiveCursor()
        ' The active cursor's line is drawn solid and the other dashed, and Activeindex takes the
        ' newly active cursor's index so that zoomed views centre on it.
        If AActive = True Then
            AActive = False
            Me.CursorB.Line.Style = Drawing2D.DashStyle.Solid
            Me.CursorA.Line.Style = Drawing2D.DashStyle.Dash
            Activeindex = Bindex
        Else
            AActive = True
            Me.CursorA.Line.Style = Drawing2D.DashStyle.Solid
            Me.CursorB.Line.Style = Drawing2D.DashStyle.Dash
            Activeindex = Aindex
        End If
        ' Above 1x, DoZoom recentres the view on the newly active cursor, and its call to
        ' ScaleCursors refreshes the lines and readouts.
        DoZoom()
        Me.zg1.Invalidate()
    End Sub

    'Stops moving the cursors
    Private Function zg1_MouseUpEvent(ByVal zgControl As ZedGraph.ZedGraphControl, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Handles zg1.MouseUpEvent
        ' Stops the timer that moves the cursor while the button is held. Returning False leaves
        ' ZedGraph's own mouse-up handling in place.
        ScrollTimer.Enabled = False
        Return False 'no menu changes
    End Function

#Region "Keyboard Scroll Timer"
    'Move cursors to the left or to the right
    Private Sub ScrollTimer_Tick(ByVal eventSender As Object, ByVal e As EventArgs) Handles ScrollTimer.Tick
        ' Runs on each timer tick and reads the mouse's screen position. ReverseTransform turns it
        ' into graph units: xx is distance and yy is dB.
        Dim pt As PointF = zg1.PointToClient(Cursor.Position)
        Dim xx, yy As Single
        zg1.GraphPane.ReverseTransform(pt, xx, yy)
        Select Case zoom
            ' At 1x the active cursor jumps straight to the mouse. If the mouse is within ±0.001 ×
            ' ZoomFactor of the cursor's X, nothing happens; with ZoomFactor 4 that band is
            ' ±0.004.
            Case 1
                'Dont scroll if move is less than 1 PW or range
                If xx - zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0))(Activeindex).X < 0.001 * ZoomFactor And xx - zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0))(Activeindex).X > -0.001 * ZoomFactor Then Exit Sub
                'Don't scroll outside of plot area
                If xx < zg1.GraphPane.XAxis.Scale.Min Then
                    ' Clamping keeps the snap inside the visible axis when the mouse is dragged
                    ' past the plot's edges.
                    xx = zg1.GraphPane.XAxis.Scale.Min
                ElseIf xx > zg1.GraphPane.XAxis.Scale.Max Then
                    xx = zg1.GraphPane.XAxis.Scale.Max
                End If
                'Move cursor
                Select Case AActive
                    Case True   'A Cursor Moves
                        ' SnapIndex returns the first point whose X exceeds xx, not the nearest
                        ' one. If that point lies past the axis maximum, the next line steps back
                        ' one point so the cursor stays on screen.
                        Aindex = SnapIndex("A", xx)
                        If zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points(Aindex).X > zg1.GraphPane.XAxis.Scale.Max Then Aindex -= 1
                        Activeindex = Aindex
                    Case False  'B Cursor Moves
                        Bindex = SnapIndex("B", xx)
                        If zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points(Bindex).X > zg1.GraphPane.XAxis.Scale.Max Then Bindex -= 1
                        Activeindex = Bindex
                End Select
                ' ScaleCursors drags the other cursor along if the two have crossed, then redraws
                ' both cursors.
                Me.ScaleCursors()
            Case Else
                ' Above 1x the view follows the cursor. The cursor steps a number of points set by
                ' how far the mouse is from it, instead of jumping to the mouse.
                Dim ActiveIndexX As Single = zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points(Activeindex).X
                Dim PriorPoint, NextPoint As Single
                ' The mouse offset is expressed in hundredths of ZoomFactor. For example,
                ' ZoomFactor 4 with the mouse 0.2 to the right gives 5 points.
                NextPoint = ((xx - ActiveIndexX) * 100) / ZoomFactor
                ' The step threshold is 0.5 at 4x and 0.25 at 8x.
                PriorPoint = 2 / zoom

                ' At 4x and 8x, an offset of at least PriorPoint is raised to a whole step. For
                ' example, 0.3 at 8x becomes 1, so small mouse moves still advance one point.
                If zoom > 2 Then      'fine tunning cursor movements during 1 PW and 1/2 PW
                    Select Case NextPoint
                        Case Is <= -PriorPoint
                            If NextPoint > -1 Then NextPoint = -1
                        Case Is >= PriorPoint
                            If NextPoint < 1 Then NextPoint = 1
                    End Select
                End If

                ' Offsets strictly between -1 and 1 leave the cursor where it is, and larger ones
                ' are capped at 30 points per tick. At 2x, PriorPoint is 1, so no rounding up
                ' happens there.
                Select Case NextPoint     'Limit the number of jumps by the cursor
                    Case Is <= -1
                        If NextPoint < -30 Then NextPoint = -30
                    Case Is >= 1
                        If NextPoint > 30 Then NextPoint = 30
                    Case Else
                        Exit Sub
                End Select

                ' The new index is clamped to the range 0 to Count − 1 of the primary curve.
                Select Case (Activeindex + NextPoint)
                    Case Is < 0
                        Activeindex = 0
                    Case Is > zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points.Count - 1
                        Activeindex = zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points.Count - 1
                    Case Else
                        Activeindex += NextPoint

                End Select

                ' The moved index is written back to whichever cursor is active.
                Select Case AActive
                    Case True
                        Aindex = Activeindex
                    Case False
                        Bindex = Activeindex
                End Select
                ' No clamp to the axis is needed here, because DoZoom recentres both axes on the
                ' new Activeindex.
                DoZoom()
        End Select
        Me.zg1.Invalidate()
    End Sub

    'updates the location of the cursors
    Private Sub ScaleCursors()
        ' When the active cursor crosses the other one, the passive cursor is pushed to the same
        ' index. This keeps Aindex ≤ Bindex, which the distance and loss readouts rely on.
        Dim DistanceText As String
        Dim AX, BX As Single
        Select Case AActive
            Case False
                Activeindex = Bindex
                If Bindex <= Aindex Then Aindex = Bindex
            Case True
                Activeindex = Aindex
                If Aindex >= Bindex Then Bindex = Aindex
        End Select
        Dim ApointXY, BpointXY As PointPair
        Dim LossText As String
        Dim Offset As Single

        ' With a trace loaded, positions and dB values come from the primary curve's points.
        ' Without one, they are derived from the indices alone.
        If TraceCount() <> 0 Then

            ApointXY = zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points(Aindex)
            BpointXY = zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points(Bindex)
            AX = ApointXY.X
            BX = BpointXY.X


            ' Because Aindex ≤ Bindex, this distance is never negative.
            DistanceText = "A-B Distance = " & _
                FormatNumber(BpointXY.X - ApointXY.X, 3) & Unit

            'A-B loss or dB/km Loss is present in the TextObj LossDistanceTxt
            Select Case LossMode
                ' The loss is positive when the trace falls from A to B. For example, A at 20.50
                ' dB and B at 18.25 dB give "2.25 dB".
                Case 1
                    LossText = "A-B Loss = " & _
                        FormatNumber(ApointXY.Y - BpointXY.Y, 2) & " dB"
                Case 2
                    ' Right(Unit, 2) turns " Km" or " Kf" into "Km" or "Kf".
                    LossText = "dB / " & Microsoft.VisualBasic.Right(Unit, 2) & " = " & dBperKmLoss(Aindex, Bindex)
                Case Else   'Splice
                    ' The splice loss is measured at the active cursor's point.
                    LossText = " Splice = " & SpliceLoss(Activeindex)
            End Select

            'Cursor positions and A-B distance are present in the TextObj PosTxt
            PosTxt.Text = "A = " & _
                FormatNumber(ApointXY.X, 3) & Unit & "" & _
                vbLf & "B = " & _
                FormatNumber(BpointXY.X, 3) & Unit & vbLf & _
                DistanceText

            ' The offset shown is the one txtTraceOffset stores in TraceInfo column 7.
            LossDistanceTxt.Text = LossText & _
                vbLf & "Offset = " & _
                FormatNumber(TraceInfo(PrimaryTraceIndex, 7), 2) & " dB" & _
                vbLf & "Event Sens = " & EventSensitivity
        Else    'When not traces displayed
            ' With no trace loaded, an index maps to distance as index / 1000 × DistanceFactor.
            ' For example, index 250 is 0.250 in Km and 0.820 in Kf.
            AX = Aindex / 1000 * DistanceFactor
            BX = Bindex / 1000 * DistanceFactor
            DistanceText = "A-B Distance = " & _
                FormatNumber(BX - AX, 3) & Unit
            Select Case LossMode
                Case 1
                    LossText = "A-B Loss = N/A"
                Case 2
                    LossText = "dB / " & Microsoft.VisualBasic.Right(Unit, 2) & " = N/A"
                Case Else   'Splice
                    LossText = " Splice = N/A"
            End Select
            PosTxt.Text = "A = " & _
                FormatNumber(AX, 3) & Unit & vbLf & "B = " & _
                FormatNumber(BX, 3) & Unit & vbLf & _
                DistanceText
            LossDistanceTxt.Text = LossText & vbLf & "Offset = N/A" & _
                vbLf & "Event Sens = N/A"
            ' The wavelength, IOR, range and pulse-width boxes are filled only in this no-trace
            ' branch.
            IORWaveTxt.Text = "λ = N/A" & vbLf & "IOR = N/A" & vbLf & _
                             "Zoom = " & zoom & "X"
            RangePWTxt.Text = "Range = N/A" & vbLf & "PW = N/A" & vbLf & _
                              "Scan Mode = N/A"
        End If
        'Location of Cursor A
        Select Case AX
            ' A cursor left of the visible range has its line hidden and an arrow label pinned at
            ' the top-left corner.
            Case Is < zg1.GraphPane.XAxis.Scale.Min 'Cursor line
                CursorA.IsVisible = False
                CursorAlbl.Text = "< A"
                CursorAlbl.Location.TopLeft = New PointF(zg1.GraphPane.XAxis.Scale.Min, zg1.GraphPane.YAxis.Scale.Max)   'Cursor label
            Case Is > zg1.GraphPane.XAxis.Scale.Max
                ' The label is placed 0.01 × ZoomFactor / zoom inside the right edge so its text
                ' stays within the plot.
                CursorAlbl.Location.TopLeft = New PointF(zg1.GraphPane.XAxis.Scale.Max - (0.01 * ZoomFactor / zoom), zg1.GraphPane.YAxis.Scale.Max)   'Cursor label
                CursorAlbl.Text = "A >"
                CursorA.IsVisible = False
            Case Else
                CursorA.IsVisible = True
                CursorAlbl.Text = "A"
                ' The line starts at the bottom of the Y axis and is given the full Y span as its
                ' height.
                CursorA.Location.TopLeft = New PointF(AX, zg1.GraphPane.YAxis.Scale.Min)   'Cursor line
                ' The label is shifted left by 0.01 × ZoomFactor / zoom so it sits over the line.
                ' For example, ZoomFactor 4 at 2x shifts it by 0.02.
                CursorAlbl.Location.TopLeft = New PointF(AX - (0.01 * ZoomFactor / zoom), zg1.GraphPane.YAxis.Scale.Max)   'Cursor label
                CursorA.Location.Height = (zg1.GraphPane.YAxis.Scale.Max - zg1.GraphPane.YAxis.Scale.Min)
        End Select

        'Location of Cursor B
        Select Case BX
            ' Cursor B has only a right-hand arrow case.
            Case Is > zg1.GraphPane.XAxis.Scale.Max
                CursorBlbl.Location.TopLeft = New PointF(zg1.GraphPane.XAxis.Scale.Max - (0.01 * ZoomFactor / zoom), zg1.GraphPane.YAxis.Scale.Max)   'Cursor label
                CursorBlbl.Text = "B >"
                CursorB.IsVisible = False
            Case Else
                CursorB.IsVisible = True
                CursorBlbl.Text = "B"
                CursorB.Location.TopLeft = New PointF(BX, zg1.GraphPane.YAxis.Scale.Min)   'Cursor line
                CursorBlbl.Location.TopLeft = New PointF(BX - (0.01 * ZoomFactor / zoom), zg1.GraphPane.YAxis.Scale.Max)   'Cursor label
                CursorB.Location.Height = (zg1.GraphPane.YAxis.Scale.Max - zg1.GraphPane.YAxis.Scale.Min)
        End Select

        ' When the cursors are close, their labels are pushed apart. The threshold is 14 points
        ' per zoom step, doubled when TraceInfo column 2 is 4.
        Dim PointsBetween As Single = Bindex - Aindex
        Dim TmpVal As Short = 1
        If TraceInfo(PrimaryTraceIndex, 2) = 4 Then TmpVal = 2
        If PointsBetween < 14 * TmpVal / zoom Then

            Select Case PointsBetween
                Case Is <= 1
                    ' The offset shrinks linearly and reaches zero at the threshold. For example,
                    ' with ZoomFactor 1, zoom 1, ScaleFactor 1 and 4 points between, it is 0.014 −
                    ' 0.004 = 0.010.
                    Offset = 0.014 * ZoomFactor / zoom * ScaleFactor
                Case Else
                    Offset = (0.014 * ZoomFactor / zoom - PointsBetween / (1000 * TmpVal) * ZoomFactor / zoom) * ScaleFactor
            End Select
            ' The offset is split evenly: A's label moves left by half and B's label moves right
            ' by half.
            CursorAlbl.Location.TopLeft = New PointF(CursorAlbl.Location.TopLeft.X - Offset / 2, CursorAlbl.Location.TopLeft.Y)
            CursorBlbl.Location.TopLeft = New PointF(CursorBlbl.Location.TopLeft.X + Offset / 2, CursorBlbl.Location.TopLeft.Y)
        End If
    End Sub

    'Finds the closest point to search point on Scale
    Private Function SnapIndex(ByVal cursor As String, ByVal position As Single) As Short
        ' Scans the primary curve in order and returns the first index whose X is greater than
        ' position. If every X is ≤ position, it returns the last index. For example, X values 0,
        ' 0.1, 0.2 with position 0.15 give 2. This assumes X values rise along the curve.
        Dim y As Short
        For y = 0 To zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points.Count - 1
            If zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points(y).X <= position Then
                ' Only the final point is kept when no point lies beyond position.
                If y = (zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points.Count - 1) Then
                    SnapIndex = y
                End If
                Continue For
            End If
            SnapIndex = y
            Exit For
        Next
    End Function
#End Region

#Region "Zooming"
    'Changes the Zoom level
    Private Sub ChangeZoom(ByVal NewZoom As Short)
        ' Nothing happens when no trace is loaded or the zoom is already at that level. The four
        ' buttons behave as a radio group.
        If TraceCount() = 0 Or zoom = NewZoom Then Exit Sub
        Select Case NewZoom
            Case 1
                btn1x.Checked = True
                btn2x.Checked = False
                btn4x.Checked = False
                btn8x.Checked = False
                zoom = 1
            Case 2
                btn1x.Checked = False
                btn2x.Checked = True
                btn4x.Checked = False
                btn8x.Checked = False
                zoom = 2
            Case 4
                btn1x.Checked = False
                btn2x.Checked = False
                btn4x.Checked = True
                btn8x.Checked = False
                zoom = 4
            Case 8
                btn1x.Checked = False
                btn2x.Checked = False
                btn4x.Checked = False
                btn8x.Checked = True
                zoom = 8
        End Select
        ' ZoomFactor is recomputed before DoZoom uses it for axis spans and tick steps.
        ChangeZoomFactor()
        DoZoom()
        zg1.Invalidate()
    End Sub
    'Changes the Zoom Factor
    Private Sub ChangeZoomFactor()
        ' ZoomFactor is DistanceFactor × a range multiplier (1, 4 or 16 for Short, Medium or Long)
        ' × TraceInfo column 2. For example, Long in Kf with column 2 equal to 2 gives 16 ×
        ' 3.28084 × 2 ≈ 104.99.
        If TraceCount() = 0 Then
            ZoomFactor = DistanceFactor
        Else
            Select Case TraceInfo(PrimaryTraceIndex, 5)
                Case "Short"
                    ZoomFactor = DistanceFactor
                Case "Medium"
                    ZoomFactor = 4 * DistanceFactor
                Case "Long"
                    ZoomFactor = 16 * DistanceFactor
            End Select
            'Adjusts the zoom factor according with the number of pulses
            ZoomFactor = ZoomFactor * TraceInfo(PrimaryTraceIndex, 2)
        End If
    End Sub
    'Handles the zooming
    Private Sub DoZoom()
        ' At 1x the X axis runs from 0 to the last point's X, or to ZoomFactor with no trace, and
        ' the Y axis from 0 to 24 dB in whole numbers.
        Dim NewMax, CursorLoc, CurveLoc As Single
        Dim MyCurve As ZedGraph.CurveItem = zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0))
        Select Case zoom
            Case 1
                If TraceCount() = 0 Then
                    NewMax = ZoomFactor
                Else
                    NewMax = MyCurve.Points.Item(MyCurve.Points.Count - 1).X
                End If
                zg1.GraphPane.XAxis.Scale.Min = 0
                zg1.GraphPane.XAxis.Scale.Max = NewMax
                zg1.GraphPane.YAxis.Scale.Min = 0
                zg1.GraphPane.YAxis.Scale.Max = 24
                zg1.GraphPane.YAxis.Scale.Format = "f0"
            Case Else
                'Anything beyond Zoom zoom
                If TraceCount() = 0 Then Exit Sub

                'Centers the view on the active cursor
                CursorLoc = MyCurve(Activeindex).X
                CurveLoc = MyCurve(Activeindex).Y

                ' Above 1x the window is ZoomFactor / zoom wide and 24 / zoom dB tall, centred on
                ' the active point. For example, ZoomFactor 4 at 4x around X 2.0 and Y 15 gives X
                ' 1.5–2.5 and Y 12–18.
                zg1.GraphPane.XAxis.Scale.Min = CursorLoc - ZoomFactor / (zoom * 2)
                zg1.GraphPane.XAxis.Scale.Max = CursorLoc + ZoomFactor / (zoom * 2)
                zg1.GraphPane.YAxis.Scale.Min = CurveLoc - 24 / (zoom * 2)
                zg1.GraphPane.YAxis.Scale.Max = CurveLoc + 24 / (zoom * 2)
                zg1.GraphPane.YAxis.Scale.Format = "f2"
        End Select
        ' Tick marks start at each axis minimum. A major step of 4 / zoom dB always gives six Y
        ' divisions, and above 1x the X step gives four.
        zg1.GraphPane.XAxis.Scale.BaseTic = zg1.GraphPane.XAxis.Scale.Min
        zg1.GraphPane.YAxis.Scale.BaseTic = zg1.GraphPane.YAxis.Scale.Min
        zg1.GraphPane.YAxis.Scale.MajorStep = 4 / zoom
        zg1.GraphPane.XAxis.Scale.MajorStep = 0.25 * ZoomFactor / zoom
        ChangeStaticHeader()
        ' ScaleCursors must run after the scales are set, because cursor visibility and label
        ' placement read Scale.Min and Scale.Max.
        Me.ScaleCursors()
        ' AxisChange recalculates the pane's layout for the new scales.
        zg1.GraphPane.AxisChange()
    End Sub
#End Region

#Region "Loss"
    ''' <summary>
    ''' Returns the loss per distance unit between two indices as (Y1 − Y2) / (X2 − X1). For
    ''' example, X 1.0 at 20 dB and X 3.0 at 19.3 dB give "0.35 dB". It returns "N/A" when the span
    ''' is below TraceInfo column 4 or dBKmThreshold, or when either index is outside the curve.
    ''' </summary>
    Private Function dBperKmLoss(ByVal FirstIndex As Short, ByVal SecondIndex As Short) As String
        Dim TmpThreshold As Short = TraceInfo(PrimaryTraceIndex, 4)
        If SecondIndex - FirstIndex < TmpThreshold Then Return "N/A"
        Dim FirstPoint, SecondPoint As PointPair
        Select Case FirstIndex
            Case Is < 0
                Return "N/A"
            Case Is > zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points.Count - 1
                Return "N/A"
        End Select
        Select Case SecondIndex
            Case Is < 0
                Return "N/A"
            Case Is > zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points.Count - 1
                Return "N/A"
        End Select
        Select Case SecondIndex - FirstIndex
            Case Is >= dBKmThreshold
                FirstPoint = zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points.Item(FirstIndex)
                SecondPoint = zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points.Item(SecondIndex)
                Return FormatNumber((FirstPoint.Y - SecondPoint.Y) / (SecondPoint.X - FirstPoint.X), 2) & " dB"
            Case Else
                Return "N/A"
        End Select
    End Function

    ''' <summary>
    ''' Subtracts the average of SpliceZone points starting SpliceDeadZone + 1 after CursorIndex
    ''' from the average of SpliceZone points ending at CursorIndex. It then removes a slope term of
    ''' (SpliceZone + SpliceDeadZone) × SpliceSlopeAdjust. AnalyzingTrace = True computes the value
    ''' without touching the overlay curves.
    ''' </summary>
    Private Function SpliceLoss(ByVal CursorIndex As Short, Optional ByVal AnalyzingTrace As Boolean = False) As String
        Dim LossHundredths As Short
        Dim i, i2, i3, IndexRemains, i4 As Short
        Dim ASpliceSum, BSpliceSum, CSpliceSum As Single
        With zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0))
            CSpliceSum = (SpliceZone + SpliceDeadZone) * SpliceSlopeAdjust
            ' An index below SpliceZone returns "N/A" and hides both overlays.
            If CursorIndex - SpliceZone < 0 Then
                zg1.GraphPane.CurveList.Item("SpliceCurve1").IsVisible = False
                zg1.GraphPane.CurveList.Item("SpliceCurve2").IsVisible = False
                Return "N/A"
            End If
            'checks if B in within file range
            IndexRemains = 0
            ' The overshoot is how far the after-window would run past the last point. For
            ' example, with Count 100, CursorIndex 95, zone 5 and dead zone 2, the overshoot is 2.
            ' That is within SpliceZone / 2, so IndexRemains is 3 and only points 98–99 are
            ' averaged, divided by 2.
            Select Case (CursorIndex + SpliceZone + SpliceDeadZone) - .Points.Count
                Case Is > SpliceZone / 2
                    If AnalyzingTrace = False Then
                        zg1.GraphPane.CurveList.Item("SpliceCurve1").IsVisible = False
                        zg1.GraphPane.CurveList.Item("SpliceCurve2").IsVisible = False
                    End If
                    Return "N/A"
                Case Is >= 0
                    IndexRemains = 1 + (CursorIndex + SpliceZone + SpliceDeadZone) - .Points.Count
            End Select
            ASpliceSum = 0
            BSpliceSum = 0
            For i = CursorIndex - SpliceZone + 1 To CursorIndex
                ASpliceSum += .Points(i).Y
            Next
            ASpliceSum = ASpliceSum / SpliceZone

            For i2 = CursorIndex + SpliceDeadZone + 1 To CursorIndex + SpliceZone + SpliceDeadZone - IndexRemains
                BSpliceSum += .Points(i2).Y
            Next
            BSpliceSum = BSpliceSum / (SpliceZone - IndexRemains)

            Dim LossVal As Single = ASpliceSum - BSpliceSum - CSpliceSum
            ' Truncation cuts toward zero, so 0.237 becomes 0.23 and −0.237 becomes −0.23.
            LossHundredths = Truncate(LossVal * 100)
            ' The result always has a leading digit, and negative values use a minus sign rather
            ' than parentheses.
            SpliceLoss = FormatNumber(LossHundredths / 100, 2, TriState.True, TriState.False) & " dB"
            ' In splice mode the two overlay curves show the windows: SpliceCurve1 runs backwards
            ' from Activeindex, and SpliceCurve2 starts past the dead zone. Each overlay must
            ' already hold SpliceZone points to be overwritten.
            If LossMode = 3 And AnalyzingTrace = False Then
                zg1.GraphPane.CurveList.Item("SpliceCurve1").IsVisible = True
                zg1.GraphPane.CurveList.Item("SpliceCurve2").IsVisible = True
                For i3 = 0 To SpliceZone - 1
                    zg1.GraphPane.CurveList.Item("SpliceCurve1").Points(i3).X = .Points(Activeindex - i3).X
                    zg1.GraphPane.CurveList.Item("SpliceCurve1").Points(i3).Y = .Points(Activeindex - i3).Y
                Next
                For i4 = 0 To SpliceZone - 1
                    i2 = Activeindex + i4 + SpliceDeadZone + 1
                    ' Past the end of the trace, the last point is repeated.
                    If i2 >= .Points.Count - 1 Then i2 = .Points.Count - 1
                    zg1.GraphPane.CurveList.Item("SpliceCurve2").Points(i4).X = .Points(i2).X
                    zg1.GraphPane.CurveList.Item("SpliceCurve2").Points(i4).Y = .Points(i2).Y
                Next
            End If
        End With
    End Function
#End Region

#Region "Trace View Controls"
    Private Sub tsbDropDown_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbIOR.Click, tsbLossMode.Click, tsbEventSensitivity.Click, tsbOffset.Click, tsbUnit.Click, tsbZoom.Click, tsbIOR.MouseEnter, tsbLossMode.MouseEnter, tsbEventSensitivity.MouseEnter, tsbOffset.MouseEnter, tsbUnit.MouseEnter, tsbZoom.MouseEnter
        ' Clicking or hovering over any of these toolbar items opens its drop-down.
        CType(sender, ToolStripDropDownItem).ShowDropDown()
    End Sub

    'Both key events take Enter: Windows raises KeyDown for it, Mono raises only KeyUp in a drop-down's box;
    'where both arrive, the second run changes nothing, the value being stored by then
    'A new IOR rescales the primary trace's distances, which go with 1.5 / IOR as LoadTrace computes them
    Private Sub IORbox_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IORbox.KeyDown, IORbox.KeyUp
        If e.KeyCode <> Keys.Enter Or TraceCount() = 0 Then Exit Sub
        ' Non-numeric or non-positive input is replaced by the stored IOR and nothing else
        ' changes.
        If Not IsNumeric(IORbox.Text) OrElse CSng(IORbox.Text) <= 0 Then
            IORbox.Text = TraceInfo(PrimaryTraceIndex, 1)
            Exit Sub
        End If
        ' The scale is the old IOR over the new one. For example, changing from 1.4680 to 1.4700
        ' multiplies every X by about 0.99864.
        Dim Scale As Single = CSng(TraceInfo(PrimaryTraceIndex, 1)) / CSng(IORbox.Text)
        For Each Point As PointPair In CType(zg1.GraphPane.CurveList(TraceInfo(PrimaryTraceIndex, 0)).Points, PointPairList)
            Point.X *= Scale
        Next
        ' SaveTrace writes this text as the IOR line, which LoadTrace finds by its period.
        TraceInfo(PrimaryTraceIndex, 1) = Format(CSng(IORbox.Text), "0.0000")
        IORbox.Text = TraceInfo(PrimaryTraceIndex, 1)
        ' Events are reanalysed on the rescaled points. DoZoom then resets the 1x axis, whose
        ' maximum is the last point's X.
        AnalyzeTrace()
        DoZoom()
        zg1.Invalidate()
    End Sub

    'The primary curve moves by the new offset less the old one; Enter comes as KeyDown or KeyUp, as above
    Private Sub txtTraceOffset_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtTraceOffset.KeyDown, txtTraceOffset.KeyUp
        If e.KeyCode <> Keys.Enter Or TraceCount() = 0 Then Exit Sub
        ' Non-numeric input is replaced by the stored offset.
        If Not IsNumeric(txtTraceOffset.Text) Then
            txtTraceOffset.Text = CSng(TraceInfo(PrimaryTraceIndex, 7))
            Exit Sub
        End If
        ' Only the difference is applied. For example, a stored 0.5 with 2 entered adds 1.5 dB to
        ' every point, and entering 2 again shifts nothing.
        Dim Shift As Single = CSng(txtTraceOffset.Text) - CSng(TraceInfo(PrimaryTraceIndex, 7))
        For Each Point As PointPair In CType(zg1.GraphPane.CurveList(TraceInfo(PrimaryTraceIndex, 0)).Points, PointPairList)
            Point.Y += Shift
        Next
        TraceInfo(PrimaryTraceIndex, 7) = CSng(txtTraceOffset.Text)
        AnalyzeTrace()
        DoZoom()
        zg1.Invalidate()
    End Sub

    Private Sub btnLoss_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLoss2pt.Click, btnLossdBKm.Click, btnLossSplice.Click
        ' Only the clicked button stays checked, so exactly one loss mode is active.
        btnLoss2pt.Checked = sender Is btnLoss2pt
        btnLossdBKm.Checked = sender Is btnLossdBKm
        btnLossSplice.Checked = sender Is btnLossSplice
        Select Case True
            Case btnLoss2pt.Checked : LossMode = 1
            Case btnLossdBKm.Checked : LossMode = 2
            Case Else : LossMode = 3
        End Select
        ' SpliceLoss shows the splice curves in mode 3; the other modes hide them.
        If LossMode <> 3 And TraceCount() <> 0 Then
            zg1.GraphPane.CurveList.Item("SpliceCurve1").IsVisible = False
            zg1.GraphPane.CurveList.Item("SpliceCurve2").IsVisible = False
        End If
        ' ScaleCursors rebuilds the loss text in the new mode. In mode 3 its call to SpliceLoss
        ' makes the overlays visible.
        ScaleCursors()
        zg1.Invalidate()
    End Sub

    Private Sub sens_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles sensHigh.Click, sensMed.Click, sensLow.Click
        sensHigh.Checked = sender Is sensHigh
        sensMed.Checked = sender Is sensMed
        sensLow.Checked = sender Is sensLow
        Select Case True
            Case sensHigh.Checked : EventSensitivity = "High"
            Case sensMed.Checked : EventSensitivity = "Med"
            Case Else : EventSensitivity = "Low"
        End Select
        ' AnalyzeTrace reruns after the change, and ScaleCursors then prints the new value in the
        ' Event Sens line.
        AnalyzeTrace()
        ScaleCursors()
        zg1.Invalidate()
    End Sub

    'Km or Kf: every trace on the graph is rescaled by the new DistanceFactor over the old one
    Private Sub btnUnit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnKm.Click, btnKf.Click
        btnKm.Checked = sender Is btnKm
        btnKf.Checked = sender Is btnKf
        Dim NewFactor As Single = 1.0!
        Unit = " Km"
        If btnKf.Checked Then
            NewFactor = 3.28084
            Unit = " Kf"
        End If
        Dim Cnt As Int16
        ' TraceInfo has slots 0 to 4, and an empty name marks an unused slot. The ratio is 3.28084
        ' from Km to Kf, its inverse back to Km, and 1 when the current unit is clicked again.
        For Cnt = 0 To 4
            If TraceInfo(Cnt, 0) <> "" Then
                For Each Point As PointPair In CType(zg1.GraphPane.CurveList(TraceInfo(Cnt, 0)).Points, PointPairList)
                    Point.X *= NewFactor / DistanceFactor
                Next
            End If
        Next
        ' DistanceFactor is updated only after the loop, because the loop divides by the old
        ' factor.
        DistanceFactor = NewFactor
        EventList.Columns(4).Text = "dB/" & Strings.Right(Unit, 2) & " Loss"
        ' ZoomFactor is built from DistanceFactor, so it is recomputed before the axes are
        ' rescaled.
        ChangeZoomFactor()
        AnalyzeTrace()
        DoZoom()
        zg1.Invalidate()
    End Sub

    Private Sub btnZoom_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn1x.Click, btn2x.Click, btn4x.Click, btn8x.Click
        Select Case True
            Case sender Is btn1x : ChangeZoom(1)
            Case sender Is btn2x : ChangeZoom(2)
            Case sender Is btn4x : ChangeZoom(4)
            Case sender Is btn8x : ChangeZoom(8)
        End Select
    End Sub

    Private Sub tsbChangeCursor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbChangeCursor.Click
        ChangeActiveCursor()
    End Sub

    'Puts A at a quarter and B at three quarters of the distance range on screen
    Private Sub btnBringCursorsToScreen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnBringCursorsToScreen.Click
        If TraceCount() = 0 Then Exit Sub
        With zg1.GraphPane.XAxis.Scale
            ' For example, with an axis of 0 to 4, A snaps to the first point past 1.0 and B to
            ' the first past 3.0.
            Aindex = SnapIndex("A", .Min + (.Max - .Min) / 4)
            Bindex = SnapIndex("B", .Max - (.Max - .Min) / 4)
        End With
        ' ScaleCursors resets Activeindex from the active cursor and redraws both cursors.
        ScaleCursors()
        zg1.Invalidate()
    End Sub

    Private Sub tsbHeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbHeader.Click
        ' The primary trace's name, the same key that selects its curve, is passed as the file
        ' path.
        ShowHeader(TraceInfo(PrimaryTraceIndex, 0))
    End Sub

    Private Sub ShowHeaderContextMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShowHeaderContextMenuItem.Click
        If TraceList.SelectedItems.Count = 0 Then Exit Sub
        ShowHeader(TraceListDirectory & TraceList.SelectedItems(0).Text)
    End Sub

    'The header fields under the labels clsPrintOTDR.DrawHeader prints
    Private Sub ShowHeader(ByVal TraceFileName As String)
        ' ReadHeader fills Header, whose fields are listed in the printed order rather than by
        ' index. The dialog title is the file name without its folder.
        ReadHeader(TraceFileName)
        MessageBox.Show("Job Number/Description: " & Header(0) & vbLf & "Company Name: " & Header(1) & vbLf & _
            "Customer: " & Header(3) & vbLf & "Test Date: " & Header(2) & vbLf & "Operator: " & Header(6) & vbLf & _
            "Model Number: " & Header(5) & vbLf & "Fiber Type: " & Header(9) & vbLf & "Serial Number: " & Header(4) & vbLf & _
            "Cable Type: " & Header(10) & vbLf & "Cable ID: " & Header(7) & vbLf & "Location From: " & Header(11) & vbLf & _
            "Fiber ID: " & Header(8) & vbLf & "Location To: " & Header(12) & vbLf & "Notes: " & Header(13), Path.GetFileName(TraceFileName))
    End Sub

    Private Sub RemoveEventContextMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveEventContextMenuItem.Click
        DeleteEvents()
    End Sub

    Private Sub AddEventContextMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AddEventContextMenuItem.Click
        If TraceCount() = 0 Then Exit Sub
        frmAddEvent.ShowDialog()
    End Sub

    Private Sub ModifyEventContextMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ModifyEventContextMenuItem.Click
        If EventList.SelectedItems.Count = 0 Then Exit Sub
        ' AddEvent deletes the selected event first while this is set.
        ModifyingEvent = True
        frmAddEvent.ShowDialog()
        ' The dialog is modal, so the flag is cleared only after it closes.
        ModifyingEvent = False
    End Sub

    Private Sub MarkAsEndContextMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MarkAsEndContextMenuItem.Click
        If EventList.SelectedItems.Count = 0 Then Exit Sub
        ' The selected row's first-column text becomes EndEvent before MarkEnd runs.
        EndEvent = EventList.SelectedItems(0).Text
        MarkEnd()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click, HelpToolStripButton.Click
        ' The same help file opens from the menu item and the toolbar button.
        Help.ShowHelp(Me, HelpFile)
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        ' The title and version come from the application's assembly information.
        MessageBox.Show(My.Application.Info.Title & vbLf & "Version " & My.Application.Info.Version.ToString(), "About " & My.Application.Info.Title)
    End Sub
#End Region

End Class
