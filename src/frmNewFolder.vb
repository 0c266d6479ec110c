Public Class frmNewFolder
    ''' <summary>
    ''' Enter creates the folder inside the one selected in Form1's left tree and shows it there;
    ''' an empty name creates nothing. Escape only hides the dialog.
    ''' </summary>
    Private Sub folderName_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles folderName.KeyPress
        If e.KeyChar = Chr(Keys.Enter) Then
            e.Handled = True
            If Not String.IsNullOrEmpty(folderName.Text) Then
                Dim parentNode As TreeNode = Form1.srcTree.SelectedNode
                Try
                    IO.Directory.CreateDirectory(IO.Path.Combine(parentNode.Tag.ToString, folderName.Text))
                    Form1.populateChildNodes(parentNode)
                    parentNode.Expand()
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                End Try
            End If
            folderName.Clear()
            Me.Hide()
        ElseIf e.KeyChar = Chr(Keys.Escape) Then
            e.Handled = True
            folderName.Clear()
            Me.Hide()
        End If
    End Sub
End Class
