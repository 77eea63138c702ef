Imports System.Reflection

''' <summary>The start, the trace list file and taking traces off the graph and the list.</summary>
Public Class TraceListTests

    <Fact>
    Public Sub MainFormLoadsWithTheDefaultList()
        Ui.Run(Sub()
                   ' Clears the default instance, so Main creates and shows a new form and runs
                   ' its start-up as on launch.
                   EvvaZo.My.MyProject.Forms.frmMain = Nothing
                   Dim F As EvvaZo.frmMain = Main
                   Assert.Equal("Trace List: Default", F.TraceList.Columns(0).Text)
                   Assert.True(Directory.Exists(EvvaZo.My.MySettings.Default.DefaultDirectory))
                   ' At start, cursor A's read-out shows 0.440 Km.
                   Assert.Contains(Readouts(), Function(t) t.StartsWith("A = 0.440 Km"))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveTraceListWritesTheNamesAndSaveAsMovesTheList()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   ' Opening files saves the list at once; no save is called here.
                   Assert.Equal({"a.trc", "b.trc"}, File.ReadAllLines(Path.Combine(Dir, "Test.trl")))
                   ' Save As copies the traces into a Copy folder, makes Copy the open list and
                   ' points the slots and curves at the new paths.
                   Main.SaveTraceListAs(Path.Combine(Dir, "Copy.trl"))
                   Assert.Equal("Trace List: Copy", Main.TraceList.Columns(0).Text)
                   Assert.Equal({"a.trc", "b.trc"}, File.ReadAllLines(Path.Combine(Dir, "Copy.trl")))
                   Assert.True(File.Exists(Path.Combine(Dir, "Copy", "b.trc")))
                   Assert.Equal(Main.TraceListDirectory & "a.trc", Main.TraceInfo(0, 0))
                   Assert.NotNull(Main.zg1.GraphPane.CurveList(Main.TraceInfo(0, 0)))
                   ' A list read back gives the same items.
                   Main.OpenTraceList(Path.Combine(Dir, "Copy.trl"))
                   Assert.Equal({"a.trc", "b.trc"}, Items())
               End Sub)
    End Sub

    <Fact>
    Public Sub RemoveTraceFromGraphHandsOverPrimaryThenEmptiesTheView()
        Ui.Run(Sub()
                   Fresh()
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   Dim A As String = Main.TraceInfo(0, 0)
                   Assert.NotEqual(0, Main.EventList.Items.Count)
                   Main.TraceList.Items(0).Selected = True
                   Main.RemoveTraceFromGraph()
                   ' Removing the primary trace passes primary to the trace in slot 1, and its
                   ' events stay shown.
                   Assert.Equal(1, Main.PrimaryTraceIndex)
                   Assert.Null(Main.TraceInfo(0, 0))
                   Assert.Null(Main.zg1.GraphPane.CurveList(A))
                   Assert.NotEqual(0, Main.EventList.Items.Count)
                   Main.TraceList.Items(0).Selected = False
                   Main.TraceList.Items(1).Selected = True
                   ' With no trace left on the graph, the event and end lists empty and the A-B
                   ' loss has no value.
                   Main.RemoveTraceFromGraph()
                   Assert.Equal(0, Main.EventList.Items.Count)
                   Assert.Equal(0, Main.EndList.Items.Count)
                   Assert.Contains(Readouts(), Function(t) t.StartsWith("A-B Loss = N/A"))
                   Assert.Equal({10, 10}, Main.TraceList.Items.Cast(Of ListViewItem).Select(Function(i) i.ImageIndex))
               End Sub)
    End Sub

    <Fact>
    Public Sub RemoveTraceFromListKeepsTheFile()
        Ui.Run(Sub()
                   Fresh()
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   Main.TraceList.Items(0).Selected = True
                   Main.RemoveTraceFromList()
                   Assert.Equal({"b.trc"}, Items())
                   Assert.True(File.Exists(Main.TraceListDirectory & "a.trc"))
                   Assert.Null(Main.TraceInfo(0, 0))
                   ' Slots do not follow list positions: b.trc is now item 0 but stays in slot 1.
                   Assert.Equal(1, Main.PrimaryTraceIndex)
               End Sub)
    End Sub
End Class
