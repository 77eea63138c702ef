Option Explicit On
Imports System.IO
Imports System.Text
Imports System.Drawing.Printing
Imports System.Math
Imports System.Drawing.Drawing2D

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub SaveTrace(ByVal SaveFileName As String)
        If TraceCount() = 0 Then
            MessageBox.Show("No Trace is Loaded")
            Exit Sub
        End If

        ' Telcordia (.SOR) traces are never rewritten here; only the native text format is saved.
        If Microsoft.VisualBasic.Right(TraceInfo(PrimaryTraceIndex, 0), 3).ToUpper() = "SOR" Then
            MessageBox.Show("Changes to Telcordia Formatted Files Cannot Be Saved." & vbLf & "Please Make The Changes to The Original OTDR File.")
            Exit Sub
        End If
        Try
            ' Short line counter: a source with more than 32767 lines overflows, and the Catch
            ' below reports it.
            Dim LastIndex As Short = 0
            Using filereader As StreamReader = New StreamReader(TraceInfo(PrimaryTraceIndex, 0))
            Dim RangeCode As String = TraceInfo(PrimaryTraceIndex, 2)
            Dim IORLine As Short
            If RangeCode = ("1") Then
                IORLine = 4098
            Else
                IORLine = 8194
            End If

            Dim filetext As StringBuilder = New StringBuilder
            Dim curLine As String
            Do
                curLine = filereader.ReadLine
                If curLine Is Nothing Then
                    Exit Do
                End If

                ' Only that one line is swapped for the text in column 1; every other line is
                ' copied unchanged.
                If LastIndex = IORLine Then
                    filetext.AppendLine(TraceInfo(PrimaryTraceIndex, 1))
                Else
                    filetext.AppendLine(curLine)
                End If
                LastIndex += 1
            Loop
            filereader.Close()
            filereader.Dispose()
            ' The whole file is built in memory first, so SaveFileName may be the same path as the
            ' source.
            Dim filewriter As StreamWriter = New StreamWriter(SaveFileName, False)
            filewriter.Write(filetext.ToString())
            filewriter.Close()
            filewriter.Dispose()
            End Using
        Catch ex As Exception
            MessageBox.Show(ex.Message())
        End Try
    End Sub

    Private Sub DeleteTraceFiles()
        If MessageBox.Show("Are You Sure You Want To Move These Files to the Recycle Bin?", "Delete Trace Files", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.Cancel Then
            Exit Sub
        End If

        Dim i As Short
        Dim TraceFileName As String
        ' Files are deleted one at a time; a failure is shown and the loop carries on with the
        ' next selected item.
        For i = 0 To TraceList.SelectedItems.Count - 1
            Try
                TraceFileName = TraceListDirectory & TraceList.Items(TraceList.SelectedItems(i).Index).Text
                ' The overload with UICancelOption is named: Mono's three-argument one deletes a directory.
                My.Computer.FileSystem.DeleteFile(TraceFileName, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
            Catch ex As Exception
                MessageBox.Show(ex.Message())
            End Try
        Next

        ' Runs only after the loop, because the loop reads TraceList.SelectedItems by index.
        RemoveTraceFromList()
        SaveTraceList(False)
    End Sub

    ''' <summary>
    ''' Writes TraceListFileName, one trace file name per line. With AskForName the list is first
    ''' saved under a new name chosen with SaveFileDialog1, which becomes the current list.
    ''' </summary>
    Public Sub SaveTraceList(ByVal AskForName As Boolean)
        If AskForName Then
            Dim NewList As String = AskForTraceListName()
            If NewList = Nothing Then Exit Sub
            ' SaveTraceListAs writes the new list file itself.
            SaveTraceListAs(NewList)
        Else
            WriteTraceList(TraceListFileName, TraceList.Items)
        End If
    End Sub

    ''' <summary>
    ''' Copies the list's traces into the folder of NewList, which becomes the current list; traces
    ''' on the graph follow their files.
    ''' </summary>
    Public Sub SaveTraceListAs(ByVal NewList As String)
        CopyTracesToList(TraceList.Items, NewList)
        Dim NewDirectory As String = ListDirectory(NewList)
        Dim cnt As Int16
        For cnt = 0 To 4
            If TraceInfo(cnt, 0) <> "" AndAlso TraceInfo(cnt, 0).StartsWith(TraceListDirectory) Then
                Dim NewFile As String = NewDirectory & TraceInfo(cnt, 0).Substring(TraceListDirectory.Length)
                zg1.GraphPane.CurveList(TraceInfo(cnt, 0)).Label.Text = NewFile
                TraceInfo(cnt, 0) = NewFile
            End If
        Next
        SetTraceListName(NewList)
    End Sub

    ''' <summary>
    ''' Makes ListFile the current list: its name, its trace folder and the column header.
    ''' </summary>
    Private Sub SetTraceListName(ByVal ListFile As String)
        TraceListFileName = ListFile
        TraceListDirectory = ListDirectory(ListFile)
        TraceList.Columns(0).Text = "Trace List: " & Path.GetFileNameWithoutExtension(ListFile)
    End Sub

    ''' <summary>
    ''' Returns the .trl name chosen in SaveFileDialog1, or Nothing when cancelled.
    ''' </summary>
    Private Function AskForTraceListName() As String
        SaveFileDialog1.Filter = "Trace Lists (*.trl)|*.trl"
        SaveFileDialog1.FileName = ""
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Return Nothing
        Return SaveFileDialog1.FileName
    End Function

    ''' <summary>
    ''' The trace folder of a list sits beside the list file, is named after it and ends with a
    ''' backslash, as frmMain_Load sets it.
    ''' </summary>
    Private Function ListDirectory(ByVal ListFile As String) As String
        Return Path.GetDirectoryName(ListFile) & "\" & Path.GetFileNameWithoutExtension(ListFile) & "\"
    End Function

    Private Sub WriteTraceList(ByVal ListFile As String, ByVal Items As IEnumerable)
        Dim ListWriter As New StreamWriter(ListFile, False)
        For Each Item As ListViewItem In Items
            ListWriter.WriteLine(Item.Text)
        Next
        ListWriter.Close()
    End Sub

    ''' <summary>
    ''' Copies the traces' files into the folder of NewList and writes NewList naming them.
    ''' </summary>
    Public Sub CopyTracesToList(ByVal Items As IEnumerable, ByVal NewList As String)
        Dim NewDirectory As String = ListDirectory(NewList)
        If Not Directory.Exists(NewDirectory) Then Directory.CreateDirectory(NewDirectory)
        If NewDirectory <> TraceListDirectory Then
            For Each Item As ListViewItem In Items
                File.Copy(TraceListDirectory & Item.Text, NewDirectory & Item.Text, True)
            Next
        End If
        WriteTraceList(NewList, Items)
    End Sub

    ''' <summary>
    ''' Takes the selected trace off the graph. A removed primary trace hands over to another trace
    ''' on the graph; with none left the view returns to its empty state.
    ''' </summary>
    Public Sub RemoveTraceFromGraph()
        Dim CurTrace As String = TraceListDirectory & TraceList.SelectedItems(0).Text
        Dim Cnt, j As Int16
        For Cnt = 0 To 4
            If TraceInfo(Cnt, 0) = CurTrace Then
                ' The new primary is set while the old curve still exists, as ChangePrimaryTrace
                ' reads the cursor positions from it.
                If Cnt = PrimaryTraceIndex Then
                    For j = 0 To 4
                        If j <> Cnt And TraceInfo(j, 0) <> "" Then
                            ChangePrimaryTrace(j)
                            Exit For
                        End If
                    Next
                End If
                zg1.GraphPane.CurveList.Remove(zg1.GraphPane.CurveList(CurTrace))
                ClearTraceInfo(Cnt)
                Exit For
            End If
        Next
        If TraceCount() = 0 Then
            ClearEventList()
            For Each Curve As String In New String() {"EventMarkerType0", "EventMarkerType1", "EventMarkerType2", "SpliceCurve1", "SpliceCurve2"}
                If zg1.GraphPane.CurveList(Curve) IsNot Nothing Then zg1.GraphPane.CurveList(Curve).Clear()
            Next
            tsbHeader.Enabled = False
            ' The next trace loaded takes slot 0, where ChangePrimaryTrace looks for the old primary.
            PrimaryTraceIndex = 0
            ChangeZoomFactor()
            DoZoom()
            ScaleCursors()
        End If
        SetTraceImages()
        zg1.Invalidate()
    End Sub

    ''' <summary>
    ''' The selected traces leave the list and the graph; their files stay on disk.
    ''' </summary>
    Public Sub RemoveTraceFromList()
        Do While TraceList.SelectedItems.Count > 0
            RemoveTraceFromGraph()
            TraceList.SelectedItems(0).Remove()
        Loop
    End Sub

    Private Function GetModelNumber(ByVal UnfinishedModel As String) As String
        ' Default model text is the code minus 54 plus "99A", e.g. "150" gives 96 and "9699A". A
        ' non-numeric code throws from CDbl.
        Dim StockModelNum As String = CStr(CDbl(UnfinishedModel) - 54) & "99A"
        ' For this company, offsets 91 to 99 map to named models; 97 and any other value keep the
        ' default text.
        If Company = "Ixsara" Then
            Select Case CDbl(UnfinishedModel) - 54
                Case 91
                    StockModelNum = "FR3-S-C"
                Case 92
                    StockModelNum = "FR3-M-C"
                Case 93
                    StockModelNum = "FR3-SD-C"
                Case 94
                    StockModelNum = "FR3-S1-C"
                Case 95
                    StockModelNum = "FR3-M1-C"
                Case 96
                    StockModelNum = "FR3-MD-C"
                Case 98
                    StockModelNum = "FR3-TRI-C"
                Case 99
                    StockModelNum = "FR3-QUAD-C"
            End Select
        End If
        Return StockModelNum
    End Function

    ''' <summary>
    ''' Writes the 14 header fields one per line and ends with "v1", the terminator ReadHeader
    ''' expects for this layout.
    ''' </summary>
    Public Function BuildHeader() As String
        Dim Head As String
        Dim i As Short
        For i = 0 To 13
            ' An empty string also compares equal to Nothing in VB, so blank fields are written as
            ' Chr(26) too.
            If Header(i) = Nothing Then
                Head += Chr(26) & vbLf
            Else
                Head = Head & Header(i) & vbLf
            End If
        Next
        Head = Head & "v1" & vbLf
        Return Head
    End Function

    Public Sub ReadHeader(ByVal TraceFileName As String)
        Dim HeadReader As StreamReader
        Dim TraceHead(13) As String
        Dim Current As String
        Dim i As Short
        Dim CurrentLine As String
        Dim j As Short
        Dim Terminator As String

        Select Case Path.GetExtension(TraceFileName).ToUpper()
            Case ".TRC"
                Try
                    HeadReader = New StreamReader(TraceFileName)
                    ' The header block starts two lines after the first line that contains a
                    ' period. A file with no such line ends the search at its end.
                    Do
                        Current = HeadReader.ReadLine()
                        If InStr(Current, ".") Then
                            HeadReader.ReadLine()
                            HeadReader.ReadLine()
                            Exit Do
                        End If
                    Loop Until Current Is Nothing

                    For i = 0 To 13
                        ' If the file ends inside the header, Header itself is cleared. The
                        ' terminator then reads as Nothing and matches neither case, so Header
                        ' stays cleared.
                        If HeadReader.EndOfStream() = True Then
                            For j = 0 To 13
                                Header(j) = ""
                            Next
                            Exit For
                        End If

                        CurrentLine = HeadReader.ReadLine()
                        ' Chr(26) marks an empty field, the reverse of BuildHeader.
                        If CurrentLine = Chr(26) Then
                            TraceHead(i) = ""
                        Else
                            TraceHead(i) = CurrentLine
                        End If
                    Next

                    ' The line after the 14 fields decides the layout. Any other value leaves
                    ' Header as it was.
                    Terminator = HeadReader.ReadLine()
                    If Terminator = "v1" Then
                        ' Header must already hold at least 14 elements for CopyTo to succeed.
                        TraceHead.CopyTo(Header, 0)
                    ElseIf Terminator = "Header" Then
                        'Conversion from Old Trace Header Format
                        Header(0) = TraceHead(7)
                        ' Older files store the same 14 fields in a different order; this maps
                        ' each old position to its current slot.
                        Header(1) = TraceHead(13)
                        Header(2) = TraceHead(12)
                        Header(3) = TraceHead(11)
                        Header(4) = TraceHead(3)
                        Header(5) = TraceHead(1)
                        Header(6) = TraceHead(10)
                        Header(7) = TraceHead(6)
                        Header(8) = TraceHead(0)
                        Header(9) = TraceHead(5)
                        Header(10) = TraceHead(4)
                        Header(11) = TraceHead(8)
                        Header(12) = TraceHead(9)
                        Header(13) = TraceHead(2)
                    End If

                    HeadReader.Close()
                    HeadReader.Dispose()
                Catch ex As Exception
                    MessageBox.Show(ex.Message)
                End Try
            ' Other extensions leave Header untouched.
            Case ".SOR"
                Dim sortmp As New clsTelcordiaFile
                sortmp.loadTelcordiaTrace(TraceFileName, 6)
        End Select


    End Sub


    Private Sub PrintToolStripButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripButton.Click
        If TraceCount() = 0 Then
            MessageBox.Show("No Trace is Loaded")
            Exit Sub
        End If

        ' The toolbar prints straight to the default printer with no dialog.
        PrintOTDR()
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintToolStripMenuItem.Click
        If TraceCount() = 0 Then
            MessageBox.Show("No Trace is Loaded")
            Exit Sub
        End If

        If PrintDialog1.ShowDialog() <> Windows.Forms.DialogResult.Cancel Then
            ' The chosen printer settings are applied only when the dialog is not cancelled.
            PrintOTDR(True, PrintDialog1.PrinterSettings)
        End If
    End Sub

    Private Sub tsbPreview_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbPreview.Click
        PrintPreviewOTDR()
    End Sub

    Private Sub PrintPreviewToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrintPreviewToolStripMenuItem.Click
        PrintPreviewOTDR()
    End Sub

    Private Sub PrintPreviewOTDR()
        If TraceCount() = 0 Then
            MessageBox.Show("No Trace is Loaded")
            Exit Sub
        End If
        Dim PrtOTDR As New clsPrintOTDR
        PrintPreviewDialog1.Document = PrtOTDR.printdocument1
        PrintPreviewDialog1.ShowDialog()
        ' ShowDialog is modal, so the document is disposed only after the preview window closes.
        PrtOTDR.printdocument1.Dispose()
    End Sub

    Private Sub PrintOTDR(Optional ByVal DifferentSettings As Boolean = False, Optional ByVal PrintSettings As System.Drawing.Printing.PrinterSettings = Nothing)
        Dim PrtOTDR As New clsPrintOTDR
        If DifferentSettings = True Then
            ' PrintSettings is used only when DifferentSettings is True; otherwise the document
            ' keeps its own settings.
            PrtOTDR.printdocument1.PrinterSettings = PrintSettings
        End If
        PrtOTDR.printdocument1.Print()
        PrtOTDR.printdocument1.Dispose()
    End Sub


#Region "Trace Files and Trace Lists"
    Private Sub OpenToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenToolStripMenuItem.Click, OpenToolStripButton.Click, LoadTraceFromFileContextMenuItem.Click
        OpenFileDialog1.Filter = "Traces and Trace Lists (*.trc;*.sor;*.trl)|*.trc;*.sor;*.trl|Traces (*.trc;*.sor)|*.trc;*.sor|Trace Lists (*.trl)|*.trl"
        OpenFileDialog1.Multiselect = True
        OpenFileDialog1.FileName = ""
        If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        OpenFiles(OpenFileDialog1.FileNames)
    End Sub

    ''' <summary>
    ''' A .trl replaces the current list. Trace files are copied into the list's folder, added to
    ''' the list and put on the graph while it has room.
    ''' </summary>
    Public Sub OpenFiles(ByVal FileNames() As String)
        If FileNames.Length = 0 Then Exit Sub
        If Path.GetExtension(FileNames(0)).ToUpper() = ".TRL" Then
            OpenTraceList(FileNames(0))
            Exit Sub
        End If
        If TraceList.Items.Count > 0 Then
            ' Yes adds to the current list, No starts an empty default list.
            Select Case dialogAddToTracelist.ShowDialog()
                Case Windows.Forms.DialogResult.Cancel
                    Exit Sub
                Case Windows.Forms.DialogResult.No
                    NewTraceList(DefaultTraceList)
            End Select
        End If
        If Not Directory.Exists(TraceListDirectory) Then Directory.CreateDirectory(TraceListDirectory)
        For Each FileName As String In FileNames
            Dim NewFile As String = TraceListDirectory & Path.GetFileName(FileName)
            If Path.GetFullPath(NewFile) <> Path.GetFullPath(FileName) Then File.Copy(FileName, NewFile, True)
            If TraceList.Items.Count = 0 OrElse TraceList.FindItemWithText(Path.GetFileName(FileName), False, 0, False) Is Nothing Then
                TraceList.Items.Add(Path.GetFileName(FileName))
                If TraceCount() < 5 Then LoadTraceToGraph(NewFile)
            End If
        Next
        SetTraceImages()
        SaveTraceList(False)
    End Sub

    ''' <summary>
    ''' Opens ListFile in place of the current list; its traces are not put on the graph.
    ''' </summary>
    Public Sub OpenTraceList(ByVal ListFile As String)
        NewTraceList(ListFile)
        For Each TraceName As String In File.ReadAllLines(ListFile)
            If TraceName <> "" Then TraceList.Items.Add(TraceName)
        Next
        SetTraceImages()
    End Sub

    ''' <summary>
    ''' Empties the graph, its trace slots and the list, and makes ListFile the current list.
    ''' </summary>
    Private Sub NewTraceList(ByVal ListFile As String)
        For Each Item As ListViewItem In TraceList.Items
            Item.Selected = True
        Next
        RemoveTraceFromList()
        SetTraceListName(ListFile)
    End Sub

    Private Sub MakePrimaryTraceContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MakePrimaryTraceContextMenuItem.Click
        If TraceList.SelectedItems.Count = 0 Then Exit Sub
        Dim CurTrace As String = TraceListDirectory & TraceList.SelectedItems(0).Text
        Dim Cnt As Int16
        For Cnt = 0 To 4
            If TraceInfo(Cnt, 0) = CurTrace Then
                ChangePrimaryTrace(Cnt)
                Exit Sub
            End If
        Next
        LoadTraceToGraph(CurTrace, True)
    End Sub

    Private Sub SaveTraceToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveTraceToolStripMenuItem.Click, SaveTraceToolStripButton.Click
        SaveTrace(TraceInfo(PrimaryTraceIndex, 0))
    End Sub

    Private Sub SaveTraceAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveTraceAsToolStripMenuItem.Click
        If TraceCount() = 0 Then
            MessageBox.Show("No Trace is Loaded")
            Exit Sub
        End If
        SaveFileDialog1.Filter = "Trace Files (*.trc)|*.trc|Telcordia Files (*.sor)|*.sor"
        SaveFileDialog1.FileName = ""
        If SaveFileDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        SaveTraceAs(SaveFileDialog1.FileName)
    End Sub

    ''' <summary>
    ''' A .sor name exports the primary trace in Telcordia format; any other name gets SaveTrace.
    ''' </summary>
    Public Sub SaveTraceAs(ByVal SaveFileName As String)
        If Path.GetExtension(SaveFileName).ToUpper() = ".SOR" Then
            Dim Telc As New clsTelcordiaFile
            Telc.SaveTelcordiaFile(SaveFileName)
        Else
            SaveTrace(SaveFileName)
        End If
    End Sub

    Private Sub SaveListAsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveListAsToolStripMenuItem.Click
        SaveTraceList(True)
    End Sub

    Private Sub CopyToListContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToListContextMenuItem.Click
        If TraceList.SelectedItems.Count = 0 Then Exit Sub
        Dim NewList As String = AskForTraceListName()
        If NewList = Nothing Then Exit Sub
        CopyTracesToList(TraceList.SelectedItems, NewList)
    End Sub

    Private Sub RemoveTraceFromListContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RemoveTraceFromListContextMenuItem.Click
        RemoveTraceFromList()
        SaveTraceList(False)
    End Sub

    Private Sub TraceList_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TraceList.KeyDown
        If e.KeyCode = Keys.Delete Then
            RemoveTraceFromList()
            SaveTraceList(False)
        End If
    End Sub

    Private Sub DeleteTraceContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteTraceContextMenuItem.Click
        DeleteTraceFiles()
    End Sub

    Private Sub RenameTraceContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RenameTraceContextMenuItem.Click
        If TraceList.SelectedItems.Count = 0 Then Exit Sub
        TraceList.SelectedItems(0).BeginEdit()
    End Sub

    Private Sub MassRenameTraceContextMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MassRenameTraceContextMenuItem.Click
        frmMassRename.ShowDialog()
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ChangeDefaultDirectoryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChangeDefaultDirectoryToolStripMenuItem.Click
        If FolderBrowserDialog1.ShowDialog() = Windows.Forms.DialogResult.Cancel Then Exit Sub
        My.Settings.DefaultDirectory = FolderBrowserDialog1.SelectedPath
        DefaultTraceList = FolderBrowserDialog1.SelectedPath & "\Default.trl"
        SaveFileDialog1.InitialDirectory = FolderBrowserDialog1.SelectedPath
        OpenFileDialog1.InitialDirectory = FolderBrowserDialog1.SelectedPath
    End Sub
#End Region

#Region "RS232"
    Private Sub SerialPortNameToolStripMenuItem_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles SerialPortNameToolStripMenuItem.DropDownOpening
        Dim Port As String = ComPort
        cmbComPort.Items.Clear()
        cmbComPort.Items.AddRange(IO.Ports.SerialPort.GetPortNames())
        cmbComPort.Text = Port
    End Sub

    'A port chosen from the list or typed in
    Private Sub cmbComPort_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbComPort.TextChanged
        ComPort = cmbComPort.Text
    End Sub

    Private Sub tsbRS232_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsbRS232.Click, LoadTraceToolStripMenuItem.Click, LoadTraceFromInstrumentContextMenuItem.Click
        Try
            SerialPort1.PortName = ComPort
            SerialPort1.Open()
        Catch ex As Exception
            MessageBox.Show(ex.Message)
            Exit Sub
        End Try
        ' frmProgressBar starts the worker once the instrument sends, and closes when it is done.
        frmProgressBar.ShowDialog()
        frmProgressBar.Dispose()
        SerialPort1.Close()
    End Sub

    ''' <summary>
    ''' Returns Folder &amp; Name &amp; Suffix &amp; Extension, the suffix counting up from the last one used
    ''' until neither a file nor a folder has that name.
    ''' </summary>
    Private Function FreeName(ByVal Folder As String, ByVal Name As String, ByVal Extension As String, ByRef Suffix As String) As String
        Do While File.Exists(Folder & Name & Suffix & Extension) Or Directory.Exists(Folder & Name & Suffix)
            Suffix = "_" & (Val(Mid(Suffix, 2)) + 1)
        Loop
        Return Folder & Name & Suffix & Extension
    End Function

    ''' <summary>
    ''' Reads the instrument's switch value, then each trace's opening lines up to the model code
    ''' and prescan mode, and saves each as a .trc with a new header. Send One saves into the
    ''' current list's folder; Send All into a new list in the default folder. A read timeout ends
    ''' the download.
    ''' </summary>
    Private Sub BackgroundWorkerRS232_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerRS232.DoWork
        Dim Saved As New List(Of String)
        Dim Folder As String = TraceListDirectory
        Dim DumpAll As Boolean
        Dim Line As String
        Dim TraceText As New StringBuilder
        e.Result = Saved
        ' A download that frmProgressBar_Load found already running reads and saves nothing.
        If RS232Cancelled Then Exit Sub
        Try
            DumpAll = GetSWversionOrDumpall(CShort(SerialPort1.ReadLine().Trim()), True)
            If DumpAll Then
                Dim DumpList As String = FreeName(My.Settings.DefaultDirectory & "\", "Dump", ".trl", DumpSuffix)
                Folder = ListDirectory(DumpList)
                TraceListDumpFile = New StreamWriter(DumpList)
                e.Result = DumpList
            End If
            If Not Directory.Exists(Folder) Then Directory.CreateDirectory(Folder)
            Do Until RS232Cancelled
                Line = SerialPort1.ReadLine().Trim()
                TraceText.AppendLine(Line)
                If InStr(Line, ".") Then
                    ' The IOR line is followed by the model code and the prescan mode.
                    Dim Para3 As String = SerialPort1.ReadLine().Trim()
                    TraceText.AppendLine(Para3)
                    TraceText.AppendLine(SerialPort1.ReadLine().Trim())
                    Array.Clear(Header, 0, Header.Length)
                    Header(2) = Date.Today.ToShortDateString()
                    Header(5) = GetModelNumber(Para3)
                    Dim TraceFile As String = FreeName(Folder, "Trace", ".trc", SingleSuffix)
                    File.WriteAllText(TraceFile, TraceText.ToString() & BuildHeader())
                    TraceText.Length = 0
                    Saved.Add(TraceFile)
                    If DumpAll Then TraceListDumpFile.WriteLine(Path.GetFileName(TraceFile))
                End If
            Loop
        Catch ex As TimeoutException
            ' Nothing arrived within SerialPort1.ReadTimeout: the instrument has sent everything.
        End Try
    End Sub

    Private Sub BackgroundWorkerRS232_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerRS232.RunWorkerCompleted
        ' frmProgressBar closes on its next tick.
        RS232Cancelled = True
        Try
            TraceListDumpFile.Close()
        Catch ex As Exception
        End Try
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message)
        ElseIf TypeOf e.Result Is String Then
            OpenTraceList(e.Result)
        Else
            For Each TraceFile As String In e.Result
                TraceList.Items.Add(Path.GetFileName(TraceFile))
                If TraceCount() < 5 Then LoadTraceToGraph(TraceFile)
            Next
            SetTraceImages()
            SaveTraceList(False)
        End If
    End Sub
#End Region

End Class
