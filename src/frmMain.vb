' Declares the main window's chart, lists, toolbars, dialogs, serial port and background worker,
' along with the state shared across the form's methods: cursor positions, trace and header text
' arrays, event bookkeeping, loss settings and the ZedGraph objects drawn on the chart. Field
' initializers run in declaration order when the form is constructed, before the constructor body
' calls InitializeComponent. Several of them read My.Settings only at that moment, so later
' changes to those settings do not reach the fields.
Imports System
Imports System.Drawing
Imports System.Collections
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports ZedGraph
Imports System.Security.Permissions
Imports System.IO
Imports System.Threading
Imports System.Collections.Generic
Imports System.Math


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed components are released only on an explicit Dispose (disposing True) and only if
        ' the container was ever created; on the finalizer path they are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on both paths, so the form's own window resources are released even
        ' when the component container is Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' The cursor lines, their labels and the caption text objects declared below are drawn in this
    ''' chart's coordinate systems.
    ''' </summary>
    Friend WithEvents zg1 As ZedGraph.ZedGraphControl
    Friend WithEvents EventList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader5 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader6 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader7 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader8 As System.Windows.Forms.ColumnHeader
    Friend WithEvents TraceList As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageListBlue As System.Windows.Forms.ImageList
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents TraceImageList As System.Windows.Forms.ImageList
    Friend WithEvents BackgroundWorkerRS232 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents OpenToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveTraceToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents PrintToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbPreview As System.Windows.Forms.ToolStripButton
    Friend WithEvents toolStripSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbIOR As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents IORbox As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents tsbLossMode As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents btnLoss2pt As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnLossdBKm As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnLossSplice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsbEventSensitivity As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents sensHigh As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sensMed As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents sensLow As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsbRS232 As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnBringCursorsToScreen As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbChangeCursor As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsbHeader As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents HelpToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ContextListView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OpenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RemoveTraceFromListContextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeleteTraceContextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RemoveEventContextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AddEventContextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ModifyEventContextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MarkAsEndContextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ChangeDefaultDirectoryToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowHeaderContextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MassRenameTraceContextMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator

#Region "Variable Declarations"

    Dim zoom As Short = 1
    Dim ZoomFactor As Single = 1

    ''' <summary>
    ''' Company is read once here, and HelpFile below is built from it.
    ''' </summary>
    Dim Company As String = My.Settings.Company
    ''' <summary>
    ''' The path is rooted at the process's working directory at construction, not at the
    ''' executable's folder, so starting the program from another directory changes where the help
    ''' file is looked for.
    ''' </summary>
    Dim HelpFile As String = My.Computer.FileSystem.CurrentDirectory & "\" & Company & "MiniOTDR_Help.chm"


    ''' <summary>
    ''' Starts as Nothing and must be assigned before it is written to.
    ''' </summary>
    Public TraceListDumpFile As StreamWriter

    Public TraceListFileName As String
    Public TraceListDirectory As String
    Dim DefaultTraceList As String

    Public PrimaryTraceIndex As Short = 0

    ''' <summary>
    ''' VB array bounds are upper indices, so this holds 5 rows by 9 columns (0–4, 0–8).
    ''' </summary>
    Public TraceInfo(4, 8) As String
    ''' <summary>
    ''' Upper bound 13 gives 14 entries, indices 0–13.
    ''' </summary>
    Public Header(13) As String

    Dim AActive As Boolean

    Dim Aindex As Short = 440
    Dim Bindex As Short = 560

    ''' <summary>
    ''' Copies the value Aindex has at construction (440); it does not track later changes to
    ''' Aindex. Aindex must stay declared above this line, because initializers run in order.
    ''' </summary>
    Dim Activeindex As Short = Aindex

    ''' <summary>
    ''' An untyped ArrayList, so items come back as Object and need a cast on use.
    ''' </summary>
    Dim EventIndex As New ArrayList
    Dim EndEvent As Short

    Dim EventSensitivity As String = "High"
    Dim DeletingEvents As Boolean = False
    Dim ModifyingEvent As Boolean = False

    Dim ChangingTraceName As Boolean = False

    Public RS232Cancelled As Boolean = False


    ''' <summary>
    ''' Read once at construction, like Company.
    ''' </summary>
    Dim ComPort As String = My.Settings.ComPort

    Dim SingleSuffix As String = Nothing
    Dim DumpSuffix As String = Nothing


    'Loss Settings
    Dim SpliceZone As Short
    ''' <summary>
    ''' Until assigned, these loss settings keep their default of zero, and so does dBKmThreshold.
    ''' </summary>
    Dim SpliceDeadZone As Short
    Dim SpliceSlopeAdjust As Single

    Public DistanceFactor As Single = 1.0!

    ''' <summary>
    ''' Read once at construction; DistanceFactor is initialized to 1 independently and is not
    ''' derived from this value here. The leading space is put back, as a settings file read
    ''' back under Mono loses it.
    ''' </summary>
    Public Unit As String = " " & Trim(My.Settings.DistanceUnit)

    Dim LossMode As Short = 1
    Dim dBKmThreshold As Short


    'graph scale factor
    Dim ScaleFactor As Single

#End Region

#Region "Drawing Objects"

    ''' <summary>
    ''' Both cursors are vertical lines from y 0 to 24, cursor A in red and cursor B in blue.
    ''' </summary>
    Dim CursorA As New LineObj(Color.Red, 0.44, 0.0, 0.44, 24.0)
    Dim CursorB As New LineObj(Color.Blue, 0.56, 0.0, 0.56, 24.0)

    ''' <summary>
    ''' Both labels start at the axis origin in axis scale coordinates and stay there until they are
    ''' moved.
    ''' </summary>
    Dim CursorAlbl As New TextObj("A", 0, 0, CoordType.AxisXYScale, AlignH.Left, AlignV.Bottom)
    Dim CursorBlbl As New TextObj("B", 0, 0, CoordType.AxisXYScale, AlignH.Left, AlignV.Bottom)


    ''' <summary>
    ''' In ChartFraction coordinates (0,0) is the top-left of the plot area. A y of -0.06 with
    ''' bottom alignment therefore puts these four captions just above the plot, spread left to
    ''' right by their x fractions.
    ''' </summary>
    Dim PosTxt As New TextObj("PosTxt", -0.03!, -0.06!, CoordType.ChartFraction, AlignH.Left, AlignV.Bottom)
    Dim LossDistanceTxt As New TextObj("lossdistancetxt", 0.31!, -0.06!, CoordType.ChartFraction, AlignH.Left, AlignV.Bottom)
    Dim IORWaveTxt As New TextObj("iorpw", 0.6!, -0.06!, CoordType.ChartFraction, AlignH.Left, AlignV.Bottom)
    Dim RangePWTxt As New TextObj("Wave", 0.79!, -0.06!, CoordType.ChartFraction, AlignH.Left, AlignV.Bottom)

#End Region

    ''' <summary>
    ''' By the time InitializeComponent runs, the settings-based fields and drawing objects above
    ''' already exist, but the designer controls are still Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
