Imports System.Reflection

''' <summary>The File menu, Tools > Change Default Directory and the trace list's menu.</summary>
Public Class FileTests

    ''' <summary>
    ''' Opening two .trc files onto the empty list copies them into the Test folder beside Test.trl
    ''' and fills slots 0 and 1 in list order; TraceInfo(Slot, 0) holds the path of the copy.
    ''' </summary>
    <Fact>
    Public Sub OpenCopiesTracesIntoTheListAndPutsThemOnTheGraph()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   ' No reply is armed, so adding to the empty list must not open a modal dialog,
                   ' or this call would never return.
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   Assert.Equal({"a.trc", "b.trc"}, Items())
                   ' WriteTrace puts the source file in Dir itself, so this path can exist only as
                   ' the copy.
                   Assert.True(File.Exists(Path.Combine(Dir, "Test", "b.trc")))
                   Assert.Equal(Main.TraceListDirectory & "b.trc", Main.TraceInfo(1, 0))
                   Assert.Equal({5, 1}, Main.TraceList.Items.Cast(Of ListViewItem).Select(Function(i) i.ImageIndex))
               End Sub)
    End Sub

    ''' <summary>
    ''' With one trace already listed, each further open asks a modal question: Cancel adds nothing,
    ''' Yes appends, and No starts a new list named Default that holds only the new trace.
    ''' </summary>
    <Fact>
    Public Sub AddToListDialogAddsStartsTheDefaultListOrCancels()
        Ui.Run(Sub()
                   Fresh()
                   Main.OpenFiles({WriteTrace("a.trc")})
                   ' Answer only arms a timer, so it must come before OpenFiles; the timer fires
                   ' inside the modal dialog's message loop and sets the reply there.
                   Answer(DialogResult.Cancel)
                   Main.OpenFiles({WriteTrace("b.trc")})
                   Assert.Equal({"a.trc"}, Items())
                   Answer(DialogResult.Yes)
                   Main.OpenFiles({WriteTrace("b.trc")})
                   Assert.Equal({"a.trc", "b.trc"}, Items())
                   Answer(DialogResult.No)
                   Main.OpenFiles({WriteTrace("c.trc")})
                   Assert.Equal({"c.trc"}, Items())
                   Assert.Equal("Trace List: Default", Main.TraceList.Columns(0).Text)
                   Assert.Equal(Main.TraceListDirectory & "c.trc", Main.TraceInfo(0, 0))
                   ' Slot 1 is emptied when the Default list replaces the old one, so b.trc no
                   ' longer has a slot.
                   Assert.Null(Main.TraceInfo(1, 0))
               End Sub)
    End Sub

    ''' <summary>
    ''' Opening a .trl file replaces the list with the names it holds and clears slots 0 to 4 and
    ''' the old curves, even though x.trc and y.trc do not exist in the Other folder.
    ''' </summary>
    <Fact>
    Public Sub OpeningAListReplacesTheSlotsOfTheOldOne()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   ' Kept so the old curve can be looked up after the switch; curves are found on
                   ' the graph by the trace's path.
                   Dim A As String = Main.TraceInfo(0, 0)
                   File.WriteAllLines(Path.Combine(Dir, "Other.trl"), {"x.trc", "y.trc"})
                   Main.OpenFiles({Path.Combine(Dir, "Other.trl")})
                   Assert.Equal({"x.trc", "y.trc"}, Items())
                   Assert.Equal("Trace List: Other", Main.TraceList.Columns(0).Text)
                   ' CurveList's string indexer gives Nothing when no curve has that label.
                   Assert.Null(Main.zg1.GraphPane.CurveList(A))
                   For Slot As Integer = 0 To 4
                       Assert.Null(Main.TraceInfo(Slot, 0))
                   Next
               End Sub)
    End Sub

    ''' <summary>
    ''' Make Primary on a trace that is listed but not on the graph loads it into a slot and makes
    ''' that slot primary.
    ''' </summary>
    <Fact>
    Public Sub MakePrimaryTraceLoadsTheTraceWhenItIsNotOnTheGraph()
        Ui.Run(Sub()
                   Fresh()
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   Main.TraceList.Items(1).Selected = True
                   Main.MakePrimaryTraceContextMenuItem.PerformClick()
                   ' b.trc went into slot 1 when it was opened, so 1 is the index expected.
                   Assert.Equal(1, Main.PrimaryTraceIndex)
                   ' Item 1 is still selected, so this takes b.trc off the graph, and the second
                   ' click has to load it again.
                   Main.RemoveTraceFromGraph()
                   Main.MakePrimaryTraceContextMenuItem.PerformClick()
                   Assert.Equal(Main.TraceListDirectory & "b.trc", Main.TraceInfo(Main.PrimaryTraceIndex, 0))
                   Assert.Equal({0, 6}, Main.TraceList.Items.Cast(Of ListViewItem).Select(Function(i) i.ImageIndex))
               End Sub)
    End Sub

    <Fact>
    Public Sub SaveTraceWritesTheIORBackAndSaveAsTrcCopiesTheTrace()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   Main.OpenFiles({WriteTrace("a.trc")})
                   ' Column 1 of a slot holds the index of refraction as text, and saving writes
                   ' it back into the file.
                   Main.TraceInfo(0, 1) = "1.4500"
                   Main.SaveTraceToolStripButton.PerformClick()
                   Dim Lines As String() = File.ReadAllLines(Main.TraceInfo(0, 0))
                   ' WriteTrace writes four planes of 1024 lines, 4096 in all, and then the
                   ' trailer; index 4098 is the third trailer line, where 1.5000 was written.
                   Assert.Equal("1.4500", Lines(4098))
                   ' Saving as .trc copies the file line for line, so the whole text must match.
                   Main.SaveTraceAs(Path.Combine(Dir, "copy.trc"))
                   Assert.Equal(Lines, File.ReadAllLines(Path.Combine(Dir, "copy.trc")))
               End Sub)
    End Sub

    ''' <summary>
    ''' A trace exported as .sor and opened again as a second trace must give the same points as the
    ''' .trc it came from.
    ''' </summary>
    <Fact>
    Public Sub SaveTraceAsSorOpensAgainWithTheSameCurve()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   Main.OpenFiles({WriteTrace("a.trc")})
                   Main.SaveTraceAs(Path.Combine(Dir, "a.sor"))
                   ' Yes adds the .sor to the open list instead of starting a new one.
                   Answer(DialogResult.Yes)
                   Main.OpenFiles({Path.Combine(Dir, "a.sor")})
                   Dim Trc As ZedGraph.IPointList = Main.zg1.GraphPane.CurveList(Main.TraceInfo(0, 0)).Points
                   Dim Sor As ZedGraph.IPointList = Main.zg1.GraphPane.CurveList(Main.TraceInfo(1, 0)).Points
                   Assert.EndsWith("a.sor", Main.TraceInfo(1, 0))
                   Assert.Equal(Trc.Count, Sor.Count)
                   ' Every 50th point is compared; the last argument is the number of decimal
                   ' places the values are rounded to before comparing, six for distance and two
                   ' for level.
                   For i As Integer = 0 To Trc.Count - 1 Step 50
                       Assert.Equal(Trc(i).X, Sor(i).X, 6)
                       Assert.Equal(Trc(i).Y, Sor(i).Y, 2)
                   Next
                   ' A trace of more than 32768 points is saved whole, two bytes a point.
                   Dim Primary As ZedGraph.PointPairList = Main.zg1.GraphPane.CurveList(Main.TraceInfo(Main.PrimaryTraceIndex, 0)).Points
                   ' For example, a 1000-point curve gets 39000 points added, and the long file
                   ' must then be 78000 bytes larger.
                   Dim Added As Integer = 40000 - Primary.Count
                   ' Saved before any point is added, so the two files differ only by the extra
                   ' points.
                   Main.SaveTraceAs(Path.Combine(Dir, "short.sor"))
                   For i As Integer = 1 To Added
                       ' Each new point lies 0.001 past the last one at level 1, so the curve
                       ' grows only at its end.
                       Primary.Add(Primary(Primary.Count - 1).X + 0.001, 1)
                   Next
                   Main.SaveTraceAs(Path.Combine(Dir, "long.sor"))
                   Assert.Equal(2 * Added, New FileInfo(Path.Combine(Dir, "long.sor")).Length - New FileInfo(Path.Combine(Dir, "short.sor")).Length)
               End Sub)
    End Sub

    ''' <summary>
    ''' Copying the selected traces to another list writes that list and copies the files into its
    ''' folder, but leaves the open list as it was.
    ''' </summary>
    <Fact>
    Public Sub CopyTracesToNewListKeepsTheOpenList()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   Main.TraceList.Items(1).Selected = True
                   ' Only b.trc is selected, so only b.trc is written and copied.
                   Main.CopyTracesToList(Main.TraceList.SelectedItems, Path.Combine(Dir, "Other.trl"))
                   Assert.Equal({"b.trc"}, File.ReadAllLines(Path.Combine(Dir, "Other.trl")))
                   Assert.True(File.Exists(Path.Combine(Dir, "Other", "b.trc")))
                   Assert.False(File.Exists(Path.Combine(Dir, "Other", "a.trc")))
                   Assert.Equal("Trace List: Test", Main.TraceList.Columns(0).Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteKeyRemovesTheTraceFromTheSavedList()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   Main.TraceList.Items(0).Selected = True
                   ' The private KeyDown handler is reached by reflection and called with the list
                   ' as sender, as a Delete key press would reach it; the name leaves Test.trl but
                   ' the file stays.
                   GetType(EvvaZo.frmMain).GetMethod("TraceList_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, {Main.TraceList, New KeyEventArgs(Keys.Delete)})
                   Assert.Equal({"b.trc"}, File.ReadAllLines(Path.Combine(Dir, "Test.trl")))
                   Assert.True(File.Exists(Path.Combine(Dir, "Test", "a.trc")))
               End Sub)
    End Sub

    <Fact>
    Public Sub DeleteTraceFilesRemovesTheFilesAndTheItems()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   Main.TraceList.Items(0).Selected = True
                   ' OK answers the confirmation that the delete menu item opens.
                   Answer(DialogResult.OK)
                   ' Deleting removes the file from disk, the item from the view and the name from
                   ' Test.trl.
                   Main.DeleteTraceContextMenuItem.PerformClick()
                   Assert.False(File.Exists(Path.Combine(Dir, "Test", "a.trc")))
                   Assert.Equal({"b.trc"}, Items())
                   Assert.Equal({"b.trc"}, File.ReadAllLines(Path.Combine(Dir, "Test.trl")))
               End Sub)
    End Sub

    <Fact>
    Public Sub RenameTraceMovesTheFileTheSlotAndTheListEntry()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   Main.OpenFiles({WriteTrace("a.trc"), WriteTrace("b.trc")})
                   Main.TraceList.Items(0).Selected = True
                   ' The menu item starts the edit; the end of the edit is then raised by hand
                   ' through EndEdit.
                   Main.RenameTraceContextMenuItem.PerformClick()
                   ' What the list raises when the user ends the edit with Enter.
                   Dim EndEdit As Action(Of Integer, String) = Sub(Index, Label) GetType(EvvaZo.frmMain).GetMethod("TraceList_AfterLabelEdit", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main, {Main.TraceList, New LabelEditEventArgs(Index, Label)})
                   ' The typed name has no extension; .trc is added to it, giving renamed.trc.
                   EndEdit(0, "renamed")
                   Assert.Equal({"renamed.trc", "b.trc"}, Items())
                   Assert.True(File.Exists(Main.TraceListDirectory & "renamed.trc"))
                   Assert.Equal(Main.TraceListDirectory & "renamed.trc", Main.TraceInfo(0, 0))
                   ' The rename is also saved into the list file.
                   Assert.Equal({"renamed.trc", "b.trc"}, File.ReadAllLines(Path.Combine(Dir, "Test.trl")))
                   ' The edited item is renamed, not the first selected one.
                   Main.TraceList.Items(1).Selected = True
                   ' Item 0 stays selected too, so both items are selected when item 1's edit
                   ' ends.
                   EndEdit(1, "b2")
                   Assert.Equal({"renamed.trc", "b2.trc"}, Items())
                   Assert.True(File.Exists(Main.TraceListDirectory & "renamed.trc"))
                   Assert.True(File.Exists(Main.TraceListDirectory & "b2.trc"))
                   ' Its own name is no rename: nothing is asked, and the file stays.
                   Dim Asked As Integer = 0
                   ' With Always set, the timer answers every modal form until it is disposed; it
                   ' ticks only while a modal loop pumps messages inside EndEdit, so Asked counts
                   ' only forms opened by that call.
                   Dim Replies As System.Windows.Forms.Timer = Answer(Sub(F)
                                                                          Asked += 1
                                                                          F.DialogResult = DialogResult.OK
                                                                      End Sub, True)
                   ' The same name the item already has.
                   EndEdit(0, "renamed")
                   Replies.Dispose()
                   Assert.Equal(0, Asked)
                   Assert.Equal({"renamed.trc", "b2.trc"}, Items())
                   Assert.True(File.Exists(Main.TraceListDirectory & "renamed.trc"))
               End Sub)
    End Sub

    <Fact>
    Public Sub MassRenameReplacesTextInTheSelectedTraces()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   ' Only the two span traces get selected; other.trc must keep its name.
                   Main.OpenFiles({WriteTrace("span1.trc"), WriteTrace("span2.trc"), WriteTrace("other.trc")})
                   Main.TraceList.Items(0).Selected = True
                   Main.TraceList.Items(1).Selected = True
                   ' Once the mass-rename form opens modally, it is filled in and its OK button
                   ' pressed.
                   Answer(Sub(F)
                              Dim M As EvvaZo.frmMassRename = F
                              M.tbFind.Text = "span"
                              M.tbReplace.Text = "route"
                              M.btnOK.PerformClick()
                          End Sub)
                   Main.MassRenameTraceContextMenuItem.PerformClick()
                   ' The list keeps its order, and only the matched text in each name is replaced.
                   Assert.Equal({"route1.trc", "route2.trc", "other.trc"}, Items())
                   Assert.True(File.Exists(Path.Combine(Dir, "Test", "route2.trc")))
                   Assert.Equal(Main.TraceListDirectory & "route1.trc", Main.TraceInfo(0, 0))
                   Assert.Equal({"route1.trc", "route2.trc", "other.trc"}, File.ReadAllLines(Path.Combine(Dir, "Test.trl")))
               End Sub)
    End Sub

    <Fact>
    Public Sub ChangeDefaultDirectoryTakesTheChosenFolderForNewLists()
        Ui.Run(Sub()
                   Dim Dir As String = Fresh()
                   ' Preset so that the folder dialog gives back this folder when OK answers it.
                   Main.FolderBrowserDialog1.SelectedPath = Dir
                   Answer(DialogResult.OK)
                   Main.ChangeDefaultDirectoryToolStripMenuItem.PerformClick()
                   Assert.Equal(Dir, EvvaZo.My.MySettings.Default.DefaultDirectory)
                   Assert.Equal(Dir, Main.OpenFileDialog1.InitialDirectory)
                   Main.OpenFiles({WriteTrace("a.trc")})
                   ' No starts a new Default list, which now goes into the chosen folder:
                   ' Default.trl and a Default folder for its traces.
                   Answer(DialogResult.No)
                   Main.OpenFiles({WriteTrace("b.trc")})
                   Assert.Equal({"b.trc"}, File.ReadAllLines(Path.Combine(Dir, "Default.trl")))
                   Assert.True(File.Exists(Path.Combine(Dir, "Default", "b.trc")))
               End Sub)
    End Sub

    <Fact>
    Public Sub ExitSavesTheSettingsThatTheNextStartReads()
        Ui.Run(Sub()
                   Fresh()
                   Dim F As EvvaZo.frmMain = Main
                   ' Switches the distance unit to Kf before exit.
                   F.btnKf.PerformClick()
                   ' Exit closes and disposes the form, so the next use of Main makes a new
                   ' default instance.
                   F.ExitToolStripMenuItem.PerformClick()
                   Assert.True(F.IsDisposed)
                   ' The settings file as the next start reads it.
                   EvvaZo.My.MySettings.Default.Reload()
                   ' The reloaded settings must give the new form Kf, both in its unit and in the
                   ' loss column's heading.
                   Assert.Equal(115200, Main.SerialPort1.BaudRate)
                   Assert.Equal(" Kf", Main.Unit)
                   Assert.Equal("dB/Kf Loss", Main.EventList.Columns(4).Text)
                   ' Puts the form and the settings back to Km; the settings object is shared by
                   ' every later test in the process, so a Kf left here would carry into them.
                   Main.btnKm.PerformClick()
                   EvvaZo.My.MySettings.Default.DistanceUnit = " Km"
               End Sub)
    End Sub
End Class
