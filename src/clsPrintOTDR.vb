''' <summary>
''' Prints a trace report through a PrintDocument, taking everything from frmMain: the header
''' fields, the zg1 graph, the EventList rows and the first EndList row. BeginPrint restarts the
''' page count, loads the primary trace header and works out the page total. Each PrintPage call
''' then draws the header block, and on the first page only, the graph image and column titles. It
''' then draws as many event rows as fit, followed by the footer. Row progress, row height and
''' column width are kept in fields, so a later page resumes where the previous one stopped, and the
''' end row plus HasMorePages = False finish the job.
''' </summary>
Public Class clsPrintOTDR

    ''' <summary>
    ''' Index of the next EventList row to print; page 1 resets it to 0, and a page break stores the
    ''' row after the last one drawn so the next PrintPage call resumes there.
    ''' </summary>
    Private nRowPos As Short
    Private NewPage As Boolean
    Private nPageNo As Short
    ''' <summary>
    ''' Page total shown in the footer; only BeginPrint changes it, and only when there are more
    ''' than 20 event rows.
    ''' </summary>
    Private NumPages As Short = 1
    Private nTop As Short
    ''' <summary>
    ''' Row height for the header boxes and the event table, recomputed from the bold font by
    ''' DrawHeader at the start of every page.
    ''' </summary>
    Private BoxHeight As Short
    ''' <summary>
    ''' Width of each event table column; computed on page 1 only and reused by every later page.
    ''' </summary>
    Private EventWidth As Short
    Private EventImageList As ImageList
    Private PrintFont As Font = New Font("Microsoft Sans Serif", 12, FontStyle.Regular, GraphicsUnit.Point)

    Public WithEvents printdocument1 As New System.Drawing.Printing.PrintDocument

    ''' <summary>
    ''' Runs once per print job before the first page, so page numbering starts again at 1 each time
    ''' the document is printed.
    ''' </summary>
    Public Sub PrintDocument1_BeginPrint(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles printdocument1.BeginPrint
        nPageNo = 1
        NewPage = True
        frmMain.ReadHeader(frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 0))
        If frmMain.EventList.Items.Count > 20 Then
            ' The formula counts 19 rows on the first page and 36 on each later one; for example,
            ' 56 rows give 1 + Ceiling(37 / 36) = 1 + 2 = 3 pages.
            NumPages = 1 + Math.Ceiling((frmMain.EventList.Items.Count - 19) / 36)
        End If
    End Sub

    Private Sub PrintDocument1_PrintPage(ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles printdocument1.PrintPage
        nTop = e.MarginBounds.Top
        ' DrawHeader also sets BoxHeight and moves nTop below the header block, so it has to run
        ' before any table drawing.
        DrawHeader(e)

        If nPageNo = 1 Then
            ' The icon image list follows the primary trace's colour; an index outside 0 to 4
            ' leaves EventImageList unchanged.
            Select Case frmMain.PrimaryTraceIndex
                Case 0
                    EventImageList = frmMain.ImageListRed
                Case 1
                    EventImageList = frmMain.ImageListBlue
                Case 2
                    EventImageList = frmMain.ImageListGreen
                Case 3
                    EventImageList = frmMain.ImageListBrown
                Case 4
                    EventImageList = frmMain.ImageListPurple
            End Select

            Dim nWidth, nHeight As Short
            nWidth = frmMain.zg1.Width
            nHeight = frmMain.zg1.Height
            ' The graph is scaled to the full margin width at a fixed 470:870 ratio; for example,
            ' a width of 650 gives an image about 351 units tall.
            Dim ImageAspect As Single = 470 / 870
            Dim ImageWidth As Short = e.MarginBounds.Right - e.MarginBounds.Left
            Dim ImageHeight As Single = ImageAspect * ImageWidth
            ' Splits the width evenly between the columns; for example, 650 across 6 columns
            ' stores 108 in the Short field.
            EventWidth = ImageWidth / frmMain.EventList.Columns.Count
            frmMain.zg1.GraphPane.Legend.IsVisible = True
            frmMain.zg1.Width = 867
            frmMain.zg1.Height = 470
            ' Order matters: resize and show the legend, take the image, then restore the
            ' on-screen graph. The image is taken directly, as Mono's clipboard gives no image back.
            Dim GraphImage As System.Drawing.Image = frmMain.zg1.GetImage()
            frmMain.zg1.GraphPane.Legend.IsVisible = False
            frmMain.zg1.Width = nWidth
            frmMain.zg1.Height = nHeight

            e.Graphics.DrawImage(GraphImage, e.MarginBounds.Left, nTop, ImageWidth, ImageHeight)
            GraphImage.Dispose()
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left, nTop, ImageWidth, ImageHeight)
            ' Leaves one row's height of space between the graph and the column titles.
            nTop += (ImageHeight + BoxHeight)

            For i As Short = 0 To frmMain.EventList.Columns.Count - 1
                e.Graphics.DrawString(frmMain.EventList.Columns(i).Text, PrintFont, Brushes.Black, e.MarginBounds.Left + (EventWidth * i), nTop)
                e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (EventWidth * i), nTop, EventWidth, BoxHeight)
            Next

            nTop += BoxHeight
            nRowPos = 0
        End If

        For i As Short = nRowPos To frmMain.EventList.Items.Count - 1
            Dim row As ListViewItem = frmMain.EventList.Items(i)
            ' The row's ImageIndex is used to look up its icon in the chosen list, and the text is
            ' shifted 28 units right to clear the icon.
            e.Graphics.DrawImage(EventImageList.Images(row.ImageIndex), e.MarginBounds.Left + 3, nTop)
            e.Graphics.DrawString(row.Text, PrintFont, Brushes.Black, e.MarginBounds.Left + 28, nTop)
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left, nTop, EventWidth, BoxHeight)

            ' Column 0 is the item text drawn above, so sub-items start at 1.
            For j As Short = 1 To frmMain.EventList.Columns.Count - 1
                e.Graphics.DrawString(row.SubItems(j).Text, PrintFont, Brushes.Black, e.MarginBounds.Left + (EventWidth * j), nTop)
                e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (EventWidth * j), nTop, EventWidth, BoxHeight)
            Next

            nTop += BoxHeight
            ' Breaks when another row would cross the bottom margin, so the row just drawn is the
            ' last one on this page.
            If nTop + BoxHeight > e.MarginBounds.Bottom Then
                DrawFooter(e)
                nRowPos = i + 1
                NewPage = True
                nPageNo += 1
                e.HasMorePages = True
                Return
            End If
        Next

        ' Reads the first EndList item, so the list must hold at least one; this row closes the
        ' table without an icon, on whichever page the event rows end.
        Dim endrow As ListViewItem = frmMain.EndList.Items(0)
        e.Graphics.DrawString(endrow.Text, PrintFont, Brushes.Black, e.MarginBounds.Left + 28, nTop)
        e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left, nTop, EventWidth, BoxHeight)

        For j As Short = 1 To frmMain.EventList.Columns.Count - 1
            e.Graphics.DrawString(endrow.SubItems(j).Text, PrintFont, Brushes.Black, e.MarginBounds.Left + (EventWidth * j), nTop)
            e.Graphics.DrawRectangle(Pens.Black, e.MarginBounds.Left + (EventWidth * j), nTop, EventWidth, BoxHeight)
        Next

        nTop += BoxHeight

        DrawFooter(e)
        e.HasMorePages = False
    End Sub

    Private Sub DrawHeader(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim ColPos, RowPos, BoxWidth, i As Short
        Dim MyStr(11) As String
        MyStr(0) = "Company Name: " & frmMain.Header(1)
        MyStr(1) = "Customer: " & frmMain.Header(3)
        MyStr(2) = "Test Date: " & frmMain.Header(2)
        MyStr(3) = "Operator: " & frmMain.Header(6)
        MyStr(4) = "Model Number: " & frmMain.Header(5)
        MyStr(5) = "Fiber Type: " & frmMain.Header(9)
        MyStr(6) = "Serial Number: " & frmMain.Header(4)
        MyStr(7) = "Cable Type: " & frmMain.Header(10)
        MyStr(8) = "Cable ID: " & frmMain.Header(7)
        MyStr(9) = "Location From: " & frmMain.Header(11)
        MyStr(10) = "Fiber ID: " & frmMain.Header(8)
        MyStr(11) = "Location To: " & frmMain.Header(12)

        'Now draw the header box
        ColPos = e.MarginBounds.Left
        BoxWidth = (e.MarginBounds.Right - e.MarginBounds.Left) / 2

        ' Height of one bold line wrapped to the margin width, plus 4 units of padding.
        BoxHeight = e.Graphics.MeasureString(MyStr(0), New Font(PrintFont, FontStyle.Bold), e.MarginBounds.Width).Height + 4
        ' The job line sits one row above the top margin, and the boxes then start one row below
        ' it.
        RowPos = e.MarginBounds.Top - BoxHeight

        e.Graphics.DrawString("Job Number/Description: " & frmMain.Header(0), New Font(PrintFont, FontStyle.Bold), Brushes.Black, ColPos, RowPos)
        RowPos = RowPos + BoxHeight * 2
        For i = 0 To 1
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, RowPos, e.MarginBounds.Right - e.MarginBounds.Left, BoxHeight))
            e.Graphics.DrawString(MyStr(i), New Font(PrintFont, FontStyle.Bold), Brushes.Black, ColPos, RowPos)
            RowPos = RowPos + BoxHeight
        Next

        ' Five rows of paired half-width boxes: items 2 and 3, 4 and 5, and so on up to 10 and 11.
        For i = 2 To 10 Step 2
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, RowPos, BoxWidth, BoxHeight))
            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left + BoxWidth, RowPos, BoxWidth, BoxHeight))

            e.Graphics.DrawString(MyStr(i), New Font(PrintFont, FontStyle.Bold), Brushes.Black, ColPos, RowPos)
            ColPos += BoxWidth
            e.Graphics.DrawString(MyStr(i + 1), New Font(PrintFont, FontStyle.Bold), Brushes.Black, ColPos, RowPos)
            ColPos = e.MarginBounds.Left
            RowPos += BoxHeight
        Next

        Dim NoteBoxHeight As Short
        If frmMain.Header(13) <> "" Then
            NoteBoxHeight = BoxHeight
            ' Notes are split at fixed character counts: the first 58 characters here, and
            ' characters 59 to 122 on a second line, which doubles the box height; anything beyond
            ' that is not printed.
            e.Graphics.DrawString("Notes:  " & Left(frmMain.Header(13), 58), New Font(PrintFont, FontStyle.Bold), Brushes.Black, ColPos, RowPos)
            If Len(frmMain.Header(13)) > 58 Then
                e.Graphics.DrawString(Mid(frmMain.Header(13), 59, 64), New Font(PrintFont, FontStyle.Bold), Brushes.Black, ColPos, RowPos + BoxHeight)
                NoteBoxHeight = NoteBoxHeight * 2
            End If

            e.Graphics.DrawRectangle(Pens.Black, New Rectangle(e.MarginBounds.Left, RowPos, e.MarginBounds.Right - e.MarginBounds.Left, NoteBoxHeight))
            RowPos += NoteBoxHeight
        End If

        ' Leaves 23 units of space under the header before the graph or table.
        nTop = RowPos + 23
    End Sub

    Private Sub DrawFooter(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim PageStr, DateStr As String

        PageStr = nPageNo.ToString & " of " & NumPages.ToString
        DateStr = ""

        ' The page number is right-aligned by subtracting its measured width from the margin
        ' width; both footer strings sit 14 units below the bottom margin.
        e.Graphics.DrawString(PageStr, PrintFont, Brushes.Black, e.MarginBounds.Left + (e.MarginBounds.Width - e.Graphics.MeasureString(PageStr, PrintFont, e.MarginBounds.Width).Width), e.MarginBounds.Top + e.MarginBounds.Height + 14)
        e.Graphics.DrawString("Printed: " & Date.Today, PrintFont, Brushes.Black, e.MarginBounds.Left, e.MarginBounds.Top + e.MarginBounds.Height + 14)
    End Sub

End Class
