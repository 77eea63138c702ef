Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Math

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub ChangePrimaryTrace(ByVal NewPrimaryTrace As Short)
        'This Routine should be Called after the Primary Trace has been cHanged for
        'whatever reason.
        Dim i As Short
        Dim C As Color

        Dim dist1, dist2 As Single

        'Early Exit If New Primary = "" (Empty String Array)
        If TraceInfo(NewPrimaryTrace, 0) = "" Then Exit Sub

        ' Cursor positions are read as distances from the old primary curve before
        ' PrimaryTraceIndex changes, so SnapIndex can map them onto the new trace, whose sample
        ' spacing can differ. If the old curve cannot be found, nothing is changed.
        Try  'set the Dist1 and Dist2 Variables to the Current Time Positions of A and B cursors
            If TraceCount() = 0 Then
                'if there are no traces loaded - set dist1 & dist2 to values of Aindex & Bindex
                dist1 = Aindex / 1000
                dist2 = Bindex / 1000
            Else
                'grab the current A & B positions from the graph 
                dist1 = zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points(Aindex).X
                dist2 = zg1.GraphPane.CurveList.Item(TraceInfo(PrimaryTraceIndex, 0)).Points(Bindex).X
            End If
        Catch ex As Exception
            Exit Sub
        End Try


        'set the new primary trace
        PrimaryTraceIndex = NewPrimaryTrace

        'set the ior box to this traces ior
        IORbox.Text = TraceInfo(NewPrimaryTrace, 1)

        'find new indexes of A & B 
        Aindex = SnapIndex("A", dist1)
        Bindex = SnapIndex("B", dist2)

        'set the active index
        Select Case AActive
            Case True
                Activeindex = Aindex
            Case False
                Activeindex = Bindex
        End Select

        'find how many deadzone and how many lookahead indexes to use for splice articact
        Select Case TraceInfo(NewPrimaryTrace, 2)
            Case 1
                Select Case TraceInfo(NewPrimaryTrace, 5)
                    Case "Long"
                        SpliceZone = 8
                        SpliceDeadZone = 16
                        SpliceSlopeAdjust = 16.0!
                        dBKmThreshold = 8
                    Case "Medium"
                        SpliceZone = 8
                        SpliceDeadZone = 32
                        SpliceSlopeAdjust = 4.0!
                        dBKmThreshold = 32
                    Case Else 'Short
                        SpliceZone = 8
                        SpliceDeadZone = 32
                        SpliceSlopeAdjust = 1.0!
                        dBKmThreshold = 128
                End Select

            Case Else 'Extended
                Select Case TraceInfo(NewPrimaryTrace, 5)
                    Case "Long"
                        SpliceZone = 8
                        SpliceDeadZone = 8
                        SpliceSlopeAdjust = 32.0!
                        dBKmThreshold = 8
                    Case "Medium"
                        SpliceZone = 32
                        SpliceDeadZone = 32
                        SpliceSlopeAdjust = 8.0!
                        dBKmThreshold = 32
                    Case Else 'Short
                        SpliceZone = 32
                        SpliceDeadZone = 32
                        SpliceSlopeAdjust = 2.0!
                        dBKmThreshold = 128
                End Select
        End Select

        'multiplier for wave that causes splice artifact display, 
        'the longer the wavelength, the smaller the rise will be in this region
        Select Case TraceInfo(NewPrimaryTrace, 6)
            Case 850
                SpliceSlopeAdjust *= 0.0027
            Case 1300
                SpliceSlopeAdjust *= 0.0005
            Case 1310
                SpliceSlopeAdjust *= 0.00033
            Case 1490
                SpliceSlopeAdjust *= 0.00022
            Case 1550
                SpliceSlopeAdjust *= 0.00021
        End Select

        'get rid of old Splice Artifact curves
        Try
            zg1.GraphPane.CurveList.Item("SpliceCurve1").Clear()
            zg1.GraphPane.CurveList.Item("SpliceCurve2").Clear()

        Catch ex As Exception
            'If error then splice artifact traces do not exist and need added
            Dim myPointList As New ZedGraph.PointPairList
            Dim myPointList2 As New ZedGraph.PointPairList

            'create first red vertical line
            Dim Curve As ZedGraph.LineItem = zg1.GraphPane.AddCurve("SpliceCurve1", myPointList, Color.Red, ZedGraph.SymbolType.Default)
            Curve.Line.Width = 3.0F
            Curve.Label.IsVisible = False
            Curve.IsVisible = True

            'create secong red vertical line
            Dim Curve2 As ZedGraph.LineItem = zg1.GraphPane.AddCurve("SpliceCurve2", myPointList2, Color.Red, ZedGraph.SymbolType.Default)
            Curve2.Line.Width = 3.0F
            Curve2.Label.IsVisible = False
            Curve2.IsVisible = True

        End Try


        'set color of closure array to that of trace color
        Select Case NewPrimaryTrace
            Case 0
                C = Color.Red
            Case 1
                C = Color.Blue
            Case 2
                C = Color.Green
            Case 3
                C = Color.Brown
            Case 4
                C = Color.Purple
        End Select
        zg1.GraphPane.CurveList.Item("SpliceCurve1").Color = C
        zg1.GraphPane.CurveList.Item("SpliceCurve2").Color = C

        'add closure curve data x sets of similar points
        For i = 0 To SpliceZone - 1
            zg1.GraphPane.CurveList.Item("SpliceCurve1").AddPoint(0, 0)
            zg1.GraphPane.CurveList.Item("SpliceCurve2").AddPoint(0, 0)
        Next i

        'set temp textbox to value of loss slope for new trace
        txtTraceOffset.Text = TraceInfo(NewPrimaryTrace, 7)

        'Select Event List images to new trace color
        Select Case NewPrimaryTrace
            Case 0
                EventList.SmallImageList = ImageListRed
            Case 1
                EventList.SmallImageList = ImageListBlue
            Case 2
                EventList.SmallImageList = ImageListGreen
            Case 3
                EventList.SmallImageList = ImageListBrown
            Case 4
                EventList.SmallImageList = ImageListPurple
        End Select

        'Analyze new primary trace
        AnalyzeTrace()

        'static header change (range, 
        ChangeStaticHeader()

        'Change Trace List view small images
        SetTraceImages()

        'change Zoom Factor to similar factor for new trace 
        ChangeZoomFactor()

        'Zoom To right Factor on New Primary Trace
        DoZoom()

        zg1.Invalidate()

    End Sub

    ''' <summary>
    ''' Image index 0 to 4 is a slot color, 5 to 9 is its active variant, and 10 means not loaded.
    ''' </summary>
    Private Sub SetTraceImages()
        Dim i As Short
        Dim filename As String
        Dim j As Short

        'Loops through each trace and sets appropriate image
        'iterate through each trace
        For i = 0 To TraceList.Items.Count - 1
            'store the filename so we can compare it agains the trace info array
            filename = TraceListDirectory & TraceList.Items(i).Text

            'first set all images to nonloaded
            TraceList.Items(i).ImageIndex = 10

            For j = 0 To 4
                'if the filename of the trace from the listbox is equal to the filename value stored in the array (meaning we have loaded this trace)
                If TraceInfo(j, 0) = filename Then
                    'make sure to check if its the primary trace
                    If j = PrimaryTraceIndex Then
                        'if this trace is the primary trace tell it to select the active color version (color_active) which starts at 5
                        TraceList.Items(i).ImageIndex = (j + 5)
                    Else
                        'if not the primary trace tell it to use the normal color
                        TraceList.Items(i).ImageIndex = j
                    End If

                    'exit the loop because we found our trace and we do not need to check the rest
                    Exit For
                End If
            Next

        Next

    End Sub

    Private Sub LoadTrace(ByVal FileName As String, ByVal TraceNumber As Short)
        Dim Para1int As Short, TraceIOR As Single
        Dim OptimumIOR As Single
        Dim index As Integer
        Dim mypts As ZedGraph.PointPairList
        Dim Para2 As Boolean, IOR As Boolean
        Dim Para4 As Short
        Dim TraceArray() As Double
        Dim dBKmArray() As Double, Para3 As Short, PrescanMode As Short
        Dim Para2_5Save As Boolean
        Dim Para2_4Save As Boolean, Para2_3Save As Boolean, Para2_2Save As Boolean
        Dim internalLen As Short, K As Integer
        Dim lambda As Single
        Dim myTrace As New ArrayList
        Dim reader1 As StreamReader, myline As String
        Dim C As Color

        Dim multiplier As Short, sum, AverageData As Double, i As Integer

        ReDim TraceArray(1023) : ReDim dBKmArray(1015)

        Try

            'opens the file and reads the data from the otdr trace file
            reader1 = New StreamReader(FileName)
            'runs loop each loop reads in a line from the reader to myline until myline
            'has no value aka null
            Do
                myline = reader1.ReadLine()
                ' VB compares Nothing as an empty string, so a blank line ends the read just like
                ' end of file.
                If myline = Nothing Then Exit Do

                'INSTR looks for a . character in the string
                If InStr(myline, ".") Then
                    'if . character found then convert myline
                    TraceIOR = CSng(myline)
                    Para3 = CShort(reader1.ReadLine())
                    PrescanMode = CShort(reader1.ReadLine())
                    Exit Do
                End If
                ' Para1int trails Para4 by one line. When the dotted IOR line is reached, Para1int
                ' holds the second-to-last integer (the header flag bits) and Para4 holds the last
                ' (the sample divisor). Both also stay in myTrace.
                Para1int = Para4
                Para4 = CShort(myline)
                myTrace.Add(myline)
            Loop
            reader1.Close()
            reader1.Dispose()
            Select Case myTrace.Count
                ' Only integer lines are counted: 4096 data values plus the two header values for
                ' normal range, or 8192 plus two for extended.
                Case 4098
                    GoTo goodfile
                Case 8194
                    GoTo goodfile
                Case Else
                    MessageBox.Show("The File Is Not The Proper Format" & _
                                             vbLf & "Count: " & myTrace.Count, "Cannot Open File")
                    ClearTraceInfo(TraceNumber)
                    Exit Sub
            End Select

        Catch ex As Exception
            ' Any read or conversion failure, such as a non-numeric line, clears the whole slot so
            ' it does not count as loaded. The file is closed first.
            If reader1 IsNot Nothing Then reader1.Close()
            MessageBox.Show(ex.Message)
            ClearTraceInfo(TraceNumber)
            Exit Sub
        End Try


goodfile:

        ' Column map: 0 file, 1 IOR, 2 range code, 3 scan mode, 4 internalLen, 5 pulse width, 6
        ' wavelength, 7 offset, 8 OptimumIOR.
        TraceInfo(TraceNumber, 7) = 0

        TraceInfo(TraceNumber, 1) = TraceIOR     'save ior

        txtTraceOffset.Text = 0

        'Data 1 Data Point
        'read first array
        If Para1int >= 128 Then
            Para1int -= 128
            IOR = True
        Else
            IOR = False
        End If

        If Para1int >= 64 Then
            Para1int -= 64
            Para2 = True
            TraceInfo(TraceNumber, 2) = 4
        Else
            Para2 = False
            TraceInfo(TraceNumber, 2) = 1  'Type of Range (normal-1 or Extended-4)
        End If

        If Para1int >= 32 Then
            Para1int -= 32
            Para2_5Save = True
        Else
            Para2_5Save = False
        End If

        If Para1int >= 16 Then
            Para1int -= 16
            Para2_4Save = True
        Else
            Para2_4Save = False
        End If

        ' Bits 8 and 4 are inverted: a set bit makes the saved flag False.
        If Para1int >= 8 Then
            Para1int -= 8
            Para2_3Save = False
        Else
            Para2_3Save = True
        End If

        Para2_2Save = False
        If Para1int >= 4 Then
            Para1int -= 4
            Para2_2Save = False
        Else
            Para2_2Save = True
        End If

        ' Bit 2 picks Done or Abort from the inverted bit 4; with bit 2 clear the scan is RealTime
        ' regardless.
        If Para1int >= 2 Then
            Para1int -= 2
            If Para2_2Save Then
                TraceInfo(TraceNumber, 3) = "Done"
            Else
                TraceInfo(TraceNumber, 3) = "Abort"
            End If

        Else
            TraceInfo(TraceNumber, 3) = "RealTime"
        End If

        ' Bit 1 alone means Medium, bit 1 together with bit 128 means Long, and bit 1 clear means
        ' Short.
        If Para1int = 1 Then
            If IOR Then
                TraceInfo(TraceNumber, 5) = "Long"
            Else
                TraceInfo(TraceNumber, 5) = "Medium"
            End If
        Else
            TraceInfo(TraceNumber, 5) = "Short"
        End If

        'get trace wavelength
        Select Case Para2_5Save
            Case False
                Select Case Para2_3Save
                    Case True
                        TraceInfo(TraceNumber, 6) = 1310

                    Case Else 'False
                        TraceInfo(TraceNumber, 6) = 1300
                End Select

            Case True
                Select Case Para2_3Save
                    Case True
                        TraceInfo(TraceNumber, 6) = 1550

                    Case Else 'False
                        TraceInfo(TraceNumber, 6) = 850

                End Select

        End Select

        ' Prescan mode 152 shifts 850 to 1310 and 1310 to 1490; 1300 and 1550 are kept.
        If PrescanMode = 152 Then
            Select Case CDbl(TraceInfo(TraceNumber, 6))
                Case 850
                    TraceInfo(TraceNumber, 6) = 1310
                Case 1310
                    TraceInfo(TraceNumber, 6) = 1490
            End Select
        End If


        If Para2 Then
            ReDim TraceArray(2047) : ReDim dBKmArray(2039)
        End If

        '(byte1)+(256×byte2)+(65536×byte3)=sos measurement

        sum = 0

        Select Case TraceInfo(TraceNumber, 5)
            Case "Long"
                multiplier = 8
            Case Else
                multiplier = 16
        End Select

        'Finds Noise Level
        If Para2 Then
            For K = 0 To UBound(TraceArray)
                ' Each sample is built from three byte planes 2048 entries apart. For example,
                ' bytes 10, 2, 0 give 10 + 512 = 522, which is doubled and then divided by Para4.
                ' Entries 0 to 2047 are not read.
                TraceArray(K) = ((myTrace(K + 2048) + myTrace(K + 4096) * 256 + myTrace(K + 6144) * 65536) * 2) / Para4
            Next K
        Else
            For K = 0 To UBound(TraceArray)
                ' Normal range uses planes 1024 entries apart, starting at 1024; entries 0 to 1023
                ' are not read.
                TraceArray(K) = (myTrace(K + 1024) + myTrace(K + 2048) * 256 + myTrace(K + 3072) * 65536) / Para4
            Next K
        End If

        For i = 0 To multiplier - 1
            sum += TraceArray(i)
        Next i

        ' The noise floor is the mean of the first 8 samples for Long and the first 16 otherwise.
        AverageData = sum / multiplier

        If TraceInfo(TraceNumber, 5) = "Short" And Para2 Then
            ' The noise average above still used 16 samples; only the number of leading samples
            ' skipped grows to 32 for short extended traces.
            multiplier = 32
        End If
        'sets all negative data values = 0
        For i = multiplier To UBound(TraceArray)
            dBKmArray(i - multiplier) = 5 * Log((TraceArray(i) - AverageData)) / Log(10)
            ' Log of a zero or negative difference gives -Infinity or NaN. The Not (> 0) test also
            ' catches NaN, which a <= 0 test would let through. For example, a difference of 100
            ' gives 5 * 2 = 10.
            If Not (dBKmArray(i - multiplier) > 0) Then dBKmArray(i - multiplier) = 0
        Next i

        'sets scaling factor variable for actual distance conversion
        Select Case TraceInfo(TraceNumber, 5)
            Case "Short"
                lambda = 0.001 * DistanceFactor
            Case "Medium"
                lambda = 0.004 * DistanceFactor
            Case "Long"
                lambda = 0.016 * DistanceFactor
        End Select

        ' Extended traces double the spacing per sample; for example, Long goes from 0.016 to
        ' 0.032 times DistanceFactor.
        If Para2 Then
            lambda *= 2
        End If

        'Sets default wavelength and gain values for where point 0 (first point) of
        'curve will be set on the y axis if it is the first trace loaded
        Select Case TraceInfo(TraceNumber, 5)
            Case "Short"
                Select Case TraceInfo(TraceNumber, 6)
                    Case 850
                        OptimumIOR = 51
                    Case 1300
                        OptimumIOR = 58
                    Case 1310
                        OptimumIOR = 64
                    Case 1490, 1550
                        OptimumIOR = 64
                End Select

                If Para2 Then
                    internalLen = 64
                Else
                    internalLen = 126
                End If

            Case "Medium"

                Select Case TraceInfo(TraceNumber, 6)
                    Case 850
                        OptimumIOR = 40
                    Case 1300
                        OptimumIOR = 47
                    Case 1310
                        OptimumIOR = 53
                    Case 1490, 1550
                        OptimumIOR = 55
                End Select

                internalLen = 32

            Case "Long"

                Select Case TraceInfo(TraceNumber, 6)
                    Case 850
                        OptimumIOR = 37
                    Case 1300
                        OptimumIOR = 44
                    Case 1310
                        OptimumIOR = 50
                    Case 1490, 1550
                        OptimumIOR = 52
                End Select

                internalLen = 6

        End Select

        'here is where we get the optimum IOR!!!
        TraceInfo(TraceNumber, 8) = OptimumIOR
        TraceInfo(TraceNumber, 4) = internalLen

        'Converts array of DB values into curve and adds to the zed graph object
        mypts = New ZedGraph.PointPairList
        ' Distance per sample is lambda scaled by 1.5 / IOR. For example, Short with
        ' DistanceFactor 1 and IOR 1.5 gives 0.001 per sample, so index 500 plots at 0.5. The last
        ' 17 dB entries are never plotted.
        For index = 0 To UBound(dBKmArray) - 17
            mypts.Add(index * lambda * (1.5 / TraceIOR), dBKmArray(index))
        Next index

        Select Case TraceNumber
            Case 0
                C = Color.Red
            Case 1
                C = Color.Blue
            Case 2
                C = Color.Green
            Case 3
                C = Color.Brown
            Case 4
                C = Color.Purple
        End Select

        ' The curve label is the full file name. ChangePrimaryTrace finds this curve through
        ' TraceInfo(n, 0), which has to hold the same string.
        zg1.GraphPane.AddCurve(FileName, mypts, C, ZedGraph.SymbolType.Default)
        zg1.GraphPane.CurveList.Item(FileName).Label.IsVisible = True

    End Sub

    ''' <summary>
    ''' Returns Object: the DumpAll Boolean when IsRS232 is set, otherwise the Single version. For
    ''' example, 216 gives 0.8 + 0.4 + 0.1 + 2 = 3.3. Bit 4 is removed without effect.
    ''' </summary>
    Private Function GetSWversionOrDumpall(ByVal Para2mode As Short, Optional ByVal IsRS232 As Boolean = False)
        'Para2mode returns the Switch data from the A4 ACL command
        'DumpAll Mode Returns Boolean value in 3rd position of array
        'False=Open Cover, True=Closed Cover
        'Single SWversion returns SWversion
        Dim SWversion As Single, DumpAll As Boolean
        SWversion = 0

        'answer 1xx:IOR SW
        If Para2mode >= 128 Then
            Para2mode -= 128
            SWversion += 0.8
        End If

        'answer x1x:Range SW
        If Para2mode >= 64 Then
            Para2mode -= 64
            SWversion += 0.4
        End If

        'answer xx1:DumpAll
        If Para2mode >= 32 Then
            Para2mode -= 32
            SWversion += 0.2
        End If

        'answer xx1x:Threshold Search 
        If Para2mode >= 16 Then
            Para2mode -= 16
            SWversion += 0.1
        End If

        'Laser SW(3rd<highest> bit)
        If Para2mode >= 8 Then
            Para2mode -= 8
            SWversion += 2
        Else
            SWversion += 1
        End If

        'Para2mode Returns the Optical Power Meter Attached SW
        If Para2mode >= 4 Then
            Para2mode -= 4
        End If

        '7th bit (lowest bit) 0 = Cover Open , Cover Closed
        '                     1 = DumpAll
        If Para2mode >= 2 Then
            Para2mode -= 2
            DumpAll = True
        Else
            DumpAll = False
        End If

        If IsRS232 Then
            GetSWversionOrDumpall = DumpAll
        Else
            GetSWversionOrDumpall = SWversion
        End If

    End Function

    Public Sub ClearTraceInfo(ByVal TraceToClear As Short)
        Dim i As Short

        ' Columns 0 to 8 are cleared, so TraceInfo needs at least nine columns per slot.
        For i = 0 To 8
            TraceInfo(TraceToClear, i) = Nothing
        Next i

    End Sub


    Private Function TraceCount() As Short
        Dim i As Short, Count As Short

        For i = 0 To 4
            ' A cleared slot holds Nothing, which VB compares equal to "", so it is not counted.
            If TraceInfo(i, 0) <> "" Then
                Count += 1
            End If
        Next i

        TraceCount = Count

    End Function

    Private Sub ChangeStaticHeader()
        Dim RangeString As String
        Dim PWString As String

        'set strings determined by primary trace info
        Select Case TraceInfo(PrimaryTraceIndex, 5)

            Case "Short"
                ' Pulse width labels scale 4, 50 and 100 by DistanceFactor and round to whole
                ' numbers; for example, DistanceFactor 3.28 gives 13 for Short. Only the last
                ' character of Unit is shown.
                PWString = "PW = Short (" & FormatNumber(4 * DistanceFactor, 0) & Strings.Right(Unit, 1) & ")"
            Case "Medium"
                PWString = "PW = Medium (" & FormatNumber(50 * DistanceFactor, 0) & Strings.Right(Unit, 1) & ")"

            Case Else
                PWString = "PW = Long (" & FormatNumber(100 * DistanceFactor, 0) & Strings.Right(Unit, 1) & ")"

        End Select

        Select Case TraceInfo(PrimaryTraceIndex, 2)
            Case 1
                RangeString = "Range = Normal"
            Case Else
                RangeString = "Range = Extended"
        End Select


        'edit the two zg1 text boxes that hold this information
        IORWaveTxt.Text = "λ = " & TraceInfo(PrimaryTraceIndex, 6) & " nm" & vbLf & "IOR = " & _
            IORbox.Text & vbLf & _
            "Zoom = " & zoom & "X"

        RangePWTxt.Text = RangeString & vbLf & PWString & vbLf & "Scan Mode = " & TraceInfo(PrimaryTraceIndex, 3)
    End Sub

End Class
