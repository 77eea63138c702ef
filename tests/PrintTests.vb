Imports System.Diagnostics
Imports System.Drawing.Printing

''' <summary>Printing and print preview of the report, on the stand-in printer (stubs/printer).</summary>
Public Class PrintTests

    ''' <summary>A trace with a 0.8 dB splice every 40 points, more than twenty events.</summary>
    Private Shared Function ManyEvents(ByVal p As Integer) As Double
        ' For example, p from 20 to 59 gives 30 dB and p = 60 gives 29.2; the step count stops at
        ' 22 from p = 900, at 12.4 dB, and from 960 on the level is negative, which WriteTrace
        ' leaves as a zero sample.
        Return If(p >= 960, -1, 30 - 0.8 * Math.Min(22, Math.Max(0, (p - 20) \ 40)))
    End Function

    ''' <summary>The pages clsPrintOTDR draws for the primary trace, counted without printing.</summary>
    Private Shared Function Pages() As Integer
        Dim Report As New EvvaZo.clsPrintOTDR
        Dim Preview As New PreviewPrintController
        ' The preview controller draws pages into memory, so Print runs the page handlers without
        ' sending anything to a printer.
        Report.printdocument1.PrintController = Preview
        Report.printdocument1.Print()
        Return Preview.GetPreviewPageInfo().Length
    End Function

    ''' <summary>The jobs CUPS has finished, as lpstat lists them.</summary>
    Private Shared Function CompletedJobs() As Integer
        Dim Lpstat As Process = Process.Start(New ProcessStartInfo("lpstat", "-W completed -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' The output is read to its end before WaitForExit, so a full pipe cannot hold up the
        ' process; each non-empty line counts as one job.
        Dim Count As Integer = Lpstat.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
        Lpstat.WaitForExit()
        Return Count
    End Function

    <Fact>
    Public Sub ReportRunsOntoASecondPageAfterTwentyEvents()
        Ui.Run(Sub()
                   Fresh()
                   Main.OpenFiles({WriteTrace("a.trc")})
                   ' The default trace fits on one page.
                   Assert.Equal(1, Pages())
                   Answer(DialogResult.Yes)
                   Main.OpenFiles({WriteTrace("many.trc", AddressOf ManyEvents)})
                   Main.TraceList.Items(1).Selected = True
                   Main.MakePrimaryTraceContextMenuItem.PerformClick()
                   Assert.InRange(Main.EventList.Items.Count, 21, 99)
                   Assert.Equal(2, Pages())
               End Sub)
    End Sub

    <Fact>
    Public Sub PrintButtonSendsTheReportToThePrinter()
        Ui.Run(Sub()
                   Fresh()
                   Main.OpenFiles({WriteTrace("a.trc")})
                   Dim Before As Integer = CompletedJobs()
                   Main.PrintToolStripButton.PerformClick()
                   Dim Waited As Integer = 0
                   ' Waits up to 300 polls of 100 ms, 30 seconds in all, for the job to finish.
                   Do While CompletedJobs() = Before And Waited < 300
                       Threading.Thread.Sleep(100)
                       Waited += 1
                   Loop
                   Assert.Equal(Before + 1, CompletedJobs())
               End Sub)
    End Sub
End Class
