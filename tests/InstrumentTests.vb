Imports System.Diagnostics

''' <summary>Downloads from the stand-in instrument (stubs/instrument) over its pseudo-terminal.</summary>
Public Class InstrumentTests
    ''' <summary>
    ''' A new path under the temp folder for each run; its program entry serves as the port name,
    ''' and a missing entry as a port that does not exist.
    ''' </summary>
    Private Shared ReadOnly Line As String = Path.Combine(Path.GetTempPath(), "evvazo-rs232-" & Guid.NewGuid().ToString("N"))

    ''' <summary>
    ''' The script, found four folders above the test assembly's folder under stubs/instrument and
    ''' run through bash.
    ''' </summary>
    Private Shared ReadOnly Stub As String = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(GetType(InstrumentTests).Assembly.Location), "..", "..", "..", "..", "stubs", "instrument"))

    ''' <summary>
    ''' Runs once before the class is first used and waits for the start command to end, so the line
    ''' exists before any download.
    ''' </summary>
    Shared Sub New()
        Process.Start("bash", Stub & " start " & Line).WaitForExit()
    End Sub

    ''' <summary>Chooses the stand-in's port, clicks the toolbar's instrument button and, once the
    ''' progress dialog waits, presses Send One (one trace) or Send All (several) on the stand-in.</summary>
    Private Shared Sub Download(ByVal ParamArray Traces As String())
        Main.cmbComPort.Text = Path.Combine(Line, "program")
        ' When the first modal form opens, the send is launched without waiting, so the instrument
        ' writes while the program reads.
        Answer(Sub(F) Process.Start("bash", Stub & " send " & Line & " " & String.Join(" ", Traces)))
        ' Returns only after the modal progress dialog has closed.
        Main.tsbRS232.PerformClick()
    End Sub

    <Fact>
    Public Sub SendOneAddsTheTraceWithModelNumberAndTestDate()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   Dim Sent As String = WriteTrace("a.trc")
                   Download(Sent)
                   Assert.Equal(1, Main.TraceList.Items.Count)
                   ' The program chooses the received file's name, so the name is read back from
                   ' the list.
                   Dim Received As String = Main.TraceListDirectory & Main.TraceList.Items(0).Text
                   Assert.Equal(Received, Main.TraceInfo(0, 0))
                   ' The first 4101 lines, 4096 of samples and five of trailer, must match what
                   ' was sent; the lines after them are checked through ReadHeader.
                   Assert.Equal(File.ReadAllLines(Sent), File.ReadAllLines(Received).Take(4101))
                   Main.ReadHeader(Received)
                   ' Header entry 5 must hold the model number and entry 2 the test date, which is
                   ' today.
                   Assert.Equal("9699A", Main.Header(5))
                   Assert.Equal(Date.Today.ToShortDateString(), Main.Header(2))
                   Assert.Equal({Main.TraceList.Items(0).Text}, File.ReadAllLines(Path.Combine(Dir, "Test.trl")))
                   ' The port must be closed once the download ends.
                   Assert.False(Main.SerialPort1.IsOpen)
               End Sub)
    End Sub

    <Fact>
    Public Sub SendAllOpensANewListHoldingEveryTrace()
        Ui.Run(Sub()
                   Fresh()
                   Download(WriteTrace("a.trc"), WriteTrace("b.trc"))
                   ' Send All opens a new list whose name begins with Dump, in the default
                   ' directory, and saves both traces and both names.
                   Assert.StartsWith("Trace List: Dump", Main.TraceList.Columns(0).Text)
                   Assert.Equal(2, Main.TraceList.Items.Count)
                   Assert.StartsWith(EvvaZo.My.MySettings.Default.DefaultDirectory, Main.TraceListFileName)
                   Assert.True(File.Exists(Main.TraceListDirectory & Main.TraceList.Items(1).Text))
                   Assert.Equal(2, File.ReadAllLines(Main.TraceListFileName).Length)
               End Sub)
    End Sub

    <Fact>
    Public Sub ADownloadStartedBeforeTheDialogOnlyWarnsAndSavesNothing()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   ' A line of its own, which the instrument is left sending on; blank lines, so
                   ' that a read in the middle of the stream finds no number.
                   Dim Busy As String = Line & "-busy"
                   ' Started like the shared line, but the send on it is left running.
                   Process.Start("bash", Stub & " start " & Busy).WaitForExit()
                   Dim Stream As String = Path.Combine(Dir, "stream.trc")
                   File.WriteAllLines(Stream, Enumerable.Repeat("", 100000))
                   Process.Start("bash", Stub & " send " & Busy & " " & Stream)
                   ' Half a second, so that data is already flowing when the program opens the
                   ' port.
                   Threading.Thread.Sleep(500)
                   Dim Messages As New List(Of Form)
                   Dim Tick As New System.Windows.Forms.Timer With {.Interval = 100}
                   AddHandler Tick.Tick, Sub()
                                             For Each F As Form In Application.OpenForms
                                                 ' The progress dialog is left alone, and
                                                 ' Messages.Contains keeps a form that is still open
                                                 ' on the next tick from being counted twice.
                                                 If F.Modal AndAlso TypeOf F IsNot EvvaZo.frmProgressBar AndAlso Not Messages.Contains(F) Then
                                                     Messages.Add(F)
                                                     F.DialogResult = DialogResult.OK
                                                     Exit For
                                                 End If
                                             Next
                                         End Sub
                   Tick.Start()
                   Main.cmbComPort.Text = Path.Combine(Busy, "program")
                   Main.tsbRS232.PerformClick()
                   Tick.Dispose()
                   ' pkill -f matches the whole command line, so this ends the send that still
                   ' names the stream file.
                   Process.Start("pkill", "-f " & Stream).WaitForExit()
                   ' Exactly one message, no item and no Trace*.trc file anywhere under Dir.
                   Assert.Equal(1, Messages.Count)
                   Assert.Equal(0, Main.TraceList.Items.Count)
                   Assert.Empty(Directory.GetFiles(Dir, "Trace*.trc", SearchOption.AllDirectories))
               End Sub)
    End Sub

    <Fact>
    Public Sub APortThatDoesNotExistGivesItsMessage()
        Ui.Run(Sub()
                   Fresh()
                   Main.cmbComPort.Text = Path.Combine(Line, "missing")
                   Dim Message As Boolean = False
                   Answer(Sub(F)
                              ' True only if the first modal form seen is not the progress dialog;
                              ' that form is closed either way.
                              Message = TypeOf F IsNot EvvaZo.frmProgressBar
                              F.DialogResult = DialogResult.OK
                          End Sub)
                   Main.tsbRS232.PerformClick()
                   Assert.True(Message)
                   Assert.Equal(0, Main.TraceList.Items.Count)
               End Sub)
    End Sub
End Class
