' Adds a Windows Forms timer field to the main form.
Imports ZedGraph
Imports System.Drawing.Drawing2D
Imports System.ComponentModel
Imports System.Threading
Imports System.IO.Ports
Imports System.Drawing.Printing


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Components"
    ''' <summary>
    ''' WithEvents allows methods declared with Handles ScrollTimer.Tick; its ticks arrive on the UI
    ''' thread.
    ''' </summary>
    Public WithEvents ScrollTimer As System.Windows.Forms.Timer

#End Region

End Class
