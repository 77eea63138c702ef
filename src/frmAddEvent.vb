Public Class frmAddEvent

    Private Sub frmAddEvent_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        lblUnit.Text = frmMain.Unit
        Dim index As Integer
        Dim PointLocation As Single
        ' Location choices are the primary trace's X values, rounded to three decimals.
        For index = 0 To frmMain.zg1.GraphPane.CurveList(frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 0)).Points.Count - 1
            PointLocation = FormatNumber(frmMain.zg1.GraphPane.CurveList(frmMain.TraceInfo(frmMain.PrimaryTraceIndex, 0)).Points(index).X, 3)
            cmbLocation.Items.Add(PointLocation)
        Next

    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Dim Eventindex As Int16
        Dim index As Int16
        Dim ListedLocation As Single
        Dim j As Int16
        ' The event text must match a listed type exactly, or the user is prompted and nothing is
        ' added.
        For index = 0 To cmbEventType.Items.Count - 1
            If cmbEventType.Text = cmbEventType.Items(index).ToString Then
                Exit For
            Else
                If index = cmbEventType.Items.Count - 1 Then
                    MessageBox.Show("Please Select Event Type")
                    Exit Sub
                End If
            End If
        Next
        ' Takes the first point at or past the entered distance and uses the point before it, or the
        ' first point when there is none before it. With points 0.000, 0.125 and 0.250 and 0.200
        ' entered, Eventindex is 1. Text that is no number is refused like a distance past the end.
        If Not IsNumeric(cmbLocation.Text) Then
            MessageBox.Show("Please Select Location")
            Exit Sub
        End If
        For j = 0 To cmbLocation.Items.Count - 1
            ListedLocation = FormatNumber(cmbLocation.Items(j).ToString, 3)
            If cmbLocation.Text <= ListedLocation Then
                If j > 0 Then Eventindex = j - 1
                Exit For
            Else
                If j = cmbLocation.Items.Count - 1 Then
                    MessageBox.Show("Please Select Location")
                    Exit Sub
                End If
            End If

        Next

        frmMain.AddEvent(cmbEventType.SelectedIndex, Eventindex)
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.Close()
    End Sub
End Class
