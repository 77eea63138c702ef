' Waits for the instrument to start sending on frmMain.SerialPort1, then starts
' frmMain.BackgroundWorkerRS232 and animates a bar until frmMain.RS232Cancelled is set. That flag
' is shared: Load clears it, while closing and the worker's completion set it. InProgress keeps
' the timer from starting the worker twice.
Option Explicit On

Public Class frmProgressBar
    Public InProgress As Boolean = False

    Private Sub frmProgressBar_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' This stops the worker's read loop and closes any dump list file. A failed Close, such as
        ' when no file was opened, is ignored.
        frmMain.RS232Cancelled = True
        Try
            frmMain.TraceListDumpFile.Close()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub frmProgressBar_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        frmMain.RS232Cancelled = False
        Label1.Text = "Please Press ""Send One"" or ""Send All"" on Instrument"
        btnCancel.Visible = True
        ProgressBar1.Visible = False
        ' Bytes already waiting mean a transmission began before this dialog opened. They are
        ' drained, and if more arrive within 100 ms, the download is flagged as cancelled so the
        ' worker saves nothing.
        If frmMain.SerialPort1.BytesToRead Then
            frmMain.SerialPort1.ReadExisting()
            Dim DelayUntil As Date = Now.AddMilliseconds(100)
            Do
            Loop While Now < DelayUntil
            If frmMain.SerialPort1.BytesToRead Then
                frmMain.RS232Cancelled = True
                MessageBox.Show("          Download Was Started Before Application Was Ready" & vbLf & _
                                    "          Please Wait For The Instrument To Finish Transmitting" & vbLf & _
                                    "Or Press and Hold ""Send All"" On The Instrument To Cancel, and Try Again")
            End If
        End If

        Timer1.Start()
    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If InProgress = False Then
            Try
                If frmMain.SerialPort1.BytesToRead() Then
                    ' Fewer than 3 bytes are discarded as noise; 3 or more start the download.
                    If frmMain.SerialPort1.BytesToRead() < 3 Then
                        frmMain.SerialPort1.DiscardInBuffer()
                    Else
                        frmMain.BackgroundWorkerRS232.RunWorkerAsync()
                        InProgress = True
                        Label1.Text = "Download In Progress"
                        btnCancel.Visible = False
                        ProgressBar1.Visible = True
                    End If
                End If
            Catch ex As Exception

            End Try
        Else
            ' The bar wraps around: with a Maximum of 100, a value of 95 goes back to 0.
            If ProgressBar1.Value + 10 > ProgressBar1.Maximum Then
                ProgressBar1.Value = 0
            Else
                ProgressBar1.Value = ProgressBar1.Value + 10
            End If
            If frmMain.RS232Cancelled Then
                Me.Close()
            End If
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

End Class
