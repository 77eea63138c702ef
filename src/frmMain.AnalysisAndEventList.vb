' Finds events on the primary trace, lists them in EventList and marks them on the ZedGraph pane,
' then handles the list, wheel and mouse input that moves the A and B cursors. AnalyzeTrace clears
' the list and rebuilds the three marker curves. It scans the curve with MeanDeviation,
' PointDeviation and SlopeDifferential and hands each candidate to AddMarkerPoint, which filters
' it, works out its losses, and adds a row, an EventIndex entry and a marker. EventIndex holds a
' placeholder in slot 0, so event number n maps to EventIndex(n), and each row's text is that
' number. EndEvent holds the end event's number, or 0 when there is none. AddEvent and
' DeleteEvents keep the numbers, EventIndex and EndEvent in step when the user edits events.
Imports ZedGraph
Imports System.Drawing.Drawing2D

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    '*Meas Type*
    'TraceInfo(x,0) = Filename, also the label of its curve in CurveList
    'TraceInfo(x,1) = IOR
    'TraceInfo(x,2) = MeasType (1 normal range, 4 extended)
    'TraceInfo(x,3) = Scan mode (Done, Abort, RealTime)
    'TraceInfo(x,4) = Fewest points for a dB/Km loss
    'TraceInfo(x,5) = Range (Short, Medium, Long)
    'TraceInfo(x,6) = Wavelength
    'TraceInfo(x,7) = Offset
    'TraceInfo(x,8) = kFactor

#Region "Analysis"
    ''' <summary>
    ''' Scans the primary trace one point at a time for three kinds of event. An outer test flags a
    ''' candidate point, and an inner look-ahead of up to eight points decides its type.
    ''' AddMarkerPoint then accepts or rejects it. Event numbers come from LoopCounter, which
    ''' advances only on accepted events.
    ''' </summary>
    Private Sub AnalyzeTrace()
        If TraceCount() = 0 Then Exit Sub

        Dim LoopCounter As Short = 1
        Dim SkipCounter As Short = 0
        Dim ResetCounter As Short = 0

        Dim EventType As Short '0=Sat, 1=Splice, 2=Connector loss
        Dim EventCancelled As Boolean
        Dim NoiseMultiplier As Single
        Dim SlopeDifferentialThreshold As Single
        Dim ZeroPoint As Short

        ' ZeroPoint is where the scan starts; it depends on MeasType and range. Its values of 8,
        ' 16 or 32 keep the reads of MeanDeviation (7 points back) and SlopeDifferential (8 points
        ' back) inside the curve.
        Dim MyCurve As CurveItem = zg1.GraphPane.CurveList(TraceInfo(PrimaryTraceIndex, 0))
        Select Case TraceInfo(PrimaryTraceIndex, 2)
            Case 1
                Select Case TraceInfo(PrimaryTraceIndex, 5) 'range
                    Case "Short" : ZeroPoint = 32
                    Case "Medium" : ZeroPoint = 32
                    Case "Long" : ZeroPoint = 16
                End Select
            Case 4
                Select Case TraceInfo(PrimaryTraceIndex, 5) 'range
                    Case "Short" : ZeroPoint = 32
                    Case "Medium" : ZeroPoint = 16
                    Case "Long" : ZeroPoint = 8
                End Select
        End Select
        ' A higher sensitivity uses a lower rise threshold. NoiseMultiplier is the divisor for
        ' MeanDeviation, so a multiplier of 4 gives a noise threshold half the size of a
        ' multiplier of 2.
        Select Case EventSensitivity
            Case "High"
                NoiseMultiplier = 4
                SlopeDifferentialThreshold = 0.376
            Case "Med"
                NoiseMultiplier = 4
                SlopeDifferentialThreshold = 0.941
            Case "Low"
                NoiseMultiplier = 2
                SlopeDifferentialThreshold = 1.5
        End Select

        ClearEventList()

        ' The array elements are left as Nothing and are only passed as the point lists of the
        ' three marker curves. AddMarkerPoint later finds those curves by their labels,
        ' EventMarkerType0 to EventMarkerType2, so they must exist before the scan.
        Dim EventArray(2) As PointPairList
        EventMarkers(EventArray(0), "EventMarkerType0", SymbolType.Triangle)
        EventMarkers(EventArray(1), "EventMarkerType1", SymbolType.TriangleDown)
        EventMarkers(EventArray(2), "EventMarkerType2", SymbolType.Diamond)

        Dim NoiseMultThresh As Single
        Dim PointDeviat As Single
        Dim SlopeDiff As Single
        Dim ThreshCounter As Short
        Dim PosCounter As Short
        Dim NegCounter As Short
        Dim x As Short
        Dim DiffCalc As Single
        Dim ResetThreshCounter As Boolean

        ' The upper bound stops four points short of the end, so PointDeviation always has its y +
        ' 4 point. SlopeDifferential returns 0 in the last eight points.
        For y As Short = ZeroPoint To MyCurve.Points.Count - 5
            x = 0
            ResetThreshCounter = False
            ' SkipCounter jumps over the points just after an accepted event or a noise-floor hit
            ' without computing anything there.
            If SkipCounter > 0 Then
                SkipCounter -= 1
                Continue For
            End If
            ' For the next 12 evaluated points after an event or a floor hit, ResetThreshCounter
            ' turns off the splice and gain slope tests, so only rising (type 0) events can be
            ' found there.
            If ResetCounter > 0 Then
                ResetThreshCounter = True
                ResetCounter -= 1
            End If
            NoiseMultThresh = MeanDeviation(MyCurve, y, NoiseMultiplier)
            PointDeviat = PointDeviation(MyCurve, y)
            SlopeDiff = SlopeDifferential(MyCurve, y)
            ' And binds tighter than Or, so a point is a candidate when its four-point rise beats
            ' both the sensitivity threshold and the noise threshold, or when the size of its
            ' slope change alone beats the noise threshold.
            If PointDeviat > SlopeDifferentialThreshold And PointDeviat > NoiseMultThresh Or Math.Abs(SlopeDiff) > NoiseMultThresh Then
                ThreshCounter = 0
                NegCounter = 0
                PosCounter = 0
                ' Looks at up to eight points from y. The first rule met sets x and EventType. If
                ' no rule is met, x stays 0 and the candidate is dropped.
                For z As Short = 0 To 7
                    Try
                        ' A point below 0.5 is treated as the noise floor. An index past the
                        ' curve's end lands in the Catch. Either way the look-ahead ends, and the
                        ' next 4 points are skipped and the 12 after that lose the slope tests.
                        If MyCurve.Points(y + z).Y < 0.5 Then
                            SkipCounter = 4
                            ResetCounter = 12
                            Exit For
                        End If
                    Catch ex As Exception
                        SkipCounter = 4
                        ResetCounter = 12
                        Exit For
                    End Try
                    DiffCalc = MeanDeviation(MyCurve, y + z, NoiseMultiplier)
                    PointDeviat = PointDeviation(MyCurve, y + z)
                    SlopeDiff = SlopeDifferential(MyCurve, y + z)
                    ' Three points in a row that each rise by more than both thresholds give a
                    ' type 0 event one point after the third. For example, rises at z = 2, 3 and 4
                    ' give x = y + 5.
                    If PointDeviat > SlopeDifferentialThreshold And PointDeviat > DiffCalc Then
                        ThreshCounter += 1
                        If ThreshCounter = 3 Then
                            x = y + z + 1
                            EventType = 0
                            Exit For
                        End If
                    Else : ThreshCounter = 0
                    End If
                    ' Splice and gain need the slope to stay past the noise threshold with the
                    ' same sign across the look-ahead. A counter reaches 7 only after seven steps
                    ' without a neutral point in between, because a neutral point exits the loop.
                    If ResetThreshCounter = False Then
                        If SlopeDiff < -DiffCalc Then
                            ' At z = 7 with seven negative steps already counted, the event is
                            ' accepted only if the four-point change here is also a drop below
                            ' both -DiffCalc and -0.095. If it is not, NegCounter stays at 7 and
                            ' the loop ends without an event.
                            If NegCounter = 7 Then
                                If PointDeviat < -DiffCalc And PointDeviat < -0.095 Then
                                    x = y + 7
                                    EventType = 1
                                    Exit For
                                End If
                            Else
                                NegCounter += 1
                            End If
                        ElseIf SlopeDiff > DiffCalc And SlopeDiff > 0.037F Then
                            If PosCounter = 7 Then
                                If PointDeviat > DiffCalc And PointDeviat >= 0.15 Then
                                    x = y + 7
                                    EventType = 2
                                    Exit For
                                Else
                                    PosCounter += 1
                                End If
                            Else
                                PosCounter += 1
                            End If
                        Else
                            ' A slope change within ±DiffCalc ends the look-ahead, so a pending
                            ' type 0 run stops here as well.
                            Exit For
                        End If
                    End If
                Next
                ' x = 0 can safely mean "no event" because the scan starts at index 8 or higher,
                ' so an event can never sit at index 0.
                If x = 0 Then Continue For
                EventCancelled = False
                ' EventCancelled receives CancelEvent. True means AddMarkerPoint rejected the splice
                ' or gain candidate, so the event number is reused and no points are skipped.
                AddMarkerPoint(EventType, x, LoopCounter, True, EventCancelled)
                If EventCancelled = False Then
                    LoopCounter += 1
                    SkipCounter = 4
                    ResetCounter = 12
                    ' Moving y ahead inside the loop works together with SkipCounter. After an
                    ' event at y = 100, y becomes 104 and Next makes it 105. Points 105 to 108 are
                    ' skipped, evaluation resumes at 109, and the 12 reduced points run from 109
                    ' to 120.
                    y = y + 4
                End If
            End If
        Next
        If EventList.Items.Count = 0 Then Exit Sub
        ' AddMarkerPoint sets EndEvent only when a saturated reflection marks the fiber end.
        ' Without one, the last event is taken as the end. With one, its row's Type column
        ' (sub-item 5) is overwritten with "Possible End".
        If EndEvent = 0 Then
            EndEvent = EventList.Items.Count
        Else : EventList.Items(EndEvent - 1).SubItems(5).Text = "Possible End"
        End If
        MarkEnd()

    End Sub

    '#################################################
    'Add the marker points to the screen
    'EventList = LinePoints that archive the x,y of reflectivity events
    'A marker will be placed on each point that is part of the curvelist FOR EACH EVENTTYPE
    '#################################################
    Private Sub EventMarkers(ByVal EventList As PointPairList, ByVal CurveLabel As String, ByVal MarkerSymbol As SymbolType)
        ' Recreates one marker curve. Its line is transparent, so only the symbols show, and their
        ' fill color follows the primary trace's slot from 0 to 4.
        Dim LineColor As Color
        'If Events were detected, remove them and add them again.
        If TraceCount() Then
            ' The old curve with this label is removed before a new one is added, so repeated
            ' analyses leave one marker curve per event type.
            zg1.GraphPane.CurveList.Remove(zg1.GraphPane.CurveList(CurveLabel))
        End If

        Select Case PrimaryTraceIndex
            Case 0 : LineColor = Color.Red
            Case 1 : LineColor = Color.Blue
            Case 2 : LineColor = Color.Green
            Case 3 : LineColor = Color.Brown
            Case 4 : LineColor = Color.Purple
        End Select

        ' Create an empty pointPair curve
        Dim Myline As LineItem = zg1.GraphPane.AddCurve(CurveLabel, EventList, Color.Transparent, MarkerSymbol)
        With Myline
            With .Symbol
                .Size = 10
                .Border.IsVisible = False    ' This makes the symbol border invisible
                .Fill = New Fill(LineColor, Brushes.Black, FillType.Solid) ' This sets the symbol's fill to solid
            End With
            ' Keeps the marker curve out of the legend.
            .Label.IsVisible = False
        End With
    End Sub

#End Region

#Region "AddEvent"
    '#################################################
    'Return the average deviation from the mean at the current point
    '#################################################
    Private Function MeanDeviation(ByRef MyCurve As CurveItem, ByRef ThisPoint As Short, ByRef NoiseThreshDivider As Single) As Single
        ' Sums the absolute deviations of the 8 points from ThisPoint - 7 to ThisPoint about their
        ' mean, then divides by NoiseThreshDivider, not by 8. For example, the values
        ' 10,10,10,10,12,12,12,12 have mean 11 and a deviation sum of 8, so a divider of 4 gives
        ' 2.
        Dim TotalY As Single = 0
        For x As Short = 0 To 7
            TotalY += MyCurve.Points(ThisPoint - x).Y
        Next
        Dim Mean As Single = TotalY / 8

        Dim Deviation As Single = 0
        For x As Short = 0 To 7
            Deviation += Math.Abs(MyCurve.Points(ThisPoint - x).Y - Mean)
        Next

        MeanDeviation = Deviation / NoiseThreshDivider
    End Function

    '#################################################
    'Measure the difference between the current point and the MyPoint + 4
    '#################################################
    Private Function PointDeviation(ByRef MyCurve As CurveItem, ByVal ThisPoint As Short) As Single
        ' Gives Y(ThisPoint + 4) - Y(ThisPoint), a positive number on a rise. It gives 0 when the
        ' point four ahead is past the end.
        Dim Difference As Single
        If ThisPoint + 4 <= MyCurve.Points.Count - 1 Then
            Difference = MyCurve(ThisPoint + 4).Y - MyCurve(ThisPoint).Y
        End If
        Return Difference
    End Function

    '#################################################
    'Measure the difference between slopes. The difference between MyPoint and point - 8 and the difference by MyPoint and + 8
    '#################################################
    Private Function SlopeDifferential(ByRef MyCurve As CurveItem, ByRef ThisPoint As Short) As Single
        ' Works out Y(p - 8) + Y(p + 8) - 2·Y(p). A straight run such as 20, 18, 16 gives 0, while
        ' a step down after p, such as 20, 18, 14, gives -2. It returns 0 within eight points of
        ' the end and needs p of at least 8.
        If ThisPoint + 8 > MyCurve.Points.Count - 1 Then
            SlopeDifferential = 0
        Else
            SlopeDifferential = (MyCurve.Points(ThisPoint - 8).Y - MyCurve(ThisPoint).Y) - (MyCurve(ThisPoint).Y - MyCurve.Points(ThisPoint + 8).Y)
        End If
    End Function

    '#################################################
    'End Event marked in Event=listview
    '#################################################
    Private Sub MarkEnd()
        ' Rebuilds the single End row from EventIndex(EndEvent). That row's loss is measured from
        ' point 16 to the end point, and its dB/km figure covers the same span, so EndEvent must
        ' already name an existing event.
        Dim lstitem As ListViewItem
        Dim MyCurve As CurveItem = zg1.GraphPane.CurveList(TraceInfo(PrimaryTraceIndex, 0))
        Dim InitialLoss As Single = MyCurve.Points(16).Y - MyCurve.Points(EventIndex(EndEvent)).Y
        If EndList.Items.Count Then EndList.Items.Clear()
        lstitem = EndList.Items.Add("End?") 'Number
        lstitem.SubItems.Add(FormatNumber(MyCurve.Points(EventIndex(EndEvent)).X, 3) & Unit) 'Distance
        lstitem.SubItems.Add("N/A") 'Loss 
        lstitem.SubItems.Add(FormatNumber(InitialLoss, 2) & " dB") 'Reflectance
        lstitem.SubItems.Add(dBperKmLoss(16, EventIndex(EndEvent))) 'dBperKmLoss
        lstitem.SubItems.Add("Link") 'Type
    End Sub


    '#################################################
    'Put a marker on the graph, including small lines on either side (to errase false overlap event points)
    '#################################################
    Private Sub AddMarkerPoint(ByVal EventType As Short, ByVal IndexOfEvent As Short, ByRef EventNumber As Short, Optional ByVal FromAnalyze As Boolean = False, Optional ByRef CancelEvent As Boolean = False)
        ' Builds one event row. When called from AnalyzeTrace, it can reject a splice or gain
        ' candidate through CancelEvent before changing anything. Manual calls skip the filters
        ' and insert the row at EventNumber, renumbering the rows after it.
        Dim LossAtReflectance As String
        Dim FiberType As Short
        Dim ThisItem As ListViewItem
        Dim PreviousEventIndex As Short
        ' The saturation level is 23.33 plus the trace's Offset, so a trace with offset 2
        ' saturates at 25.33.
        Dim SatLevel As Single = 23.33 + CDbl(TraceInfo(PrimaryTraceIndex, 7))
        Dim MyCurve As CurveItem = zg1.GraphPane.CurveList(TraceInfo(PrimaryTraceIndex, 0))
        Dim EventPoint As New PointPair(MyCurve.Points(IndexOfEvent))


        ' FiberType is how many points at or above saturation are needed to call a reflection the
        ' fiber end. For example, normal-range Short needs 7 of the 11 points from the event
        ' onward.
        Select Case TraceInfo(PrimaryTraceIndex, 2)
            Case 1
                Select Case TraceInfo(PrimaryTraceIndex, 5) ' range
                    Case "Short"
                        FiberType = 7
                    Case "Medium"
                        FiberType = 12
                    Case "Long"
                        FiberType = 6
                End Select
            Case 4
                Select Case TraceInfo(PrimaryTraceIndex, 5) ' range
                    Case "Short"
                        FiberType = 2
                    Case "Medium"
                        FiberType = 6
                    Case "Long"
                        FiberType = 3
                End Select
        End Select

        ' The SpliceLoss text, which may be "N/A", is shown in the row and is also parsed by the
        ' splice and gain filters below.
        Dim SpliceLossAtIndex As String = SpliceLoss(IndexOfEvent, True)

        If EventNumber = 1 Then
            ' The loss is measured from 16 points past the previous event, or from point 32 for
            ' the first event; past the curve's end it is N/A.
            PreviousEventIndex = 16
        Else : PreviousEventIndex = EventIndex(EventNumber - 1)
        End If

        ' For a manual insert, EventIndex(EventNumber - 1) is still the event before the new one,
        ' because the insert into EventIndex happens further down.
        Dim InitialLoss As String = If(PreviousEventIndex + 16 < MyCurve.NPts, FormatNumber(MyCurve.Points(PreviousEventIndex + 16).Y - EventPoint.Y, 2) & " dB", "N/A")
        LossAtReflectance = dBperKmLoss(PreviousEventIndex + 16, IndexOfEvent)

        Dim EventDescription As String = ""
        Select Case EventType
            Case 0
                ' An event fewer than four points from the curve's end runs off it, as a fiber end.
                If IndexOfEvent + 4 >= MyCurve.NPts OrElse MyCurve.Points(IndexOfEvent + 4).Y > SatLevel Then
                    EventDescription = "Sat"
                    Dim SatCounter As Short = 0
                    ' Stops early and marks this event as the end if the curve runs out, or once
                    ' FiberType saturated points have been counted. The saturated points need not
                    ' be in a row.
                    For y As Short = 0 To FiberType + 3
                        If IndexOfEvent + y >= MyCurve.NPts Then
                            EndEvent = EventNumber
                            Exit For
                        End If
                        If MyCurve.Points(IndexOfEvent + y).Y >= SatLevel Then
                            SatCounter = SatCounter + 1
                        End If
                        If SatCounter = FiberType Then
                            EndEvent = EventNumber
                            Exit For
                        End If
                    Next
                Else
                    Dim x As Short
                    Dim EventPeak As Single
                    ' EventPeak starts at 0 and takes the highest Y among the event point and the
                    ' four after it.
                    For x = 0 To 4
                        If MyCurve.Points(IndexOfEvent + x).Y > EventPeak Then
                            EventPeak = MyCurve.Points(IndexOfEvent + x).Y
                        End If
                    Next
                    Dim PositCalcLoss As Single = EventPeak - MyCurve.Points(IndexOfEvent).Y
                    ' With a peak 5 dB above the event point, 10^(5/5) - 1 = 9 and 10·log10(9) ≈
                    ' 9.54, so the reflectance is kFactor - 9.54, rounded to whole dB.
                    Dim ReflectCalc As Single = TraceInfo(PrimaryTraceIndex, 8) - (10 * Math.Log10((10 ^ (PositCalcLoss / 5)) - 1)) 'from igor procedure file
                    EventDescription = FormatNumber(ReflectCalc, 0) & " dB"
                End If
            Case 1
                If FromAnalyze = True Then
                    Dim SpliceThresh As Single
                    Select Case EventSensitivity
                        Case "High"
                            SpliceThresh = 0.1
                        Case "Med"
                            SpliceThresh = 0.2
                        Case "Low"
                            SpliceThresh = 0.5
                    End Select

                    'Only mark if...
                    If SpliceLossAtIndex = "N/A" Then CancelEvent = True : Exit Sub
                    'If splice loss is less than threshold and Point deviation is greater than -2.5*threshold for VWM-2300 -- splice in sat.             
                    If CSng(Strings.Left(SpliceLossAtIndex, InStr(SpliceLossAtIndex, ".") + 2)) < SpliceThresh AndAlso PointDeviation(MyCurve, IndexOfEvent) > -(SpliceThresh * 2.5) Then CancelEvent = True : Exit Sub
                    'If Y = 8 points in front of the event is greater than the event by the SpliceThresh amount
                    If MyCurve.Points(IndexOfEvent + 8).Y > MyCurve.Points(IndexOfEvent).Y - SpliceThresh Then CancelEvent = True : Exit Sub
                End If
                EventDescription = "Splice"
            Case 2
                If FromAnalyze = True Then
                    Dim GainThresh As Single
                    Select Case EventSensitivity
                        Case "High"
                            GainThresh = 0.2
                        Case "Med"
                            GainThresh = 0.4
                        Case "Low"
                            GainThresh = 0.5
                    End Select
                    'Only Mark if...
                    If SpliceLossAtIndex = "N/A" Then CancelEvent = True : Exit Sub
                    'If the splice loss is less than gain threshold
                    If CSng(Strings.Left(SpliceLossAtIndex, InStr(SpliceLossAtIndex, ".") + 2)) > -GainThresh Then CancelEvent = True : Exit Sub
                End If
                EventDescription = "Gain"
        End Select

        If FromAnalyze = True Then
            ' When the call comes from analysis, events arrive in scan order, so the row and the
            ' index are appended. EventNumber equals the new row count because rejected candidates
            ' do not advance LoopCounter.
            ThisItem = EventList.Items.Add(CStr(EventNumber))
            EventIndex.Add(IndexOfEvent)
        Else
            ' Slot 0 of EventIndex is the placeholder, so event number n goes in slot n while its
            ' row goes at position n - 1.
            EventIndex.Insert(EventNumber, IndexOfEvent)
            EventList.Items.Insert(EventNumber - 1, CStr(EventNumber))
            ThisItem = EventList.Items(EventNumber - 1)
            ' Each later row's number text is converted, raised by one and written back.
            For x As Short = EventNumber To EventList.Items.Count - 1
                EventList.Items(x).Text = EventList.Items(x).Text + 1
            Next
        End If

        If EventType = 1 Then
            ' Splice markers sit 0.5 above the trace point and the other types sit 0.5 below it.
            ' The marker's X is what DeleteEvents matches on later.
            zg1.GraphPane.CurveList("EventMarkerType" & EventType).AddPoint(EventPoint.X, EventPoint.Y + 0.5)
        Else : zg1.GraphPane.CurveList("EventMarkerType" & EventType).AddPoint(EventPoint.X, EventPoint.Y - 0.5)
        End If
        zg1.Invalidate()

        ThisItem.SubItems.Add(FormatNumber(EventPoint.X, 3) & Unit)
        ThisItem.SubItems.Add(SpliceLossAtIndex)
        ThisItem.SubItems.Add(InitialLoss)
        ThisItem.SubItems.Add(LossAtReflectance)
        ThisItem.SubItems.Add(EventDescription)
        ' ImageIndex records the event type. DeleteEvents uses it to find the marker curve to
        ' remove from.
        ThisItem.ImageIndex = EventType


    End Sub

#End Region

#Region "EventList"
    Private Sub EventList_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnWidthChangedEventArgs) Handles EventList.ColumnWidthChanged
        ' Mono raises this while InitializeComponent sets the widths, before EndList has columns.
        If e.ColumnIndex < EndList.Columns.Count Then EndList.Columns(e.ColumnIndex).Width = EventList.Columns(e.ColumnIndex).Width
    End Sub

    ''' <summary>
    ''' The Delete key removes every selected event.
    ''' </summary>
    Private Sub EventList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles EventList.KeyDown
        If e.KeyCode = Keys.Delete Then
            DeleteEvents()
        End If
    End Sub

    ''' <summary>
    ''' Moves whichever cursor is active, A or B, to the given point index and redraws the zoomed
    ''' view around it.
    ''' </summary>
    Private Sub MoveToEvent(ByVal IndexOfEvent As Short)
        If TraceCount() = 0 Then Exit Sub
        Select Case AActive
            Case False : Bindex = IndexOfEvent : Activeindex = Bindex
            Case True : Aindex = IndexOfEvent : Activeindex = Aindex
        End Select
        DoZoom()
        zg1.Invalidate()
    End Sub

    Private Sub EventList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EventList.Click
        ' This reads as (Count = 0) = False, meaning a row is selected. Row text is the event
        ' number, which indexes EventIndex straight away. Selection changes during a delete are
        ' ignored.
        If EventList.SelectedItems.Count = 0 = False And DeletingEvents = False Then
            MoveToEvent(EventIndex(EventList.SelectedItems(0).Text))
        End If
    End Sub

    Private Sub EventList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles EventList.SelectedIndexChanged
        If EventList.SelectedItems.Count = 0 = False And DeletingEvents = False Then
            MoveToEvent(EventIndex(EventList.SelectedItems(0).Text))
        End If
    End Sub

    Private Sub EndList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndList.Click
        ' EndList holds at most one row, and that row always points to EventIndex(EndEvent).
        If EndList.Items.Count Then
            MoveToEvent(EventIndex(EndEvent))
        End If
    End Sub

    ''' <summary>
    ''' Removes the selected events one at a time, always taking the first selected row, because
    ''' each removal shrinks SelectedItems. DeletingEvents stops the selection handlers from moving
    ''' the cursor while rows are being removed.
    ''' </summary>
    Private Sub DeleteEvents()
        DeletingEvents = True
        Dim PreCount As Short = 0
        Dim BelowY2 As Boolean = False

        Dim MyCurve As String

        For x As Short = 0 To EventList.SelectedItems.Count - 1
            If EventList.SelectedItems.Count = 0 Then Exit For
            Dim ItemIndex As Short = EventList.SelectedItems(0).Index
            MyCurve = "EventMarkerType" & EventList.SelectedItems(0).ImageIndex
            ' Removes the first point on the type's marker curve whose X equals the trace X at
            ' this event's index. The index is read before the EventIndex entry is removed.
            For y As Short = 0 To zg1.GraphPane.CurveList(MyCurve).Points.Count - 1
                If zg1.GraphPane.CurveList(MyCurve).Points(y).X = zg1.GraphPane.CurveList(TraceInfo(PrimaryTraceIndex, 0)).Points(EventIndex(ItemIndex + 1)).X Then
                    zg1.GraphPane.CurveList(MyCurve).RemovePoint(y)
                    Exit For
                End If
            Next
            ' ItemIndex + 1 skips the placeholder in slot 0.
            EventIndex.RemoveAt(ItemIndex + 1)
            EventList.Items(ItemIndex).Remove()
            For y As Short = ItemIndex To EventList.Items.Count - 1
                EventList.Items(y).Text = EventList.Items(y).Text - 1
            Next
            ' If the end event was deleted, the new last event becomes the end and its row is
            ' rebuilt, or the row goes when no event is left. Events after the deleted one shift
            ' down by one.
            If EndEvent = ItemIndex + 1 Then
                EndEvent = EventList.Items.Count
                If EndEvent Then MarkEnd() Else EndList.Items.Clear()
            ElseIf EndEvent > ItemIndex Then
                EndEvent -= 1
            End If
            ' While an event is being moved through AddEvent, only one event is deleted.
            If ModifyingEvent Then Exit For
        Next
        DeletingEvents = False
        zg1.Invalidate()
    End Sub

    ''' <summary>
    ''' Resets the list only when it has rows. The placeholder put back in slot 0 keeps event
    ''' numbers lined up with EventIndex slots.
    ''' </summary>
    Private Sub ClearEventList()
        If EventList.Items.Count = 0 = False Then
            EventList.Items.Clear()
            EndList.Items.Clear()
            EventIndex.Clear()
            EventIndex.Add(Nothing)
            EndEvent = 0
        End If
    End Sub

    ''' <summary>
    ''' Inserts a user-placed event without the splice and gain filters. When an event is being
    ''' modified, the selected event is deleted first, which turns the modification into a move.
    ''' </summary>
    Public Sub AddEvent(ByVal EventType As Short, ByVal LocationIndex As Short)
        If ModifyingEvent Then
            DeleteEvents()
        End If
        Dim EventNumber As Short
        ' The new event takes the number of the first stored event at or after LocationIndex, slot 0
        ' being the placeholder. Past all events, it gets Count + 1.
        For x As Short = 0 To EventList.Items.Count
            ' For example, with EventIndex = [placeholder, 100, 300], a location of 200 gets
            ' number 2 and a location of 400 gets 3. With an empty list, the loop runs only x = 0
            ' and gives 1.
            If x > 0 AndAlso LocationIndex <= EventIndex(x) Then
                EventNumber = x
                Exit For
            ElseIf x = EventList.Items.Count Then
                EventNumber = x + 1
            End If
        Next
        ' An event put in before the end event moves the end event's number up by one.
        If EventNumber <= EndEvent Then EndEvent += 1
        AddMarkerPoint(EventType, LocationIndex, EventNumber)
    End Sub

#End Region

#Region "MouseEvents"
    ''' <summary>
    ''' Each wheel notch moves the active cursor one point. Scrolling up moves it toward index 0 and
    ''' scrolling down moves it away. A step past either end of the trace is ignored.
    ''' </summary>
    Private Sub frmMain_MouseWheel(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        If TraceCount() = 0 Then Exit Sub
        Dim ToIndex As Short
        If e.Delta > 0 Then
            ToIndex = Activeindex - 1
        Else
            ToIndex = Activeindex + 1
        End If
        If ToIndex < 0 Or ToIndex > zg1.GraphPane.CurveList(TraceInfo(PrimaryTraceIndex, 0)).Points.Count - 1 Then
            Exit Sub
        End If
        Activeindex = ToIndex
        Select Case AActive
            Case False : Bindex = Activeindex
            Case True : Aindex = Activeindex
        End Select

        DoZoom()
        zg1.Invalidate()
    End Sub

    '###
    'Mouse leave events of controls used to shift-click the trace name.
    'previously needed to disable another event.
    '###
    Private Sub EventList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles EventList.MouseLeave
        If ChangingTraceName = False Then
            ' Only the form's top-level controls are checked. If one of them has focus, focus goes
            ' to the graph, unless a trace name is being edited.
            For Each ctrl As Control In Me.Controls
                If ctrl.Focused Then zg1.Focus()
            Next
        End If
    End Sub
    Private Sub TraceList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles TraceList.MouseLeave
        If ChangingTraceName = False Then
            For Each ctrl As Control In Me.Controls
                If ctrl.Focused Then zg1.Focus()
            Next
        End If
    End Sub
    Private Sub EndList_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles EndList.MouseLeave
        If ChangingTraceName = False Then
            For Each ctrl As Control In Me.Controls
                If ctrl.Focused Then zg1.Focus()
            Next
        End If
    End Sub
    Private Sub zg1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles zg1.MouseEnter
        If ChangingTraceName = False Then
            For Each ctrl As Control In Me.Controls
                If ctrl.Focused Then zg1.Focus()
            Next
        End If
    End Sub

    ''' <summary>
    ''' The return value goes back to ZedGraph. False lets ZedGraph carry on with its own mouse-down
    ''' handling.
    ''' </summary>
    Private Function zg1_MouseDownEvent(ByVal zgControl As ZedGraphControl, ByVal e As System.Windows.Forms.MouseEventArgs) As Boolean Handles zg1.MouseDownEvent
        If TraceCount() = 0 Then
            Exit Function
        End If

        Select Case e.Button
            Case Windows.Forms.MouseButtons.Left
                Dim myCurve As CurveItem = zg1.GraphPane.CurveList(TraceInfo(PrimaryTraceIndex, 0))
                ' The cursor indices are clamped first, because the primary trace may have fewer
                ' points than the one the cursors were set on.
                If Aindex > myCurve.Points.Count - 1 Then Aindex = myCurve.Points.Count - 1
                If Bindex > myCurve.Points.Count - 1 Then Bindex = myCurve.Points.Count - 1
                Dim screenPt As PointF = New PointF(e.X, e.Y)
                Dim HasValues As Boolean = False
                Dim UpperX, LowerX As Single
                Dim pt2 As Single
                Dim XValue As Single
                UpperX = myCurve.Points(Aindex).X
                LowerX = myCurve.Points(Bindex).X
                ' Turns the click into a graph X value. A click within ±0.005·ZoomFactor of a
                ' cursor's X picks up that cursor. A is tested first, so it wins when both cursors
                ' are in range. A click away from both does nothing.
                zg1.GraphPane.ReverseTransform(screenPt, XValue, pt2)
                If XValue < UpperX + (0.005 * ZoomFactor) And XValue > UpperX - (0.005 * ZoomFactor) Then 'A cursor selected
                    AActive = True
                    CursorB.Line.Style = DashStyle.Dash
                    CursorA.Line.Style = DashStyle.Solid
                    HasValues = True
                    Activeindex = Aindex
                ElseIf XValue < LowerX + (0.005 * ZoomFactor) And XValue > LowerX - (0.005 * ZoomFactor) Then 'B cursor selected
                    AActive = False
                    CursorA.Line.Style = DashStyle.Dash
                    CursorB.Line.Style = DashStyle.Solid
                    HasValues = True
                    Activeindex = Bindex
                Else
                    Exit Function
                End If

                DoZoom()
                zg1.Invalidate()

                ' Starts ScrollTimer for dragging the picked cursor. It ticks every 100 ms at zoom
                ' 1 and every 140 ms when zoomed.
                If zoom = 1 Then
                    ScrollTimer.Interval = 100
                Else
                    ScrollTimer.Interval = 140
                End If
                ScrollTimer.Enabled = True


            Case Windows.Forms.MouseButtons.Right : ChangeActiveCursor()
            Case Windows.Forms.MouseButtons.Middle
                ' The middle button steps the zoom through 1, 2, 4, 8 and back to 1. Any other
                ' zoom value is left unchanged.
                Select Case zoom
                    Case 1 : ChangeZoom(2)
                    Case 2 : ChangeZoom(4)
                    Case 4 : ChangeZoom(8)
                    Case 8 : ChangeZoom(1)
                End Select

        End Select
        Return False
    End Function
#End Region

End Class
