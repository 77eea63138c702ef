#Region "Imports"
Imports System.ComponentModel
Imports System.IO
Imports System.IO.Ports
Imports System.Drawing.Printing
Imports ZedGraph

#End Region

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.zg1 = New ZedGraph.ZedGraphControl
        Me.ContextListView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MakePrimaryTraceContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ShowHeaderContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator
        Me.LoadTraceFromFileContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadTraceFromInstrumentContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator11 = New System.Windows.Forms.ToolStripSeparator
        Me.RenameTraceContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MassRenameTraceContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator
        Me.CopyToListContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveTraceFromListContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DeleteTraceContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RemoveEventContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AddEventContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ModifyEventContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MarkAsEndContextMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EventList = New System.Windows.Forms.ListView
        Me.ColumnHeader5 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader6 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader7 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader8 = New System.Windows.Forms.ColumnHeader
        Me.ImageListBlue = New System.Windows.Forms.ImageList(Me.components)
        Me.TraceList = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.TraceImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ScrollTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.BackgroundWorkerRS232 = New System.ComponentModel.BackgroundWorker
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.OpenToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.SaveTraceToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.PrintToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.tsbPreview = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator = New System.Windows.Forms.ToolStripSeparator
        Me.tsbRS232 = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbHeader = New System.Windows.Forms.ToolStripButton
        Me.tsbIOR = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.IORbox = New System.Windows.Forms.ToolStripTextBox
        Me.tsbLossMode = New System.Windows.Forms.ToolStripSplitButton
        Me.btnLoss2pt = New System.Windows.Forms.ToolStripMenuItem
        Me.btnLossdBKm = New System.Windows.Forms.ToolStripMenuItem
        Me.btnLossSplice = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbEventSensitivity = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem
        Me.sensHigh = New System.Windows.Forms.ToolStripMenuItem
        Me.sensMed = New System.Windows.Forms.ToolStripMenuItem
        Me.sensLow = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbOffset = New System.Windows.Forms.ToolStripSplitButton
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripMenuItem
        Me.txtTraceOffset = New System.Windows.Forms.ToolStripTextBox
        Me.tsbUnit = New System.Windows.Forms.ToolStripSplitButton
        Me.btnKm = New System.Windows.Forms.ToolStripMenuItem
        Me.btnKf = New System.Windows.Forms.ToolStripMenuItem
        Me.tsbZoom = New System.Windows.Forms.ToolStripDropDownButton
        Me.btn1x = New System.Windows.Forms.ToolStripMenuItem
        Me.btn2x = New System.Windows.Forms.ToolStripMenuItem
        Me.btn4x = New System.Windows.Forms.ToolStripMenuItem
        Me.btn8x = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.tsbChangeCursor = New System.Windows.Forms.ToolStripButton
        Me.btnBringCursorsToScreen = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator
        Me.HelpToolStripButton = New System.Windows.Forms.ToolStripButton
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.SaveTraceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SaveTraceAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator
        Me.SaveListAsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.PrintToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintPreviewToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.LoadTraceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SerialPortNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.cmbComPort = New System.Windows.Forms.ToolStripComboBox
        Me.ChangeDefaultDirectoryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ContentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog
        Me.ImageListRed = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListGreen = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListBrown = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListPurple = New System.Windows.Forms.ImageList(Me.components)
        Me.EndList = New System.Windows.Forms.ListView
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader9 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader10 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader11 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader12 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader13 = New System.Windows.Forms.ColumnHeader
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.ContextListView.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'zg1
        '
        Me.zg1.Location = New System.Drawing.Point(196, 74)
        Me.zg1.Margin = New System.Windows.Forms.Padding(4)
        Me.zg1.Name = "zg1"
        Me.zg1.PanButtons = System.Windows.Forms.MouseButtons.None
        Me.zg1.PanButtons2 = System.Windows.Forms.MouseButtons.None
        Me.zg1.ScrollGrace = 0
        Me.zg1.ScrollMaxX = 0
        Me.zg1.ScrollMaxY = 0
        Me.zg1.ScrollMaxY2 = 0
        Me.zg1.ScrollMinX = 0
        Me.zg1.ScrollMinY = 0
        Me.zg1.ScrollMinY2 = 0
        Me.zg1.Size = New System.Drawing.Size(754, 421)
        Me.zg1.TabIndex = 44
        Me.zg1.ZoomButtons = System.Windows.Forms.MouseButtons.None
        '
        'ContextListView
        '
        Me.ContextListView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MakePrimaryTraceContextMenuItem, Me.ShowHeaderContextMenuItem, Me.ToolStripSeparator10, Me.LoadTraceFromFileContextMenuItem, Me.LoadTraceFromInstrumentContextMenuItem, Me.ToolStripSeparator11, Me.RenameTraceContextMenuItem, Me.MassRenameTraceContextMenuItem, Me.ToolStripSeparator7, Me.CopyToListContextMenuItem, Me.RemoveTraceFromListContextMenuItem, Me.DeleteTraceContextMenuItem, Me.RemoveEventContextMenuItem, Me.AddEventContextMenuItem, Me.ModifyEventContextMenuItem, Me.MarkAsEndContextMenuItem})
        Me.ContextListView.Name = "ContextListView"
        Me.ContextListView.Size = New System.Drawing.Size(242, 308)
        '
        'MakePrimaryTraceContextMenuItem
        '
        Me.MakePrimaryTraceContextMenuItem.Name = "MakePrimaryTraceContextMenuItem"
        Me.MakePrimaryTraceContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.MakePrimaryTraceContextMenuItem.Text = "Make Primary Trace"
        '
        'ShowHeaderContextMenuItem
        '
        Me.ShowHeaderContextMenuItem.Name = "ShowHeaderContextMenuItem"
        Me.ShowHeaderContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.ShowHeaderContextMenuItem.Text = "Show Trace Header"
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        Me.ToolStripSeparator10.Size = New System.Drawing.Size(238, 6)
        '
        'LoadTraceFromFileContextMenuItem
        '
        Me.LoadTraceFromFileContextMenuItem.Name = "LoadTraceFromFileContextMenuItem"
        Me.LoadTraceFromFileContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.LoadTraceFromFileContextMenuItem.Text = "Load Trace From File"
        '
        'LoadTraceFromInstrumentContextMenuItem
        '
        Me.LoadTraceFromInstrumentContextMenuItem.Name = "LoadTraceFromInstrumentContextMenuItem"
        Me.LoadTraceFromInstrumentContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.LoadTraceFromInstrumentContextMenuItem.Text = "Load Trace From Instrument"
        '
        'ToolStripSeparator11
        '
        Me.ToolStripSeparator11.Name = "ToolStripSeparator11"
        Me.ToolStripSeparator11.Size = New System.Drawing.Size(238, 6)
        '
        'RenameTraceContextMenuItem
        '
        Me.RenameTraceContextMenuItem.Name = "RenameTraceContextMenuItem"
        Me.RenameTraceContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.RenameTraceContextMenuItem.Text = "Rename Trace"
        '
        'MassRenameTraceContextMenuItem
        '
        Me.MassRenameTraceContextMenuItem.Name = "MassRenameTraceContextMenuItem"
        Me.MassRenameTraceContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.MassRenameTraceContextMenuItem.Text = "Mass Rename Trace"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        Me.ToolStripSeparator7.Size = New System.Drawing.Size(238, 6)
        '
        'CopyToListContextMenuItem
        '
        Me.CopyToListContextMenuItem.Name = "CopyToListContextMenuItem"
        Me.CopyToListContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.CopyToListContextMenuItem.Text = "Copy Trace(s) To New Trace List"
        '
        'RemoveTraceFromListContextMenuItem
        '
        Me.RemoveTraceFromListContextMenuItem.Name = "RemoveTraceFromListContextMenuItem"
        Me.RemoveTraceFromListContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.RemoveTraceFromListContextMenuItem.Text = "Remove Trace From List"
        '
        'DeleteTraceContextMenuItem
        '
        Me.DeleteTraceContextMenuItem.Name = "DeleteTraceContextMenuItem"
        Me.DeleteTraceContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.DeleteTraceContextMenuItem.Text = "Delete Trace File(s)"
        '
        'RemoveEventContextMenuItem
        '
        Me.RemoveEventContextMenuItem.Name = "RemoveEventContextMenuItem"
        Me.RemoveEventContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.RemoveEventContextMenuItem.Text = "Remove Event"
        '
        'AddEventContextMenuItem
        '
        Me.AddEventContextMenuItem.Name = "AddEventContextMenuItem"
        Me.AddEventContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.AddEventContextMenuItem.Text = "Add Event"
        '
        'ModifyEventContextMenuItem
        '
        Me.ModifyEventContextMenuItem.Name = "ModifyEventContextMenuItem"
        Me.ModifyEventContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.ModifyEventContextMenuItem.Text = "Modify Event"
        '
        'MarkAsEndContextMenuItem
        '
        Me.MarkAsEndContextMenuItem.Name = "MarkAsEndContextMenuItem"
        Me.MarkAsEndContextMenuItem.Size = New System.Drawing.Size(241, 22)
        Me.MarkAsEndContextMenuItem.Text = "Mark As End "
        '
        'EventList
        '
        Me.EventList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader5, Me.ColumnHeader6, Me.ColumnHeader3, Me.ColumnHeader4, Me.ColumnHeader7, Me.ColumnHeader8})
        Me.EventList.ContextMenuStrip = Me.ContextListView
        Me.EventList.HideSelection = False
        Me.EventList.Location = New System.Drawing.Point(195, 502)
        Me.EventList.MultiSelect = False
        Me.EventList.Name = "EventList"
        Me.EventList.Size = New System.Drawing.Size(756, 122)
        Me.EventList.SmallImageList = Me.ImageListBlue
        Me.EventList.TabIndex = 45
        Me.EventList.UseCompatibleStateImageBehavior = False
        Me.EventList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader5
        '
        Me.ColumnHeader5.Text = "Event #"
        '
        'ColumnHeader6
        '
        Me.ColumnHeader6.Text = "Distance"
        Me.ColumnHeader6.Width = 102
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Splice Loss"
        Me.ColumnHeader3.Width = 98
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "2 Point Loss"
        Me.ColumnHeader4.Width = 96
        '
        'ColumnHeader7
        '
        Me.ColumnHeader7.Text = "dB/Km Loss"
        Me.ColumnHeader7.Width = 109
        '
        'ColumnHeader8
        '
        Me.ColumnHeader8.Text = "Event Type"
        Me.ColumnHeader8.Width = 105
        '
        'ImageListBlue
        '
        Me.ImageListBlue.ImageStream = CType(resources.GetObject("ImageListBlue.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBlue.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBlue.Images.SetKeyName(0, "RefEventBlue.bmp")
        Me.ImageListBlue.Images.SetKeyName(1, "NonRefEventBlue.bmp")
        Me.ImageListBlue.Images.SetKeyName(2, "GainEventBlue.bmp")
        '
        'TraceList
        '
        Me.TraceList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.TraceList.ContextMenuStrip = Me.ContextListView
        Me.TraceList.HideSelection = False
        Me.TraceList.LabelEdit = True
        Me.TraceList.Location = New System.Drawing.Point(14, 74)
        Me.TraceList.Name = "TraceList"
        Me.TraceList.Size = New System.Drawing.Size(175, 563)
        Me.TraceList.SmallImageList = Me.TraceImageList
        Me.TraceList.TabIndex = 43
        Me.TraceList.UseCompatibleStateImageBehavior = False
        Me.TraceList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Trace List"
        Me.ColumnHeader1.Width = 172
        '
        'TraceImageList
        '
        Me.TraceImageList.ImageStream = CType(resources.GetObject("TraceImageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.TraceImageList.TransparentColor = System.Drawing.Color.Transparent
        Me.TraceImageList.Images.SetKeyName(0, "Trace1.bmp")
        Me.TraceImageList.Images.SetKeyName(1, "Trace2.bmp")
        Me.TraceImageList.Images.SetKeyName(2, "Trace3.bmp")
        Me.TraceImageList.Images.SetKeyName(3, "Trace4.bmp")
        Me.TraceImageList.Images.SetKeyName(4, "Trace5.bmp")
        Me.TraceImageList.Images.SetKeyName(5, "Trace1P.bmp")
        Me.TraceImageList.Images.SetKeyName(6, "Trace2P.bmp")
        Me.TraceImageList.Images.SetKeyName(7, "Trace3P.bmp")
        Me.TraceImageList.Images.SetKeyName(8, "Trace4P.bmp")
        Me.TraceImageList.Images.SetKeyName(9, "Trace5P.bmp")
        '
        'ScrollTimer
        '
        Me.ScrollTimer.Interval = 120
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 57600
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreviewDialog1.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'BackgroundWorkerRS232
        '
        Me.BackgroundWorkerRS232.WorkerSupportsCancellation = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripButton, Me.SaveTraceToolStripButton, Me.PrintToolStripButton, Me.tsbPreview, Me.toolStripSeparator, Me.tsbRS232, Me.ToolStripSeparator1, Me.tsbHeader, Me.tsbIOR, Me.tsbLossMode, Me.tsbEventSensitivity, Me.tsbOffset, Me.tsbUnit, Me.tsbZoom, Me.ToolStripSeparator2, Me.tsbChangeCursor, Me.btnBringCursorsToScreen, Me.ToolStripSeparator9, Me.HelpToolStripButton})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 24)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(963, 25)
        Me.ToolStrip1.TabIndex = 47
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'OpenToolStripButton
        '
        Me.OpenToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.OpenToolStripButton.Image = CType(resources.GetObject("OpenToolStripButton.Image"), System.Drawing.Image)
        Me.OpenToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripButton.Name = "OpenToolStripButton"
        Me.OpenToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.OpenToolStripButton.Text = "&Open"
        '
        'SaveTraceToolStripButton
        '
        Me.SaveTraceToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SaveTraceToolStripButton.Image = CType(resources.GetObject("SaveTraceToolStripButton.Image"), System.Drawing.Image)
        Me.SaveTraceToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveTraceToolStripButton.Name = "SaveTraceToolStripButton"
        Me.SaveTraceToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.SaveTraceToolStripButton.Text = "&Save"
        Me.SaveTraceToolStripButton.ToolTipText = "Save Primary Trace"
        '
        'PrintToolStripButton
        '
        Me.PrintToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.PrintToolStripButton.Image = CType(resources.GetObject("PrintToolStripButton.Image"), System.Drawing.Image)
        Me.PrintToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintToolStripButton.Name = "PrintToolStripButton"
        Me.PrintToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.PrintToolStripButton.Text = "&Print"
        '
        'tsbPreview
        '
        Me.tsbPreview.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbPreview.Image = CType(resources.GetObject("tsbPreview.Image"), System.Drawing.Image)
        Me.tsbPreview.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbPreview.Name = "tsbPreview"
        Me.tsbPreview.Size = New System.Drawing.Size(23, 22)
        Me.tsbPreview.Text = "Print Preview"
        '
        'toolStripSeparator
        '
        Me.toolStripSeparator.Name = "toolStripSeparator"
        Me.toolStripSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'tsbRS232
        '
        Me.tsbRS232.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbRS232.Image = My.Resources.Resources.RS232Btn
        Me.tsbRS232.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRS232.Name = "tsbRS232"
        Me.tsbRS232.Size = New System.Drawing.Size(23, 22)
        Me.tsbRS232.Text = "Load Trace From Instrument"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'tsbHeader
        '
        Me.tsbHeader.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.tsbHeader.Image = CType(resources.GetObject("tsbHeader.Image"), System.Drawing.Image)
        Me.tsbHeader.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbHeader.Name = "tsbHeader"
        Me.tsbHeader.Size = New System.Drawing.Size(23, 22)
        Me.tsbHeader.Text = "ToolStripButton1"
        Me.tsbHeader.ToolTipText = "Show Primary Trace Header Information"
        '
        'tsbIOR
        '
        Me.tsbIOR.AutoToolTip = False
        Me.tsbIOR.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbIOR.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.IORbox})
        Me.tsbIOR.Image = CType(resources.GetObject("tsbIOR.Image"), System.Drawing.Image)
        Me.tsbIOR.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbIOR.Name = "tsbIOR"
        Me.tsbIOR.Size = New System.Drawing.Size(39, 22)
        Me.tsbIOR.Text = "IOR"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(232, 22)
        Me.ToolStripMenuItem1.Text = "Enter New Index of Refraction"
        '
        'IORbox
        '
        Me.IORbox.Name = "IORbox"
        Me.IORbox.Size = New System.Drawing.Size(100, 21)
        '
        'tsbLossMode
        '
        Me.tsbLossMode.AutoToolTip = False
        Me.tsbLossMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbLossMode.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnLoss2pt, Me.btnLossdBKm, Me.btnLossSplice})
        Me.tsbLossMode.Image = CType(resources.GetObject("tsbLossMode.Image"), System.Drawing.Image)
        Me.tsbLossMode.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbLossMode.Name = "tsbLossMode"
        Me.tsbLossMode.Size = New System.Drawing.Size(73, 22)
        Me.tsbLossMode.Text = "Loss Mode"
        '
        'btnLoss2pt
        '
        Me.btnLoss2pt.Name = "btnLoss2pt"
        Me.btnLoss2pt.Size = New System.Drawing.Size(136, 22)
        Me.btnLoss2pt.Text = "2 Point"
        '
        'btnLossdBKm
        '
        Me.btnLossdBKm.Name = "btnLossdBKm"
        Me.btnLossdBKm.Size = New System.Drawing.Size(136, 22)
        Me.btnLossdBKm.Text = "dB/Km"
        '
        'btnLossSplice
        '
        Me.btnLossSplice.Name = "btnLossSplice"
        Me.btnLossSplice.Size = New System.Drawing.Size(136, 22)
        Me.btnLossSplice.Text = "Splice Loss"
        '
        'tsbEventSensitivity
        '
        Me.tsbEventSensitivity.AutoToolTip = False
        Me.tsbEventSensitivity.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbEventSensitivity.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem2, Me.sensHigh, Me.sensMed, Me.sensLow})
        Me.tsbEventSensitivity.Image = CType(resources.GetObject("tsbEventSensitivity.Image"), System.Drawing.Image)
        Me.tsbEventSensitivity.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbEventSensitivity.Name = "tsbEventSensitivity"
        Me.tsbEventSensitivity.Size = New System.Drawing.Size(103, 22)
        Me.tsbEventSensitivity.Text = "Event Sensitivity"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(254, 22)
        Me.ToolStripMenuItem2.Text = "Select Threshold for Event Analysis"
        '
        'sensHigh
        '
        Me.sensHigh.Name = "sensHigh"
        Me.sensHigh.Size = New System.Drawing.Size(254, 22)
        Me.sensHigh.Text = "High       > 0.1 dB"
        '
        'sensMed
        '
        Me.sensMed.Name = "sensMed"
        Me.sensMed.Size = New System.Drawing.Size(254, 22)
        Me.sensMed.Text = "Medium  > 0.2 dB"
        '
        'sensLow
        '
        Me.sensLow.Name = "sensLow"
        Me.sensLow.Size = New System.Drawing.Size(254, 22)
        Me.sensLow.Text = "Low       > 0.5 dB"
        '
        'tsbOffset
        '
        Me.tsbOffset.AutoToolTip = False
        Me.tsbOffset.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbOffset.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem4, Me.txtTraceOffset})
        Me.tsbOffset.Image = CType(resources.GetObject("tsbOffset.Image"), System.Drawing.Image)
        Me.tsbOffset.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbOffset.Name = "tsbOffset"
        Me.tsbOffset.Size = New System.Drawing.Size(69, 22)
        Me.tsbOffset.Text = "dB Offset"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(280, 22)
        Me.ToolStripMenuItem4.Text = "Enter dB Offset Applied to Primary Trace"
        '
        'txtTraceOffset
        '
        Me.txtTraceOffset.Name = "txtTraceOffset"
        Me.txtTraceOffset.Size = New System.Drawing.Size(100, 21)
        '
        'tsbUnit
        '
        Me.tsbUnit.AutoToolTip = False
        Me.tsbUnit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbUnit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnKm, Me.btnKf})
        Me.tsbUnit.Image = CType(resources.GetObject("tsbUnit.Image"), System.Drawing.Image)
        Me.tsbUnit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbUnit.Name = "tsbUnit"
        Me.tsbUnit.Size = New System.Drawing.Size(42, 22)
        Me.tsbUnit.Text = "Unit"
        '
        'btnKm
        '
        Me.btnKm.Name = "btnKm"
        Me.btnKm.Size = New System.Drawing.Size(99, 22)
        Me.btnKm.Text = "Km"
        '
        'btnKf
        '
        Me.btnKf.Name = "btnKf"
        Me.btnKf.Size = New System.Drawing.Size(99, 22)
        Me.btnKf.Text = "Kf"
        '
        'tsbZoom
        '
        Me.tsbZoom.AutoToolTip = False
        Me.tsbZoom.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btn1x, Me.btn2x, Me.btn4x, Me.btn8x})
        Me.tsbZoom.Image = CType(resources.GetObject("tsbZoom.Image"), System.Drawing.Image)
        Me.tsbZoom.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbZoom.Name = "tsbZoom"
        Me.tsbZoom.Size = New System.Drawing.Size(46, 22)
        Me.tsbZoom.Text = "Zoom"
        '
        'btn1x
        '
        Me.btn1x.Name = "btn1x"
        Me.btn1x.Size = New System.Drawing.Size(97, 22)
        Me.btn1x.Text = "1X"
        '
        'btn2x
        '
        Me.btn2x.Name = "btn2x"
        Me.btn2x.Size = New System.Drawing.Size(97, 22)
        Me.btn2x.Text = "2X"
        '
        'btn4x
        '
        Me.btn4x.Name = "btn4x"
        Me.btn4x.Size = New System.Drawing.Size(97, 22)
        Me.btn4x.Text = "4X"
        '
        'btn8x
        '
        Me.btn8x.Name = "btn8x"
        Me.btn8x.Size = New System.Drawing.Size(97, 22)
        Me.btn8x.Text = "8X"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'tsbChangeCursor
        '
        Me.tsbChangeCursor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.tsbChangeCursor.Image = My.Resources.Resources.SwitchCursorBtn
        Me.tsbChangeCursor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbChangeCursor.Name = "tsbChangeCursor"
        Me.tsbChangeCursor.Size = New System.Drawing.Size(40, 22)
        Me.tsbChangeCursor.Text = "A<>B"
        Me.tsbChangeCursor.ToolTipText = "Change Active Cursor"
        '
        'btnBringCursorsToScreen
        '
        Me.btnBringCursorsToScreen.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnBringCursorsToScreen.Font = New System.Drawing.Font("Tahoma", 7.0!)
        Me.btnBringCursorsToScreen.Image = CType(resources.GetObject("btnBringCursorsToScreen.Image"), System.Drawing.Image)
        Me.btnBringCursorsToScreen.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnBringCursorsToScreen.Name = "btnBringCursorsToScreen"
        Me.btnBringCursorsToScreen.Size = New System.Drawing.Size(93, 22)
        Me.btnBringCursorsToScreen.Text = "Cursors To Screen"
        Me.btnBringCursorsToScreen.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnBringCursorsToScreen.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.btnBringCursorsToScreen.ToolTipText = "Bring Cursors To Screen"
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        Me.ToolStripSeparator9.Size = New System.Drawing.Size(6, 25)
        '
        'HelpToolStripButton
        '
        Me.HelpToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpToolStripButton.Image = CType(resources.GetObject("HelpToolStripButton.Image"), System.Drawing.Image)
        Me.HelpToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpToolStripButton.Name = "HelpToolStripButton"
        Me.HelpToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.HelpToolStripButton.Text = "He&lp"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.ToolsToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(963, 24)
        Me.MenuStrip1.TabIndex = 48
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenToolStripMenuItem, Me.toolStripSeparator3, Me.SaveTraceToolStripMenuItem, Me.SaveTraceAsToolStripMenuItem, Me.ToolStripSeparator6, Me.SaveListAsToolStripMenuItem, Me.toolStripSeparator4, Me.PrintToolStripMenuItem, Me.PrintPreviewToolStripMenuItem, Me.toolStripSeparator5, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(35, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.Image = CType(resources.GetObject("OpenToolStripMenuItem.Image"), System.Drawing.Image)
        Me.OpenToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.OpenToolStripMenuItem.Text = "&Open"
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        Me.toolStripSeparator3.Size = New System.Drawing.Size(174, 6)
        '
        'SaveTraceToolStripMenuItem
        '
        Me.SaveTraceToolStripMenuItem.Image = CType(resources.GetObject("SaveTraceToolStripMenuItem.Image"), System.Drawing.Image)
        Me.SaveTraceToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SaveTraceToolStripMenuItem.Name = "SaveTraceToolStripMenuItem"
        Me.SaveTraceToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.SaveTraceToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.SaveTraceToolStripMenuItem.Text = "&Save Trace"
        '
        'SaveTraceAsToolStripMenuItem
        '
        Me.SaveTraceAsToolStripMenuItem.Name = "SaveTraceAsToolStripMenuItem"
        Me.SaveTraceAsToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.SaveTraceAsToolStripMenuItem.Text = "Save Trace As"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        Me.ToolStripSeparator6.Size = New System.Drawing.Size(174, 6)
        '
        'SaveListAsToolStripMenuItem
        '
        Me.SaveListAsToolStripMenuItem.Name = "SaveListAsToolStripMenuItem"
        Me.SaveListAsToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.SaveListAsToolStripMenuItem.Text = "Save Trace List  &As"
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        Me.toolStripSeparator4.Size = New System.Drawing.Size(174, 6)
        '
        'PrintToolStripMenuItem
        '
        Me.PrintToolStripMenuItem.Image = CType(resources.GetObject("PrintToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PrintToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintToolStripMenuItem.Name = "PrintToolStripMenuItem"
        Me.PrintToolStripMenuItem.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.PrintToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.PrintToolStripMenuItem.Text = "&Print"
        '
        'PrintPreviewToolStripMenuItem
        '
        Me.PrintPreviewToolStripMenuItem.Image = CType(resources.GetObject("PrintPreviewToolStripMenuItem.Image"), System.Drawing.Image)
        Me.PrintPreviewToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.PrintPreviewToolStripMenuItem.Name = "PrintPreviewToolStripMenuItem"
        Me.PrintPreviewToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.PrintPreviewToolStripMenuItem.Text = "Print Pre&view"
        '
        'toolStripSeparator5
        '
        Me.toolStripSeparator5.Name = "toolStripSeparator5"
        Me.toolStripSeparator5.Size = New System.Drawing.Size(174, 6)
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(177, 22)
        Me.ExitToolStripMenuItem.Text = "E&xit"
        '
        'ToolsToolStripMenuItem
        '
        Me.ToolsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LoadTraceToolStripMenuItem, Me.SerialPortNameToolStripMenuItem, Me.ChangeDefaultDirectoryToolStripMenuItem})
        Me.ToolsToolStripMenuItem.Name = "ToolsToolStripMenuItem"
        Me.ToolsToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.ToolsToolStripMenuItem.Text = "&Tools"
        '
        'LoadTraceToolStripMenuItem
        '
        Me.LoadTraceToolStripMenuItem.Name = "LoadTraceToolStripMenuItem"
        Me.LoadTraceToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.LoadTraceToolStripMenuItem.Text = "Load Trace From Instrument"
        '
        'SerialPortNameToolStripMenuItem
        '
        Me.SerialPortNameToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmbComPort})
        Me.SerialPortNameToolStripMenuItem.Name = "SerialPortNameToolStripMenuItem"
        Me.SerialPortNameToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.SerialPortNameToolStripMenuItem.Text = "Serial Port Name"
        '
        'cmbComPort
        '
        Me.cmbComPort.Name = "cmbComPort"
        Me.cmbComPort.Size = New System.Drawing.Size(121, 21)
        '
        'ChangeDefaultDirectoryToolStripMenuItem
        '
        Me.ChangeDefaultDirectoryToolStripMenuItem.Name = "ChangeDefaultDirectoryToolStripMenuItem"
        Me.ChangeDefaultDirectoryToolStripMenuItem.Size = New System.Drawing.Size(221, 22)
        Me.ChangeDefaultDirectoryToolStripMenuItem.Text = "Change Default Directory"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ContentsToolStripMenuItem, Me.toolStripSeparator8, Me.AboutToolStripMenuItem})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'ContentsToolStripMenuItem
        '
        Me.ContentsToolStripMenuItem.Name = "ContentsToolStripMenuItem"
        Me.ContentsToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.ContentsToolStripMenuItem.Text = "&Contents"
        '
        'toolStripSeparator8
        '
        Me.toolStripSeparator8.Name = "toolStripSeparator8"
        Me.toolStripSeparator8.Size = New System.Drawing.Size(126, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(129, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'ImageListRed
        '
        Me.ImageListRed.ImageStream = CType(resources.GetObject("ImageListRed.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListRed.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListRed.Images.SetKeyName(0, "RefEventRed.bmp")
        Me.ImageListRed.Images.SetKeyName(1, "NonRefEventRed.bmp")
        Me.ImageListRed.Images.SetKeyName(2, "GainEventRed.bmp")
        '
        'ImageListGreen
        '
        Me.ImageListGreen.ImageStream = CType(resources.GetObject("ImageListGreen.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListGreen.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListGreen.Images.SetKeyName(0, "RefEventGreen.bmp")
        Me.ImageListGreen.Images.SetKeyName(1, "NonRefEventGreen.bmp")
        Me.ImageListGreen.Images.SetKeyName(2, "GainEventGreen.bmp")
        '
        'ImageListBrown
        '
        Me.ImageListBrown.ImageStream = CType(resources.GetObject("ImageListBrown.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListBrown.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListBrown.Images.SetKeyName(0, "RefEventBrown.bmp")
        Me.ImageListBrown.Images.SetKeyName(1, "NonRefEventBrowm.bmp")
        Me.ImageListBrown.Images.SetKeyName(2, "GainEventBrown.bmp")
        '
        'ImageListPurple
        '
        Me.ImageListPurple.ImageStream = CType(resources.GetObject("ImageListPurple.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListPurple.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListPurple.Images.SetKeyName(0, "RefEventPurple.bmp")
        Me.ImageListPurple.Images.SetKeyName(1, "NonRefEventPurple.bmp")
        Me.ImageListPurple.Images.SetKeyName(2, "GainEventPurple.bmp")
        '
        'EndList
        '
        Me.EndList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader2, Me.ColumnHeader9, Me.ColumnHeader10, Me.ColumnHeader11, Me.ColumnHeader12, Me.ColumnHeader13})
        Me.EndList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.EndList.HideSelection = False
        Me.EndList.Location = New System.Drawing.Point(195, 619)
        Me.EndList.MultiSelect = False
        Me.EndList.Name = "EndList"
        Me.EndList.Size = New System.Drawing.Size(756, 20)
        Me.EndList.TabIndex = 49
        Me.EndList.UseCompatibleStateImageBehavior = False
        Me.EndList.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Event #"
        '
        'ColumnHeader9
        '
        Me.ColumnHeader9.Text = "Distance"
        Me.ColumnHeader9.Width = 102
        '
        'ColumnHeader10
        '
        Me.ColumnHeader10.Text = "Splice Loss"
        Me.ColumnHeader10.Width = 98
        '
        'ColumnHeader11
        '
        Me.ColumnHeader11.Text = "2 Point Loss"
        Me.ColumnHeader11.Width = 96
        '
        'ColumnHeader12
        '
        Me.ColumnHeader12.Text = "dB/Km Loss"
        Me.ColumnHeader12.Width = 109
        '
        'ColumnHeader13
        '
        Me.ColumnHeader13.Text = "Event Type"
        Me.ColumnHeader13.Width = 105
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(963, 651)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.EndList)
        Me.Controls.Add(Me.zg1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.EventList)
        Me.Controls.Add(Me.TraceList)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmMain"
        Me.Text = "Fire Cat Mini-OTDR Certification Software"
        Me.ContextListView.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region


End Class
