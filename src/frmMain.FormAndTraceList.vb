' Sets up the main form's graph, cursors, text overlays, serial port and working folder when it
' loads, and lays out the trace list, event lists and graph whenever it resizes. It also renames
' trace files from the trace list and loads them onto the graph. TraceInfo(slot, 0) holds the full
' path of the trace in each of five slots, 0 to 4. TraceListDirectory is the folder whose files
' back the list items. The load handler must run first, because it sets TraceListDirectory.
' Renaming keeps the file on disk, its TraceInfo slot and its curve label in step.
Imports System.IO
Imports ZedGraph
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Sub frmMain_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        Me.SendToBack()
    End Sub

    Private Sub frmMain_Load(ByVal Sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' set ZedGraph properties for OTDR use
        With zg1.GraphPane
            'X - AXIS
            With .XAxis
                .MajorGrid.IsVisible = True
                .MajorGrid.DashOn = 0
                .MajorGrid.Color = Color.Gray
                .MajorTic.IsOpposite = False
                .MinorTic.IsAllTics = False
                .Title.IsVisible = False
                ' Labels on the distance axis show three decimal places.
                .Scale.Format = "f3"
            End With
            With .YAxis
                'Y - AXIS
                .MajorGrid.IsVisible = True
                .MajorGrid.DashOn = 0
                .MajorGrid.Color = Color.Gray
                .MajorTic.IsOpposite = False
                .MinorTic.IsAllTics = False
                .Title.IsVisible = False
                .Scale.Align = AlignP.Inside
            End With
            .Legend.IsVisible = False
            .Legend.Position = LegendPos.BottomFlushLeft
            .Legend.IsHStack = False
            ' The top margin of 70 keeps space above the chart area.
            .Margin.Top = 70
            .Title.IsVisible = False
            .Y2Axis.IsVisible = False ' Turn off the y2 axis
        End With

        ' disable ZedG raphs mouse events
        zg1.IsShowPointValues = True
        zg1.IsEnableHPan = False
        zg1.IsEnableVPan = False
        zg1.IsEnableZoom = False
        zg1.IsEnableVEdit = False
        zg1.IsEnableHEdit = False
        zg1.IsShowContextMenu = False

        AActive = True
        ' set the cursor attributes
        CursorB.Line.Style = Drawing2D.DashStyle.Dash
        CursorA.Line.Style = Drawing2D.DashStyle.Solid
        CursorA.Line.Width = 2
        CursorB.Line.Width = 2
        ' Set the text object attributes. This is the screen information
        With PosTxt.FontSpec
            .StringAlignment = StringAlignment.Near
            .IsBold = True
            .Border.IsVisible = False
        End With
        With LossDistanceTxt.FontSpec
            .StringAlignment = StringAlignment.Near
            .IsBold = True
            .Border.IsVisible = False
        End With
        With IORWaveTxt.FontSpec
            .StringAlignment = StringAlignment.Near
            .IsBold = True
            .Border.IsVisible = False
        End With
        With RangePWTxt.FontSpec
            .StringAlignment = StringAlignment.Near
            .IsBold = True
            .Border.IsVisible = False
        End With
        With CursorAlbl.FontSpec
            .StringAlignment = StringAlignment.Near
            .IsBold = True
            .Border.IsVisible = False
            .FontColor = Color.Red
        End With
        With CursorBlbl.FontSpec
            .StringAlignment = StringAlignment.Near
            .IsBold = True
            .Border.IsVisible = False
            .FontColor = Color.Blue
        End With
        ' Draw the cursor labels in front of the curves
        CursorAlbl.ZOrder = ZOrder.C_BehindChartBorder
        CursorBlbl.ZOrder = ZOrder.C_BehindChartBorder

        'Add the text objects, the lines, and the labels
        With zg1.GraphPane.GraphObjList
            .Add(PosTxt)
            .Add(LossDistanceTxt)
            .Add(IORWaveTxt)
            .Add(RangePWTxt)
            .Add(CursorA)
            .Add(CursorB)
            .Add(CursorAlbl)
            .Add(CursorBlbl)
        End With
        ' DoZoom runs before AxisChange so that the recalculated scales and the redraw reflect the
        ' zoom it sets.
        DoZoom()

        zg1.GraphPane.AxisChange()
        zg1.Invalidate()

        btnLoss2pt.Checked = True
        btnKm.Checked = True
        sensHigh.Checked = True
        btn1x.Checked = True
        tsbChangeCursor.Text = "A«»B"
        btnBringCursorsToScreen.Text = " Cursors" & vbLf & "To Screen"
        tsbHeader.Enabled = False
        TraceList.MultiSelect = True
        TraceList.Columns(0).Text = "Trace List: Default"
        ' The last two characters of Unit name the distance unit, so a Unit of " Kf" gives the
        ' header "dB/Kf Loss".
        EventList.Columns(4).Text = "dB/" & Strings.Right(Unit, 2) & " Loss"

        EventList.MultiSelect = True
        ' EventIndex starts with one Nothing entry, so the first entry added later sits at index
        ' 1.
        EventIndex.Add(Nothing)

        ' Turning this off lets controls be touched from threads other than the UI thread without
        ' an exception.
        Control.CheckForIllegalCrossThreadCalls = False
        ' The read timeout is in milliseconds.
        SerialPort1.ReadTimeout = 900
        SerialPort1.BaudRate = CInt(My.Settings.BaudRate)
        SerialPort1.PortName = ComPort

        ' The unit string carries a leading space. 3.28084 is the number of feet in a metre, so 1
        ' km becomes 3.28084 Kf.
        If Unit = " Kf" Then
            DistanceFactor = 3.28084
            btnKf.Checked = True
            btnKm.Checked = False
            EventList.Columns(4).Text = "dB/Kf Loss"
        End If
        ' "TTI" and any company not listed keep the form's existing icon.
        Select Case Company
            Case "WELSAVO"
                Me.Icon = My.Resources.FISOTDR_16x16
            Case "TTI"
            Case "Ixsara"
                Me.Icon = My.Resources.Ixsara_16x16
        End Select

        Dim defaultDir As String = My.Settings.DefaultDirectory

        ' On first run the folder becomes My Documents\<Company>. The changed settings are written
        ' by My.Settings.Save when the form closes.
        If My.Settings.FirstRun = True Then
            defaultDir = My.Computer.FileSystem.SpecialDirectories.MyDocuments & "\" & Company
            My.Settings.DefaultDirectory = defaultDir
            My.Settings.FirstRun = False
        End If

        If Not Directory.Exists(defaultDir) Then Directory.CreateDirectory(defaultDir)

        FolderBrowserDialog1.Description = "Select The Directory New Trace Lists Will Be Saved To"
        FolderBrowserDialog1.SelectedPath = defaultDir
        SaveFileDialog1.InitialDirectory = defaultDir
        OpenFileDialog1.InitialDirectory = defaultDir

        DefaultTraceList = defaultDir & "\Default.trl"
        TraceListFileName = DefaultTraceList
        ' The trace files live in a subfolder named after the list file. For a default folder C:\D
        ' this gives "C:\D\Default\". The trailing backslash lets file names be appended directly.
        TraceListDirectory = System.IO.Path.GetDirectoryName(TraceListFileName) & "\" & System.IO.Path.GetFileNameWithoutExtension(TraceListFileName) & "\"
        ' Trace files left in the default list's folder from an earlier session are deleted at
        ' startup. Any delete error ends the loop silently, and later files are kept.
        If Directory.Exists(TraceListDirectory) Then
            Dim files() As String = Directory.GetFiles(TraceListDirectory)
            Try
                Dim cnt As Int16
                For cnt = 0 To UBound(files)
                    File.Delete(files(cnt))
                Next
            Catch ex As Exception

            End Try
        End If

        PositionObjectsOnForm()
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The prompt appears only when the list holds items and is still the default list; a list
        ' saved under another name is not offered a save.
        If Not TraceList.Items.Count = 0 Then
            If TraceListFileName = DefaultTraceList Then
                If MessageBox.Show("Save Trace List Before Exiting?", "", MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    SaveTraceList(True)
                End If
            End If
        End If
        ' The unit, port and baud rate are saved whatever the answer to the prompt.
        My.Settings.DistanceUnit = Unit
        My.Settings.ComPort = ComPort
        My.Settings.BaudRate = SerialPort1.BaudRate
        My.Settings.Save()
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        PositionObjectsOnForm()
    End Sub

    Private Sub PositionObjectsOnForm()
        ' The trace list sits at the left from y = 60. The graph sits to its right, with the event
        ' list stacked above the end list at the bottom. For a 1000×700 client area and a 200-wide
        ' trace list: the list is 630 high, and the graph starts at x = 210 and is 770 wide.
        Dim Point As New Point(10, 60)
        TraceList.Location = Point
        TraceList.Height = Me.ClientRectangle.Height - 70
        Dim EndP As New Point(TraceList.Right + 10, TraceList.Bottom - EndList.Height)
        EndList.Location = EndP
        EndList.Width = Me.ClientRectangle.Width - TraceList.Width - 30
        Dim EventP As New Point(TraceList.Right + 10, EndList.Top - EventList.Height)
        EventList.Location = EventP
        EventList.Width = Me.ClientRectangle.Width - TraceList.Width - 30
        Dim GraphLoc As New Point(TraceList.Right + 10, 60)
        zg1.Location = GraphLoc
        Dim GraphSize As New Size(Me.ClientRectangle.Width - TraceList.Width - 30, Me.ClientRectangle.Height - EventList.Height - EndList.Height - 80)
        zg1.Size = GraphSize
        ' The scale factor depends on the pane size, so it is recalculated after every layout
        ' change.
        ScaleFactor = zg1.GraphPane.CalcScaleFactor
        TraceList.Columns(0).Width = TraceList.DisplayRectangle.Width
    End Sub

    Private Sub TraceList_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles TraceList.BeforeLabelEdit
        ' ChangingTraceName stays True only while a label edit is in progress.
        ChangingTraceName = True
    End Sub

    Private Sub TraceList_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles TraceList.AfterLabelEdit
        ChangingTraceName = False
        Dim newName As String = e.Label
        ' The ListView never applies the typed label itself. The item text is set at the end, and
        ' only after the file has been moved successfully.
        e.CancelEdit = True
        ' An edit with no new text gives Nothing; an empty string also compares equal to Nothing
        ' here, so both end the rename.
        If newName = Nothing Then Exit Sub
        ' The extension check ignores case. "span1" becomes "span1.trc", while "A.TRC" is kept as
        ' it is.
        If Strings.Right(newName, 4).ToLower <> ".trc" Then newName &= ".trc"
        Dim EditedItem As ListViewItem = TraceList.Items(e.Item)
        Try

            Dim OldFile As String = TraceListDirectory & EditedItem.Text
            Dim NewFile As String = TraceListDirectory & newName
            ' The item's own name is no rename, and its file must not be replaced by itself.
            If NewFile = OldFile Then Exit Sub
            If File.Exists(NewFile) Then
                Select Case MessageBox.Show("Replace Existing File?", "File Exists", MessageBoxButtons.OKCancel)
                    Case Windows.Forms.DialogResult.Cancel
                        Exit Sub
                    Case Windows.Forms.DialogResult.OK
                        File.Delete(NewFile)
                        Dim Cnt As Int16
                        ' The loop runs backwards so that removing an item does not shift the
                        ' indices still to be visited. It drops the list entry of the file that
                        ' was replaced.
                        For Cnt = TraceList.Items.Count - 1 To 0 Step -1
                            If TraceList.Items(Cnt).Text = newName Then
                                TraceList.Items(Cnt).Remove()
                            End If
                        Next
                End Select
            End If
            ' If the move fails, the error is shown and the item keeps its old name.
            FinishRename(OldFile, NewFile)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        EditedItem.Text = newName
        ' The list is saved again so that it records the new file name.
        SaveTraceList(False)
    End Sub

    ''' <summary>
    ''' Moves the file, then updates any TraceInfo slot and any curve whose label held the old full
    ''' path, so a trace already on the graph follows the rename.
    ''' </summary>
    Public Sub FinishRename(ByVal OldFile As String, ByVal NewFile As String)
        File.Move(OldFile, NewFile)
        Dim cnt As Int16
        For cnt = 0 To 4
            If TraceInfo(cnt, 0) = OldFile Then
                TraceInfo(cnt, 0) = NewFile
            End If
        Next
        For cnt = 0 To zg1.GraphPane.CurveList.Count - 1
            If zg1.GraphPane.CurveList(cnt).Label.Text = OldFile Then
                zg1.GraphPane.CurveList(cnt).Label.Text = NewFile
            End If
        Next
    End Sub

    Private Sub TraceList_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TraceList.MouseDoubleClick
        ' Double-clicking toggles a trace: if its path is already in a slot, RemoveTraceFromGraph
        ' is called instead of loading it a second time.
        Dim CurTrace As String = TraceListDirectory & TraceList.SelectedItems(0).Text
        Dim Cnt As Int16
        For Cnt = 0 To 4
            If TraceInfo(Cnt, 0) = CurTrace Then
                RemoveTraceFromGraph()
                Exit Sub
            End If
        Next
        LoadTraceToGraph(CurTrace, False)
    End Sub

    Private Sub LoadTraceToGraph(ByVal ThisTrace As String, Optional ByVal MakePrimary As Boolean = False)
        ' Nothing is loaded while the RS232 background worker is running.
        If BackgroundWorkerRS232.IsBusy = True Then Exit Sub
        tsbHeader.Enabled = True
        ' More than four traces already loaded means all five slots are taken.
        If TraceCount() > 4 Then
            MessageBox.Show("Maximum 5 Traces" & vbLf & "Please Remove a Trace to Add Another", "Maximum Traces Exceeded")
            Exit Sub
        End If

        Dim CurTrace As Int16
        Dim Cnt As Int16
        ' The path goes into the first empty slot. With slots 0 and 1 filled and slot 2 empty,
        ' CurTrace becomes 2.
        For Cnt = 0 To 4
            If TraceInfo(Cnt, 0) = Nothing Then
                TraceInfo(Cnt, 0) = ThisTrace
                CurTrace = Cnt
                Exit For
            End If
        Next

        Dim Telc As clsTelcordiaFile

        ' A path ending in "sor", in any case, goes to the Telcordia loader; every other file goes
        ' to LoadTrace, with the same slot index.
        Select Case Strings.Right(ThisTrace, 3).ToUpper
            Case "SOR"
                Telc = New clsTelcordiaFile
                Telc.loadTelcordiaTrace(ThisTrace, CurTrace)
            Case Else
                LoadTrace(ThisTrace, CurTrace)
        End Select

        ' The first trace loaded, or one asked for as primary, becomes the primary trace.
        ' Otherwise only the trace images are refreshed and the graph is redrawn.
        If TraceCount() = 1 Or MakePrimary = True Then
            ChangePrimaryTrace(CurTrace)
        Else
            SetTraceImages()
            zg1.Invalidate()
        End If
    End Sub
End Class
