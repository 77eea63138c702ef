' Renames the selected traces in frmMain's trace list by replacing tbFind's text with tbReplace's
' text in each name. Each file is renamed through frmMain.FinishRename, then the list item's text
' is changed, and finally the list file is rewritten. tbFind starts out holding the current list's
' name without its extension.
Imports System.IO

Public Class frmMassRename

    Private Sub frmMassRename_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        tbFind.Text = Path.GetFileNameWithoutExtension(frmMain.TraceListFileName)
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim NewName As String
        Dim NewString As String
        Dim OldFile As String
        Dim NewFile As String
        Dim i As Short

        NewString = tbReplace.Text

        ' Replacement text containing a character that Windows forbids in file names stops the
        ' dialog here, before anything is renamed.
        If InStr(NewString, "\") Or InStr(NewString, "/") Or InStr(NewString, ":") Or InStr(NewString, "*") Or InStr(NewString, "?") Or InStr(NewString, """") Or InStr(NewString, "<") Or InStr(NewString, ">") Or InStr(NewString, "|") Then
            MessageBox.Show("Filenames cannot contain the characters" & vbLf & "/ \ : ? "" <> or |", "Invalid File Name", MessageBoxButtons.OK)
            Exit Sub
        End If

        Try
            For i = 0 To frmMain.TraceList.SelectedItems.Count() - 1
                ' The whole name is lowercased before the replacement, so unmatched parts also
                ' come out lowercase. For example, "Trace_1.TRC" with find "trace" and replace
                ' "Run" becomes "Run_1.trc".
                NewName = Replace(frmMain.TraceList.SelectedItems(i).Text.ToLower(), tbFind.Text.ToLower(), NewString, 1)
                OldFile = frmMain.TraceListDirectory & frmMain.TraceList.SelectedItems(i).Text
                NewFile = frmMain.TraceListDirectory & NewName
                ' The file is renamed before the item text changes. An exception skips the
                ' remaining items and the list save, then the dialog closes.
                frmMain.FinishRename(OldFile, NewFile)
                frmMain.TraceList.SelectedItems(i).Text = NewName
            Next
            frmMain.SaveTraceList(False)
        Catch ex As Exception
            MessageBox.Show(ex.Message())
        End Try

        Me.Close()

    End Sub
End Class
