Public Class frmSearch
    ''' <summary>
    ''' Enter keeps in Form1's list only the files whose names contain the text, ignoring case; when
    ''' none does, the list stays whole. Escape only hides the dialog.
    ''' </summary>
    Private Sub tex_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles tex.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            e.Handled = True
            If Not String.IsNullOrEmpty(tex.Text) Then
                Dim misses As New List(Of ListViewItem)
                For Each item As ListViewItem In Form1.fileList.Items
                    If item.Text.IndexOf(tex.Text, StringComparison.OrdinalIgnoreCase) < 0 Then misses.Add(item)
                Next
                If misses.Count = Form1.fileList.Items.Count Then
                    MsgBox("No files found matching """ & tex.Text & """!", MsgBoxStyle.Information)
                Else
                    For Each item As ListViewItem In misses
                        item.Remove()
                    Next
                End If
            End If
            Me.Hide()
            Form1.fileList.Focus()
        ElseIf e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
            Me.Hide()
        End If
    End Sub
End Class
