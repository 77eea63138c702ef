Imports System.Threading

''' <summary>
''' Runs test code on one long-lived UI thread, where the program's default form instances live,
''' and answers the modal dialogs that the program's own code opens.
''' </summary>
Public Module Ui
    Private Host As Form
    Private ReadOnly Started As New ManualResetEvent(False)
    Private Folder As String

    Public Sub Run(ByVal Work As Action)
        If Host Is Nothing Then
            Dim T As New Thread(Sub()
                                    Host = New Form()
                                    Dim Handle As IntPtr = Host.Handle
                                    Started.Set()
                                    Application.Run()
                                End Sub)
            T.SetApartmentState(ApartmentState.STA)
            T.IsBackground = True
            T.Start()
            Started.WaitOne()
        End If
        Dim Failure As Exception = Nothing
        Host.Invoke(Sub()
                        Try
                            Work()
                        Catch ex As Exception
                            Failure = ex
                        End Try
                    End Sub)
        If Failure IsNot Nothing Then Throw New Exception(Failure.Message, Failure)
    End Sub

    ''' <summary>The program's main form, shown (and so loaded) on first use.</summary>
    Public ReadOnly Property Main As EvvaZo.frmMain
        Get
            Dim F As EvvaZo.frmMain = EvvaZo.My.MyProject.Forms.frmMain
            If Not F.Visible Then F.Show()
            Return F
        End Get
    End Property

    ''' <summary>The texts drawn on the graph: the cursor and trace read-outs and the cursor labels.</summary>
    Public Function Readouts() As String()
        Return Main.zg1.GraphPane.GraphObjList.OfType(Of ZedGraph.TextObj)().Select(Function(t) t.Text).ToArray()
    End Function

    ''' <summary>The names in the trace list, top to bottom.</summary>
    Public Function Items() As String()
        Return Main.TraceList.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>Opens a new empty trace list in a folder of its own and returns that folder.</summary>
    Public Function Fresh() As String
        Folder = Path.Combine(Path.GetTempPath(), "evvazo-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Folder)
        Dim ListFile As String = Path.Combine(Folder, "Test.trl")
        File.WriteAllText(ListFile, "")
        Main.OpenTraceList(ListFile)
        Return Folder
    End Function

    ''' <summary>Once the next modal form opens, Reply is run on it (on the newest, when a modal form
    ''' opens another); Always runs it on every one until the returned timer is disposed.</summary>
    Public Function Answer(ByVal Reply As Action(Of Form), Optional ByVal Always As Boolean = False) As System.Windows.Forms.Timer
        Dim Tick As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tick.Tick, Sub()
                                  For Each F As Form In Application.OpenForms.Cast(Of Form).Reverse()
                                      If F.Modal Then
                                          If Not Always Then Tick.Dispose()
                                          Reply(F)
                                          Exit For
                                      End If
                                  Next
                              End Sub
        Tick.Start()
        Return Tick
    End Function

    Public Sub Answer(ByVal Result As DialogResult)
        Answer(Sub(F) F.DialogResult = Result)
    End Sub

    ''' <summary>
    ''' Writes a native .trc trace as LoadTrace reads it: short range, normal, 1310 nm, IOR 1.5.
    ''' Level gives the dB of each plotted point (0 to 1007); the default falls 0.005 dB a point,
    ''' with a 1 dB splice at 300, a 4 dB reflection from 600 to 615 and the fibre end at 800.
    ''' </summary>
    Public Function WriteTrace(ByVal Name As String, Optional ByVal Level As Func(Of Integer, Double) = Nothing, Optional ByVal Header As String() = Nothing) As String
        If Level Is Nothing Then Level = Function(p) If(p >= 800, -1, 20 - 0.005 * p - If(p >= 300, 1, 0) + If(p >= 600 And p < 616, 4, 0))
        Dim Samples(1023) As Integer
        For i As Integer = 16 To 1023
            Dim dB As Double = Level(i - 16)
            If dB >= 0 Then Samples(i) = CInt(10 ^ (dB / 5))
        Next
        Dim Lines As New List(Of String)
        For Plane As Integer = 0 To 3
            For i As Integer = 0 To 1023
                Lines.Add(If(Plane = 0, 0, (Samples(i) >> (8 * (Plane - 1))) And 255).ToString())
            Next
        Next
        Lines.AddRange({"2", "1", "1.5000", "150", "0"})
        If Header IsNot Nothing Then Lines.AddRange(Header) : Lines.Add("v1")
        Dim FileName As String = Path.Combine(If(Folder, Path.GetTempPath()), Name)
        File.WriteAllLines(FileName, Lines)
        Return FileName
    End Function
End Module
