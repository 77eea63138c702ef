Imports System.Reflection

''' <summary>The trace view's controls: IOR, offset, loss mode, sensitivity, unit, zoom, cursors,
''' header, the event list's menu, Help and About.</summary>
Public Class ViewTests

    ''' <summary>
    ''' Reads a private instance field of frmMain from the shared Main form by reflection, so tests
    ''' can check cursor state that the form does not expose; the result is an Object that callers
    ''' compare or use as a point index directly.
    ''' </summary>
    Private Shared Function Field(ByVal Name As String) As Object
        Return GetType(EvvaZo.frmMain).GetField(Name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Main)
    End Function

    Private Shared Function Points() As ZedGraph.IPointList
        ' The primary trace's curve is looked up by the key stored in TraceInfo(PrimaryTraceIndex,
        ' 0). Callers call this afresh after each action rather than keeping the list, so each
        ' read sees what the curve holds at that moment.
        Return Main.zg1.GraphPane.CurveList(Main.TraceInfo(Main.PrimaryTraceIndex, 0)).Points
    End Function

    ''' <summary>Enter in a drop-down's box, raised through the box as one key event alone: OnKeyDown
    ''' (the key's press, as Windows raises it) or OnKeyUp (its release, all that Mono raises there).</summary>
    Private Shared Sub PressEnter(ByVal Box As ToolStripTextBox, Optional ByVal KeyEvent As String = "OnKeyUp")
        ' OnKeyDown and OnKeyUp are protected members of Control, so they are reached by
        ' reflection and invoked on the inner TextBox, not on the ToolStripTextBox wrapper.
        GetType(Control).GetMethod(KeyEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Box.TextBox, {New KeyEventArgs(Keys.Enter)})
    End Sub

    Private Shared Sub LoadOne()
        ' Fresh runs before the file is opened, so each test starts from Fresh's state with
        ' exactly one trace loaded.
        Fresh()
        Main.OpenFiles({WriteTrace("a.trc")})
    End Sub

    <Fact>
    Public Sub DropDownButtonsOpenTheirMenus()
        Ui.Run(Sub()
                   LoadOne()
                   Main.tsbZoom.PerformClick()
                   Assert.True(Main.tsbZoom.DropDown.Visible)
                   ' The menu is closed again so it is not left showing once the check is done.
                   Main.tsbZoom.HideDropDown()
               End Sub)
    End Sub

    <Fact>
    Public Sub IORRescalesTheDistancesAndTextChangesNothing()
        Ui.Run(Sub()
                   LoadOne()
                   Dim Last As Double = Points()(Points().Count - 1).X
                   ' Text that is not a number is refused: the distances stay the same and the box
                   ' goes back to the current IOR, 1.5.
                   Main.IORbox.Text = "abc"
                   PressEnter(Main.IORbox)
                   Assert.Equal(Last, Points()(Points().Count - 1).X)
                   Assert.Equal("1.5", Main.IORbox.Text)
                   Main.IORbox.Text = "1.4"
                   ' Distances scale by old IOR over new IOR. For example, a last point at 10 km
                   ' becomes 10 × 1.5 / 1.4 ≈ 10.7143 km. The stored IOR is kept with four
                   ' decimals.
                   PressEnter(Main.IORbox, "OnKeyDown")
                   Assert.Equal(Last * 1.5 / 1.4, Points()(Points().Count - 1).X, 4)
                   Assert.Equal("1.4000", Main.TraceInfo(0, 1))
                   Main.IORbox.Text = "1.6"
                   ' The next change is checked against the first reading, using Last × 1.5 / 1.6.
                   ' This also checks the key-release path that Mono raises.
                   PressEnter(Main.IORbox)
                   Assert.Equal(Last * 1.5 / 1.6, Points()(Points().Count - 1).X, 4)
                   Assert.Contains(Readouts(), Function(t) t.Contains("IOR = 1.6000"))
               End Sub)
    End Sub

    <Fact>
    Public Sub OffsetRaisesTheCurveAndTextChangesNothing()
        Ui.Run(Sub()
                   LoadOne()
                   ' Every Y value is captured first so that later offsets can be checked against
                   ' the unshifted curve.
                   Dim Before As Double() = Enumerable.Range(0, Points().Count).Select(Function(i) Points()(i).Y).ToArray()
                   Main.txtTraceOffset.Text = "x"
                   PressEnter(Main.txtTraceOffset)
                   Assert.Equal(Before(100), Points()(100).Y)
                   Main.txtTraceOffset.Text = "2"
                   PressEnter(Main.txtTraceOffset, "OnKeyDown")
                   Assert.Equal(Before(100) + 2, Points()(100).Y, 4)
                   ' The expected value is Before − 1, not Before + 2 − 1. A new offset therefore
                   ' replaces the earlier one instead of adding to it.
                   Main.txtTraceOffset.Text = "-1"
                   PressEnter(Main.txtTraceOffset)
                   ' Every 97th point is checked, which spreads the checks over the whole trace.
                   For i As Integer = 0 To Before.Length - 1 Step 97
                       Assert.Equal(Before(i) - 1, Points()(i).Y, 4)
                   Next
                   Assert.Contains(Readouts(), Function(t) t.Contains("Offset = -1.00 dB"))
               End Sub)
    End Sub

    <Fact>
    Public Sub LossModeChangesTheReadoutAndTheSpliceCurves()
        Ui.Run(Sub()
                   LoadOne()
                   ' Each loss mode is identified by how its readout line starts.
                   Main.btnLossdBKm.PerformClick()
                   Assert.Contains(Readouts(), Function(t) t.StartsWith("dB / Km = "))
                   Main.btnLossSplice.PerformClick()
                   Assert.Contains(Readouts(), Function(t) t.StartsWith(" Splice = "))
                   Assert.True(Main.zg1.GraphPane.CurveList("SpliceCurve1").IsVisible)
                   ' Switching to two-point mode hides the splice curve and unchecks the Splice
                   ' button.
                   Main.btnLoss2pt.PerformClick()
                   Assert.Contains(Readouts(), Function(t) t.StartsWith("A-B Loss = "))
                   Assert.False(Main.zg1.GraphPane.CurveList("SpliceCurve1").IsVisible)
                   Assert.False(Main.btnLossSplice.Checked)
               End Sub)
    End Sub

    <Fact>
    Public Sub LowSensitivityFindsNoMoreEventsThanHigh()
        Ui.Run(Sub()
                   LoadOne()
                   Dim High As Integer = Main.EventList.Items.Count
                   Main.sensLow.PerformClick()
                   ' Low sensitivity must still find at least one event, and no more than high
                   ' found.
                   Assert.InRange(Main.EventList.Items.Count, 1, High)
                   Assert.Contains(Readouts(), Function(t) t.Contains("Event Sens = Low"))
                   Assert.False(Main.sensHigh.Checked)
                   ' High sensitivity is set back after the checks.
                   Main.sensHigh.PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub KfMultipliesTheDistancesAndKmBringsThemBack()
        Ui.Run(Sub()
                   LoadOne()
                   Dim Last As Double = Points()(Points().Count - 1).X
                   Main.btnKf.PerformClick()
                   ' Km to Kf multiplies by 3.28084, so a 2 km point moves to 6.56168 Kf. The loss
                   ' column header and each location's unit suffix follow the unit.
                   Assert.Equal(Last * 3.28084, Points()(Points().Count - 1).X, 4)
                   Assert.Equal("dB/Kf Loss", Main.EventList.Columns(4).Text)
                   Assert.EndsWith(" Kf", Main.EventList.Items(0).SubItems(1).Text)
                   Main.btnKm.PerformClick()
                   Assert.Equal(Last, Points()(Points().Count - 1).X, 4)
                   Assert.Equal("dB/Km Loss", Main.EventList.Columns(4).Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub ZoomNarrowsTheViewAndCursorsToScreenBringsThemBack()
        Ui.Run(Sub()
                   LoadOne()
                   ' At 1x the cursors are first placed in view. After the 8x zoom, the test then
                   ' expects at least one of them to be outside the window.
                   Main.btnBringCursorsToScreen.PerformClick()
                   Main.btn8x.PerformClick()
                   ' Scale is read once and checked again after later clicks, so the test relies
                   ' on the pane keeping the same Scale object while it changes its Min and Max.
                   Dim Scale As ZedGraph.Scale = Main.zg1.GraphPane.XAxis.Scale
                   ' At 8x the visible X span is 1/8 of a distance unit.
                   Assert.Equal(1 / 8, Scale.Max - Scale.Min, 4)
                   Dim A As Double = Points()(Field("Aindex")).X, B As Double = Points()(Field("Bindex")).X
                   Assert.False(Scale.Min <= A And B <= Scale.Max)
                   Main.btnBringCursorsToScreen.PerformClick()
                   A = Points()(Field("Aindex")).X
                   B = Points()(Field("Bindex")).X
                   ' The cursors are brought inside the zoomed window with A strictly before B.
                   Assert.True(Scale.Min <= A And A < B And B <= Scale.Max)
                   Main.btn1x.PerformClick()
                   ' Going back to 1x ends the axis exactly at the trace's last distance.
                   Assert.Equal(Points()(Points().Count - 1).X, Scale.Max)
               End Sub)
    End Sub

    <Fact>
    Public Sub ChangeCursorMakesTheOtherCursorActive()
        Ui.Run(Sub()
                   LoadOne()
                   Dim Before As Boolean = Field("AActive")
                   Main.tsbChangeCursor.PerformClick()
                   ' The active flag flips, and Activeindex takes the other cursor's index: Bindex
                   ' when A had been active, Aindex otherwise.
                   Assert.NotEqual(Before, Field("AActive"))
                   Assert.Equal(Field(If(Before, "Bindex", "Aindex")), Field("Activeindex"))
               End Sub)
    End Sub

    <Fact>
    Public Sub HeaderButtonsReadThePrimaryAndTheSelectedTrace()
        Ui.Run(Sub()
                   Fresh()
                   ' Fourteen header fields "field0" to "field13" are written into a.trc, so
                   ' Header(5) can be matched by value.
                   Dim Fields As String() = Enumerable.Range(0, 14).Select(Function(i) "field" & i).ToArray()
                   Main.OpenFiles({WriteTrace("a.trc", Header:=Fields), WriteTrace("b.trc")})
                   ' Each dialog answer is queued before the click that opens the dialog, because
                   ' the click does not return until that dialog is closed.
                   Answer(DialogResult.OK)
                   Main.tsbHeader.PerformClick()
                   Assert.Equal("field5", Main.Header(5))
                   Main.TraceList.Items(1).Selected = True
                   Answer(DialogResult.OK)
                   Main.ShowHeaderContextMenuItem.PerformClick()
                   ' The context menu reads the selected trace, b.trc, which has no such field,
                   ' not the primary a.trc.
                   Assert.Equal("", Main.Header(5))
                   ' A file with no line holding a period has no header to find.
                   Answer(DialogResult.OK)
                   Main.tsbHeader.PerformClick()
                   ' b.trc is overwritten with two bare numbers and no period.
                   File.WriteAllLines(Main.TraceListDirectory & "b.trc", {"0", "1"})
                   Answer(DialogResult.OK)
                   Main.ShowHeaderContextMenuItem.PerformClick()
                   Assert.Equal("", Main.Header(5))
               End Sub)
    End Sub

    Private Shared Sub AddEventAt(ByVal Location As String, Optional ByVal EventType As Integer = 1)
        ' Queues a handler for the next Add Event dialog. The handler picks the event type by
        ' index (1 unless given), types the location and presses OK.
        Answer(Sub(F)
                   Dim Dialog As EvvaZo.frmAddEvent = F
                   Dialog.cmbEventType.SelectedIndex = EventType
                   Dialog.cmbLocation.Text = Location
                   Dialog.OK_Button.PerformClick()
               End Sub)
    End Sub

    <Fact>
    Public Sub EventMenuRemovesAddsModifiesAndMarksTheEnd()
        Ui.Run(Sub()
                   LoadOne()
                   Dim Count As Integer = Main.EventList.Items.Count
                   Main.EventList.Items(0).Selected = True
                   ' Removing the selected first event leaves one fewer in the list.
                   Main.RemoveEventContextMenuItem.PerformClick()
                   Assert.Equal(Count - 1, Main.EventList.Items.Count)
                   AddEventAt("0.450")
                   Main.AddEventContextMenuItem.PerformClick()
                   Assert.Equal(Count, Main.EventList.Items.Count)
                   ' The added event is listed first, so the list is in order of distance.
                   Assert.Equal("0.450 Km", Main.EventList.Items(0).SubItems(1).Text)
                   Main.EventList.Items(0).Selected = True
                   AddEventAt("0.200")
                   Main.ModifyEventContextMenuItem.PerformClick()
                   Assert.Equal(Count, Main.EventList.Items.Count)
                   ' 0.200 is shown as 0.199, so a typed location is moved to a point of the
                   ' trace.
                   Assert.Equal("0.199 Km", Main.EventList.Items(0).SubItems(1).Text)
                   Main.EventList.SelectedItems.Clear()
                   Main.EventList.Items(1).Selected = True
                   Main.MarkAsEndContextMenuItem.PerformClick()
                   ' The end list shows the marked event's location.
                   Assert.Equal(Main.EventList.Items(1).SubItems(1).Text, Main.EndList.Items(0).SubItems(1).Text)
                   ' The first location has no point before it; an event put in before the end
                   ' leaves the end where it was.
                   AddEventAt("0.000")
                   Main.AddEventContextMenuItem.PerformClick()
                   Assert.Equal(Count + 1, Main.EventList.Items.Count)
                   Assert.Equal("0.000 Km", Main.EventList.Items(0).SubItems(1).Text)
                   ' Clicking the end list, raised through the protected OnClick, moves the active
                   ' cursor to the end. Its location now matches item 2, which is where the marked
                   ' event sits after the new first event pushed it down one place.
                   GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Main.EndList, {EventArgs.Empty})
                   Assert.Equal(Main.EventList.Items(2).SubItems(1).Text, FormatNumber(Points()(Field("Activeindex")).X, 3) & Main.Unit)
                   ' A location that is no number is refused with a message, and the dialog stays.
                   Dim Refused As Boolean = False
                   Answer(Sub(F)
                              Dim Dialog As EvvaZo.frmAddEvent = F
                              Dialog.cmbEventType.SelectedIndex = 1
                              Dialog.cmbLocation.Text = "abc"
                              ' A second handler answers the message box that the refusal raises.
                              ' It records whether that box is a different form while the dialog
                              ' is still shown, then closes the box.
                              Answer(Sub(M)
                                         Refused = M IsNot Dialog AndAlso Dialog.Visible
                                         M.DialogResult = DialogResult.OK
                                     End Sub)
                              Try
                                  Dialog.OK_Button.PerformClick()
                              Finally
                                  ' Cancel runs in Finally so the dialog closes, and the modal
                                  ' call returns, even if pressing OK throws.
                                  Dialog.Cancel_Button.PerformClick()
                              End Try
                          End Sub)
                   Main.AddEventContextMenuItem.PerformClick()
                   Assert.True(Refused)
                   Assert.Equal(Count + 1, Main.EventList.Items.Count)
                   ' A reflective event at the last location, fewer than four points from the end and
                   ' fewer than sixteen past the event before it.
                   AddEventAt(FormatNumber(Points()(Points().Count - 10).X, 3))
                   Main.AddEventContextMenuItem.PerformClick()
                   ' Event type index 0 is placed at the very last point. Together with the event
                   ' ten points before it, this makes two additions.
                   AddEventAt(FormatNumber(Points()(Points().Count - 1).X, 3), 0)
                   Main.AddEventContextMenuItem.PerformClick()
                   Assert.Equal(Count + 3, Main.EventList.Items.Count)
                   ' The event at the last point is listed last, at index Count + 2. Its column 3
                   ' reads "N/A".
                   Assert.Equal("N/A", Main.EventList.Items(Count + 2).SubItems(3).Text)
               End Sub)
    End Sub

    <Fact>
    Public Sub HelpAndAboutOpenAndClose()
        Ui.Run(Sub()
                   ' Mono's Help.ShowHelp says in a message box that it has no help viewer.
                   Answer(DialogResult.OK)
                   Main.HelpToolStripButton.PerformClick()
                   Dim Caption As String = Nothing
                   Answer(Sub(F)
                              ' The handler records the About box's caption and closes it by
                              ' setting DialogResult.
                              Caption = F.Text
                              F.DialogResult = DialogResult.OK
                          End Sub)
                   Main.AboutToolStripMenuItem.PerformClick()
                   Assert.StartsWith("About ", Caption)
               End Sub)
    End Sub
End Class
