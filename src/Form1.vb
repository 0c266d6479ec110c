' Sorts audio and other files by hand: choosing a folder in the left tree lists its files,
' selecting a file plays it in the media player control and renders its waveform through the BASS
' WaveForm class, and Enter or Ctrl+Enter moves or copies the selected files into the folder
' chosen in the right tree. moveFiles builds JobQ on the UI thread and starts Worker, which
' processes each WorkItem in the background, reports a count after each file and then reports 0,
' which re-enables the list. undoMove then reverses that batch from JobQ. LastSelTrack and
' LastSelIndex, set on selection, feed playback, renaming and reselection, while OperationPending
' holds playback off during a batch. Tree nodes keep full paths in Tag, and their children are
' listed one level ahead of what is shown.
Imports System.ComponentModel
Imports System.IO
Imports Un4seen.Bass.Misc
Imports Un4seen.Bass

Public Class Form1
    ''' <summary>
    ''' One queued file operation. Worker_DoWork may rewrite DestinationPath on a name clash, and
    ''' because WorkItem is a class that change stays in JobQ, so undoMove acts on the name the file
    ''' really got.
    ''' </summary>
    Public Class WorkItem
        Public Property SourcePath As String
        Public Property DestinationPath As String
        Public Property CopyMode As Boolean
    End Class

    ''' <summary>
    ''' The last batch. moveFiles replaces it for each new batch, the worker reads it in the
    ''' background, and undoMove clears it afterwards, so only the most recent batch can be undone.
    ''' </summary>
    Dim JobQ As New List(Of WorkItem)
    ''' <summary>
    ''' True while a delete or a move/copy batch runs. playLastSelectedTrack ignores selection
    ''' changes while it is set, so removing items does not start playback. Worker_ProgressChanged
    ''' clears it when it receives 0.
    ''' </summary>
    Dim OperationPending As Boolean
    ''' <summary>
    ''' Chooses copy or move for the next batch. moveFiles stores it in each WorkItem, from which
    ''' Worker_DoWork copies or moves and undoMove deletes the copies or moves the files back.
    ''' </summary>
    Dim CopyMode As Boolean
    ''' <summary>
    ''' Path last given to the player. It is compared with LastSelTrack so that the track already
    ''' playing is not restarted.
    ''' </summary>
    Dim CurrentFile As String
    ''' <summary>
    ''' Set only when an item becomes selected, so with several items selected it holds the one
    ''' selected most recently.
    ''' </summary>
    Dim LastSelTrack As String
    Dim LastSelIndex As Integer
    ''' <summary>
    ''' Set by each new selection and cleared after an arrow key or Space is handled. Arrow key
    ''' releases play a file only when the selection has really moved.
    ''' </summary>
    Dim SelectionChanged As Boolean
    ''' <summary>
    ''' Renderer for the current file's waveform. playFile replaces it for each file, and
    ''' releaseCurrentFile stops any render still running.
    ''' </summary>
    Dim WF As New WaveForm

    ''' <summary>
    ''' Lists only the files of Path, not its subfolders. Name and Tag both hold the full path, so
    ''' undoMove can find items with Items.Find by path. An error such as denied access shows a
    ''' message and leaves whatever was listed before it.
    ''' </summary>
    Public Sub populateFiles(Path As String)
        fileList.Clear()
        Try
            For Each file As String In IO.Directory.GetFiles(Path)
                Dim item As New ListViewItem
                With item
                    .Name = file
                    .Tag = file
                    .Text = IO.Path.GetFileName(file)
                End With
                fileList.Items.Add(item)
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces ParentNode's children with one node per subdirectory, each with its full path in
    ''' Tag. Errors are swallowed, so an unreadable folder just shows no children. The expand
    ''' handlers call this for the children of the node being expanded, so nodes that have
    ''' subfolders already show an expand marker.
    ''' </summary>
    Public Sub populateChildNodes(ByRef ParentNode As TreeNode)
        Dim node As TreeNode

        Try
            ParentNode.Nodes.Clear()
            For Each foundDirectory As String In My.Computer.FileSystem.GetDirectories(ParentNode.Tag.ToString)
                node = New TreeNode
                With node
                    .Name = foundDirectory
                    .Text = (New IO.DirectoryInfo(foundDirectory)).Name
                    .Tag = foundDirectory
                End With
                ParentNode.Nodes.Add(node)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Stops and frees the BASS device that Form1_Load set up.
    ''' </summary>
    Private Sub Form1_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Bass.BASS_Stop()
        Bass.BASS_Free()
        WF = Nothing
    End Sub

    Private Sub Form1_HelpButtonClicked(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles Me.HelpButtonClicked
        ' Cancelling suppresses the default help-cursor mode, so the message box shows directly.
        e.Cancel = True
        MsgBox("Navigate to a folder of choice in the folder tree on the left. All the files inside your folder of choice will be listed in the center pane." & vbNewLine & vbNewLine &
               "Select a file by either clicking on it or moving up and down with the arrow keys on your keyboard." & vbNewLine & vbNewLine &
               "Your selected file will start playing automatically (if it's a supported format: wav,mp3,mid,aiff,wma,m4a). You can select multiple files by CTRL+clicking." & vbNewLine & vbNewLine &
               "Navigate to the destination folder in the folder tree on the right side. After a destination folder has been selected on the right, simply hit the ENTER key to move the selected files to the chosen destination folder." & vbNewLine & vbNewLine &
               "To copy files instead of moving, hit CTRL+ENTER" & vbNewLine & vbNewLine &
               "To undo the last move, hit CTRL+Z on the keyboard." & vbNewLine & vbNewLine &
               "To delete a folder and all it's contents, select it on the left pane and hit DELETE on the keyboard. (it will be moved to the recycle bin)" & vbNewLine & vbNewLine &
               "To create a new folder, select a folder on the left and hit ENTER." & vbNewLine & vbNewLine &
               "To rename a folder, right click on the folder in the left pane." & vbNewLine & vbNewLine &
               "To rename a file, right click on the file." & vbNewLine & vbNewLine &
               "To delete files, select the files and hit DELETE on the keyboard. (they will be moved to the recycle bin)" & vbNewLine & vbNewLine &
               "To stop/pause playing audio, hit the SPACE BAR." & vbNewLine & vbNewLine &
               "Note: If a file already exists at the destination, a ""0"" will be appended to the newly added files like so: ""abc0.mp3,abc00.mp3"". (no file overwriting is done)" & vbNewLine & vbNewLine &
               "To search current folder, hit CTRL+F" & vbNewLine & vbNewLine &
               "Send bug reports and feedback to: email@exampleartist.example")
    End Sub

    Private Sub Form1_Load(sender As Object, e As System.EventArgs) Handles Me.Load

        ' Showing and then hiding each helper form creates its window at startup, before any
        ' handler calls Show on it.
        frmNewFolder.Show()
        frmProgress.Show()
        frmSearch.Show()
        frmNewFolder.Hide()
        frmProgress.Hide()
        frmSearch.Hide()

        BassNet.Registration("your-email@example.com", "YOUR-REGISTRATION-KEY")
        ' Device 0 is BASS's no-sound device. BASS is used here only to decode files for the
        ' waveform, and playback goes through the media player control.
        Bass.BASS_Init(0, 44100, BASSInit.BASS_DEVICE_DEFAULT, Me.Handle)


        ' Only ready drives are listed. The label is shown, or the drive name when there is no
        ' label. Tag holds the root DirectoryInfo, and Tag.ToString elsewhere turns it into the
        ' root path.
        For Each disk As System.IO.DriveInfo In My.Computer.FileSystem.Drives
            Dim node As TreeNode
            Dim FolderName As String
            If disk.IsReady Then
                If String.IsNullOrEmpty(disk.VolumeLabel) Then
                    FolderName = disk.Name
                Else
                    FolderName = disk.VolumeLabel
                End If
                node = New TreeNode
                With node
                    .Name = FolderName
                    .Text = FolderName
                    .Tag = disk.RootDirectory
                End With
                ' The first level is filled before cloning so both trees start with it. Clone
                ' copies the whole subtree, because a TreeNode can belong to only one tree.
                populateChildNodes(node)
                dstTree.Nodes.Add(node.Clone)
                srcTree.Nodes.Add(node)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Re-enables the tree that BeforeExpand disabled while it listed subfolders.
    ''' </summary>
    Private Sub srcTree_AfterExpand(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles srcTree.AfterExpand
        srcTree.Enabled = True
        srcTree.Refresh()
    End Sub

    ''' <summary>
    ''' An empty or missing label (Esc, or no change) cancels the edit. RenameDirectory takes only
    ''' the new name, so the full new path is built separately for the node's Tag. LabelEdit is
    ''' switched off at the end, so the next rename needs another right-click.
    ''' </summary>
    Private Sub srcTree_AfterLabelEdit(sender As Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles srcTree.AfterLabelEdit
        If String.IsNullOrEmpty(e.Label) Then
            e.CancelEdit = True
        Else
            srcTree.Enabled = False
            srcTree.Refresh()
            ' Stops the waveform render and empties the player's playlist before the folder is
            ' renamed, so neither is still reading a file inside it.
            releaseCurrentFile(False)
            Me.AxWindowsMediaPlayer1.currentPlaylist.clear()
            WaveFormDisplay.BackgroundImage = Nothing
            Try
                Dim oldFolder As String = e.Node.Tag.ToString
                Dim newFolder As String = IO.Path.Combine(IO.Path.GetDirectoryName(oldFolder), e.Label)
                My.Computer.FileSystem.RenameDirectory(oldFolder, e.Label)
                e.Node.Text = e.Label
                e.Node.Tag = newFolder
                ' The subfolders are listed again, two levels as BeforeExpand does, for their new paths.
                populateChildNodes(e.Node)
                For Each childnode In e.Node.Nodes
                    populateChildNodes(childnode)
                Next
                populateFiles(newFolder)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Critical)
                e.CancelEdit = True
            End Try
            srcTree.Enabled = True
            srcTree.Refresh()
            srcTree.Focus()
        End If
        srcTree.LabelEdit = False
    End Sub

    ''' <summary>
    ''' Disables the tree while it lists subfolders, then lists grandchildren for each child so they
    ''' show expand markers. AfterExpand re-enables the tree.
    ''' </summary>
    Private Sub srcTree_BeforeExpand(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles srcTree.BeforeExpand
        srcTree.Enabled = False
        srcTree.Refresh()
        For Each childnode In e.Node.Nodes
            populateChildNodes(childnode)
        Next
    End Sub

    Private Sub srcTree_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles srcTree.NodeMouseClick
        ' Drive roots have no Parent, so only real folders can be renamed.
        If e.Button = Windows.Forms.MouseButtons.Right And Not IsNothing(e.Node.Parent) Then
            srcTree.LabelEdit = True
            e.Node.BeginEdit()
        End If
    End Sub

    Private Sub dstTree_AfterExpand(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles dstTree.AfterExpand
        dstTree.Enabled = True
        dstTree.Refresh()
    End Sub

    Private Sub dstTree_BeforeExpand(sender As Object, e As System.Windows.Forms.TreeViewCancelEventArgs) Handles dstTree.BeforeExpand
        dstTree.Enabled = False
        dstTree.Refresh()
        For Each childnode In e.Node.Nodes
            populateChildNodes(childnode)
        Next
    End Sub

    ''' <summary>
    ''' Renames the item at LastSelIndex, which MouseClick put into edit mode. The new Tag path is
    ''' the old folder plus the label.
    ''' </summary>
    Private Sub fileList_AfterLabelEdit(sender As Object, e As System.Windows.Forms.LabelEditEventArgs) Handles fileList.AfterLabelEdit
        If String.IsNullOrEmpty(e.Label) Then
            e.CancelEdit = True
        Else
            fileList.Enabled = False
            fileList.Refresh()
            releaseCurrentFile(False)
            Dim oldFilePath As String = fileList.Items.Item(LastSelIndex).Tag
            Dim newFilePath As String = System.IO.Path.GetDirectoryName(oldFilePath) & "\" & e.Label
            ' An IOException whose message mentions "access" is retried up to 10 times, 100 ms
            ' apart (about one second), in case the file is still held open. Any other error shows
            ' a message and cancels the edit. Errors are matched by message text.
            Dim tries As Integer = 0
            Do
                Try
                    My.Computer.FileSystem.RenameFile(oldFilePath, e.Label)
                    fileList.Items.Item(LastSelIndex).Tag = newFilePath
                    fileList.Items.Item(LastSelIndex).Text = e.Label
                Catch ee As IO.IOException
                    If ee.Message.Contains("access") And tries < 10 Then
                        tries += 1
                        Threading.Thread.Sleep(100)
                        Continue Do
                    ElseIf ee.Message.Contains("exists") Then
                        MsgBox(ee.Message, MsgBoxStyle.Critical)
                        e.CancelEdit = True
                        Exit Do
                    Else
                        MsgBox(ee.Message, MsgBoxStyle.Critical)
                        e.CancelEdit = True
                        Exit Do
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    e.CancelEdit = True
                End Try
                ' Reached after a successful rename or a non-IO error, so the loop repeats only
                ' through the Continue Do in the retry branch.
                Exit Do
            Loop
            fileList.Enabled = True
            fileList.Refresh()
            fileList.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Plays only when the list has focus, something is selected and no operation is running.
    ''' SelectionChanged is cleared even when the track is already the current one.
    ''' </summary>
    Public Sub playLastSelectedTrack()
        If fileList.SelectedItems.Count > 0 And fileList.Focused And Not OperationPending Then
            If LastSelTrack <> CurrentFile Then
                playFile(LastSelTrack)
            End If
            SelectionChanged = False
        End If
    End Sub

    Private Sub fileList_ItemSelectionChanged(sender As Object, e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles fileList.ItemSelectionChanged
        ' Deselection events are ignored, so LastSelTrack and LastSelIndex keep the last item that
        ' was selected.
        If e.IsSelected Then
            LastSelTrack = e.Item.Tag.ToString
            LastSelIndex = e.ItemIndex
            SelectionChanged = True
        End If
    End Sub

    Private Sub fileList_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles fileList.KeyUp
        ' The key release that ends a label edit, for example Enter, only switches editing off.
        ' That keeps it from also running as a move or delete.
        If fileList.LabelEdit Then
            fileList.LabelEdit = False
        ElseIf e.Control And e.KeyCode = Keys.Z Then
            undoMove()
        ElseIf e.KeyCode = Keys.Left Or e.KeyCode = Keys.Up Or e.KeyCode = Keys.Right Or e.KeyCode = Keys.Down Then
            If SelectionChanged Then
                playLastSelectedTrack()
            End If
            SelectionChanged = False
        ElseIf e.Control And e.KeyCode = Keys.A Then
            ' BeginUpdate and EndUpdate keep the list from redrawing once for every item selected.
            fileList.BeginUpdate()
            For Each lv As ListViewItem In fileList.Items
                lv.Selected = True
            Next
            fileList.EndUpdate()
        ElseIf e.KeyCode = Keys.Delete Then
            If fileList.SelectedItems.Count > 0 Then
                fileList.Enabled = False
                fileList.Refresh()
                OperationPending = True
                releaseCurrentFile(False)
                ' This local hides the field and records the first selected index, so the item
                ' that moves into that place can be selected afterwards.
                Dim LastSelIndex As Integer = fileList.SelectedItems(0).Index
                Try
                    For Each Item As ListViewItem In fileList.SelectedItems
                        Item.Remove()
                        My.Computer.FileSystem.DeleteFile(Item.Tag.ToString, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    Next
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                End Try
                OperationPending = False
                fileList.Enabled = True
                fileList.Refresh()
                ' A nonzero count is treated as True.
                If fileList.Items.Count Then
                    fileList.Focus()
                    Try
                        ' Reselects the same index, which now holds the next file. If the deleted
                        ' files were at the end, that index is out of range and the previous item
                        ' is chosen. For example, deleting index 4 of 5 items leaves indexes 0 to
                        ' 3, so index 3 is selected.
                        fileList.Items(LastSelIndex).Selected = True
                    Catch ex As ArgumentOutOfRangeException
                        fileList.Items(LastSelIndex - 1).Selected = True
                    End Try
                    playFile(LastSelTrack)
                End If
            End If
        ElseIf e.Control And e.KeyCode = Keys.Enter Then
            If fileList.SelectedItems.Count > 0 Then
                ' Sets copy mode before moveFiles, which stores it in each WorkItem of the batch.
                CopyMode = True
                If Not IsNothing(dstTree.SelectedNode) Then
                    moveFiles(dstTree.SelectedNode.Tag.ToString)
                Else
                    MsgBox("Select a destination on the right!", MsgBoxStyle.Information)
                End If
            End If
        ElseIf e.KeyCode = Keys.Enter Then
            If fileList.SelectedItems.Count > 0 Then
                CopyMode = False
                If Not IsNothing(dstTree.SelectedNode) Then
                    moveFiles(dstTree.SelectedNode.Tag.ToString)
                Else
                    MsgBox("Select a destination on the right!", MsgBoxStyle.Information)
                End If
            End If
        ElseIf e.KeyCode = Keys.Space Then
            ' When the selection differs from the playing file, the new file starts. Otherwise
            ' Space toggles between pause and play.
            If LastSelTrack <> CurrentFile Then
                playLastSelectedTrack()
            Else
                If AxWindowsMediaPlayer1.playState = WMPLib.WMPPlayState.wmppsPaused Then
                    AxWindowsMediaPlayer1.Ctlcontrols.play()
                Else
                    AxWindowsMediaPlayer1.Ctlcontrols.pause()
                End If
            End If
            SelectionChanged = False
        ElseIf e.Control And e.KeyCode = Keys.F Then
            searchFiles()
        End If
    End Sub

    Private Sub fileList_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles fileList.MouseClick
        ' The right-click has already selected the item under the mouse, so LastSelIndex points at
        ' the item to rename.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            fileList.LabelEdit = True
            fileList.Items(LastSelIndex).BeginEdit()
        Else
            playLastSelectedTrack()
        End If
    End Sub

    Private Sub fileList_MouseEnter(sender As Object, e As System.EventArgs) Handles fileList.MouseEnter
        ' Hovering gives the list focus so arrow keys and shortcuts reach it. This is skipped
        ' during a label edit so the text box keeps focus.
        If Not fileList.Focused And Not fileList.LabelEdit Then
            fileList.Focus()
        End If
    End Sub

    ''' <summary>
    ''' x is measured from the waveform's left edge, and the cursor line is placed relative to the
    ''' form at a fixed height of 5.
    ''' </summary>
    Public Sub moveCursor(x As Integer)
        line.Location = New System.Drawing.Point(WaveFormDisplay.Left + x, 5)
    End Sub

    ''' <summary>
    ''' Stops a waveform render still in progress. Callers that are about to touch files pass False
    ''' to keep the current image on screen.
    ''' </summary>
    Public Sub releaseCurrentFile(ClearWaveForm As Boolean)
        If Not IsNothing(WF) Then
            If (WF.IsRenderingInProgress) Then
                WF.RenderStop()
            End If
        End If
        If ClearWaveForm Then
            WaveFormDisplay.BackgroundImage = Nothing
        End If
    End Sub

    Public Sub playFile(FilePath As String)
        ' The extension is compared in lower case without its dot, so "Song.MP3" gives "mp3".
        ' Files with other extensions are ignored, and the previous track keeps playing.
        Dim ext As String = Path.GetExtension(FilePath).Replace(".", "").ToLower
        Dim MediaFiles() As String = {"wav", "mp3", "mid", "aiff", "wma", "m4a"}
        If MediaFiles.Contains(ext) Then
            AxWindowsMediaPlayer1.settings.autoStart = True
            AxWindowsMediaPlayer1.URL = FilePath
            line.Visible = True
            timer.Enabled = True
            fileName.Text = IO.Path.GetFileNameWithoutExtension(FilePath)
            CurrentFile = FilePath
            ' The old render is stopped and its image cleared before a new WaveForm is built for
            ' this file.
            releaseCurrentFile(True)
            WF = New Un4seen.Bass.Misc.WaveForm(FilePath, New Un4seen.Bass.Misc.WAVEFORMPROC(AddressOf WFCallBack), Me)
            WF.FrameResolution = 0.001F
            WF.CallbackFrequency = 0
            WF.ColorBackground = Color.WhiteSmoke
            WF.ColorLeft = Color.LightSkyBlue
            WF.ColorLeftEnvelope = Color.SteelBlue
            WF.DrawGradient = True
            WF.DrawCenterLine = False
            WF.DrawWaveForm = Un4seen.Bass.Misc.WaveForm.WAVEFORMDRAWTYPE.Mono
            ' Rendering runs in the background, and WFCallBack draws the image when it reports
            ' back.
            WF.RenderStart(True, BASSFlag.BASS_DEFAULT)
        End If
    End Sub

    ''' <summary>
    ''' Draws a bitmap of the rendered waveform sized to fill the display box.
    ''' </summary>
    Public Sub WFCallBack(framesDone As Integer, framesTotal As Integer, elapsedTime As TimeSpan, finished As Boolean)
        ' draw the wave form
        WaveFormDisplay.BackgroundImage = WF.CreateBitmap(WaveFormDisplay.Width, WaveFormDisplay.Height, -1, -1, True)
    End Sub

    Private Sub dstTree_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles dstTree.KeyPress
        ' Enter arrives as a carriage return, Ctrl+Enter as a line feed and Ctrl+F as character 6.
        ' These do the same as the matching fileList keys, so a batch can be started while the
        ' destination tree has focus.
        If e.KeyChar = Chr(Keys.Enter) Then
            e.Handled = True
            If fileList.SelectedItems.Count > 0 Then
                CopyMode = False
                If Not IsNothing(dstTree.SelectedNode) Then
                    moveFiles(dstTree.SelectedNode.Tag.ToString)
                Else
                    MsgBox("Select a destination on the right!", MsgBoxStyle.Information)
                End If
            End If
        ElseIf e.KeyChar = Chr(Keys.LineFeed) Then
            e.Handled = True
            If fileList.SelectedItems.Count > 0 Then
                CopyMode = True
                If Not IsNothing(dstTree.SelectedNode) Then
                    moveFiles(dstTree.SelectedNode.Tag.ToString)
                Else
                    MsgBox("Select a destination on the right!", MsgBoxStyle.Information)
                End If
            End If
        ElseIf e.KeyChar = Chr(6) Then
            e.Handled = True
            searchFiles()
        End If
    End Sub

    ''' <summary>
    ''' Reverses each job in JobQ: copies are deleted, and moved files go back from their final
    ''' destination names. The first failure shows a message and stops the loop. The progress bar
    ''' only shows start and end.
    ''' </summary>
    Public Sub undoMove()
        If JobQ.Count > 0 Then
            fileList.Enabled = False
            fileList.Refresh()
            frmProgress.Show()
            frmProgress.prgBar.Value = 0
            frmProgress.prgBar.Maximum = 1
            For Each job In JobQ
                Try
                    If job.CopyMode Then
                        File.Delete(job.DestinationPath)
                    Else
                        File.Move(job.DestinationPath, job.SourcePath)
                    End If
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                    Exit For
                End Try
            Next
            frmProgress.prgBar.Value = 1
            frmProgress.Hide()
            fileList.Enabled = True
            fileList.Refresh()
            fileList.Focus()
            ' Lists the folder selected in the left tree again and reselects the restored files by
            ' matching their full paths, which are the item Names. Clearing JobQ allows only one
            ' undo per batch.
            populateFiles(srcTree.SelectedNode.Tag.ToString)
            For Each job In JobQ
                For Each lv As ListViewItem In fileList.Items.Find(job.SourcePath, False)
                    lv.Selected = True
                Next
            Next
            JobQ.Clear()
            MsgBox("Undid the last move!", MsgBoxStyle.Information)
        Else
            MsgBox("Nothing to undo!", MsgBoxStyle.Exclamation)
        End If
    End Sub

    Public Sub moveFiles(DestinationFolder As String)
        ' A move or copy still running keeps its files and its undo list.
        If Worker.IsBusy Then
            Exit Sub
        End If
        If (fileList.SelectedItems.Count > 0) Then
            ' A destination folder that no longer exists is removed from the right tree.
            If Not Directory.Exists(DestinationFolder) Then
                MsgBox("Destination does not exist!", MsgBoxStyle.Exclamation)
                dstTree.SelectedNode.Remove()
            Else
                ' A local that hides the field and records the first selected index for
                ' reselection after moved items leave the list.
                Dim LastSelIndex As Integer = fileList.SelectedItems(0).Index
                frmProgress.Show()
                frmProgress.prgBar.Value = 0
                frmProgress.prgBar.Maximum = fileList.SelectedItems.Count
                OperationPending = True
                ' A new list, so the previous batch can no longer be undone.
                JobQ = New List(Of WorkItem)
                For Each item As ListViewItem In fileList.SelectedItems
                    Dim shortName As String = IO.Path.GetFileName(item.Tag)
                    Dim sourcepath As String = item.Tag.ToString
                    Dim destinationpath As String = DestinationFolder & "\" & shortName
                    ' Source and destination match when a file is already in the destination
                    ' folder. The whole batch is then abandoned before the worker starts.
                    If sourcepath = destinationpath Then
                        MsgBox("Source and Destination Cannot Be Same!", MsgBoxStyle.Exclamation)
                        frmProgress.Hide()
                        OperationPending = False
                        Exit Sub
                    Else
                        ' In move mode each item leaves the list at once, and in copy mode it
                        ' stays.
                        If Not CopyMode Then
                            item.Remove()
                        End If
                        JobQ.Add(New WorkItem() With {.SourcePath = sourcepath, .DestinationPath = destinationpath, .CopyMode = CopyMode})
                    End If
                Next
                ' The same neighbour reselection as in the Delete branch of fileList_KeyUp.
                If fileList.Items.Count Then
                    fileList.Focus()
                    Try
                        fileList.Items(LastSelIndex).Selected = True
                    Catch ex As ArgumentOutOfRangeException
                        fileList.Items(LastSelIndex - 1).Selected = True
                    End Try
                End If
                fileList.Enabled = False
                fileList.Refresh()
                ' Stops any waveform render before the worker starts moving or copying files.
                releaseCurrentFile(False)
                Worker.WorkerReportsProgress = True
                Worker.RunWorkerAsync()
            End If
        Else
            MsgBox("Select some files first!", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' Runs on a background thread. A destination that already exists gets a "0" added before the
    ''' extension and is tried again, so abc.mp3 becomes abc0.mp3 and then abc00.mp3, and nothing is
    ''' overwritten. Access errors are retried 10 times at 100 ms. Other errors show a message, and
    ''' the file is skipped.
    ''' </summary>
    Private Sub Worker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles Worker.DoWork
        Dim i As Integer = 0
        For Each job In JobQ
            Dim tries As Integer = 0
            Do
                Try
                    If job.CopyMode Then
                        File.Copy(job.SourcePath, job.DestinationPath)
                    Else
                        File.Move(job.SourcePath, job.DestinationPath)
                    End If
                Catch ex1 As IO.IOException
                    If ex1.Message.Contains("exists") Then
                        Dim ext As String = Path.GetExtension(job.DestinationPath)
                        Dim baseName As String = IO.Path.GetFileNameWithoutExtension(job.DestinationPath)
                        Dim folder As String = IO.Path.GetDirectoryName(job.DestinationPath)
                        job.DestinationPath = folder & "\" & baseName & "0" & ext
                        Continue Do
                    ElseIf ex1.Message.Contains("access") And tries < 10 Then
                        tries += 1
                        Threading.Thread.Sleep(100)
                        Continue Do
                    Else
                        MsgBox(ex1.Message, MsgBoxStyle.Critical)
                        Exit Do
                    End If
                Catch ex2 As Exception
                    MsgBox(ex2.Message, MsgBoxStyle.Critical)
                    Exit Do
                End Try
                Exit Do
            Loop
            ' Progress is reported after every file, including failed ones. For 3 files it reports
            ' 1, 2 and 3, which matches the Maximum set in moveFiles.
            i += 1
            Worker.ReportProgress(i)
        Next
        ' The pause keeps the full bar in view. Reporting 0 then tells Worker_ProgressChanged that
        ' the batch has finished.
        Threading.Thread.Sleep(800)
        Worker.ReportProgress(0)
    End Sub

    ''' <summary>
    ''' Runs on the UI thread. A value of 0 means the batch is finished: the form is restored,
    ''' OperationPending is cleared and LastSelTrack plays. Any other value is the number of files
    ''' done so far.
    ''' </summary>
    Private Sub Worker_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles Worker.ProgressChanged
        If e.ProgressPercentage = 0 Then
            frmProgress.Hide()
            fileList.Enabled = True
            fileList.Refresh()
            fileList.Focus()
            OperationPending = False
            If fileList.SelectedItems.Count > 0 Then
                playFile(LastSelTrack)
            End If
        Else
            frmProgress.prgBar.Value = e.ProgressPercentage
        End If
    End Sub

    Private Sub srcTree_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles srcTree.KeyUp
        ' Sends the selected folder to the recycle bin after releasing the player and the
        ' waveform, then removes its node and lists files again.
        If e.KeyCode = Keys.Delete Then
            If Not IsNothing(srcTree.SelectedNode) Then
                srcTree.Enabled = False
                srcTree.Refresh()
                releaseCurrentFile(True)
                Me.AxWindowsMediaPlayer1.currentPlaylist.clear()
                WaveFormDisplay.BackgroundImage = Nothing
                Try
                    My.Computer.FileSystem.DeleteDirectory(srcTree.SelectedNode.Tag.ToString, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                    srcTree.SelectedNode.Remove()
                    populateFiles(srcTree.SelectedNode.Tag.ToString)
                Catch ex As Exception
                    MsgBox(ex.Message, MsgBoxStyle.Critical)
                End Try
                srcTree.Enabled = True
                srcTree.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the link in the default web browser.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Process.Start("http://exampleartist.example")
    End Sub

    Private Sub LinkLabel3_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        Process.Start("http://soundcloud.com/exampleartist")
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        Process.Start("http://www.youtube.com/user/exampleartist/")
    End Sub

    Private Sub LinkLabel4_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        Process.Start("http://thedjlist.com/djs/EXAMPLEARTIST/")
    End Sub

    Private Sub WaveFormDisplay_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles WaveFormDisplay.MouseDown
        ' Acts only when a file is loaded. A stopped player is restarted, then the click seeks in
        ' proportion to the click's position. For example, with a 200 s track and a 400 px
        ' display, a click at x=100 seeks to 50 s.
        If Not String.IsNullOrEmpty(AxWindowsMediaPlayer1.URL) And Not IsNothing(AxWindowsMediaPlayer1.currentMedia) Then
            If AxWindowsMediaPlayer1.playState = WMPLib.WMPPlayState.wmppsStopped Then
                AxWindowsMediaPlayer1.Ctlcontrols.play()
                timer.Enabled = True
            End If
            Dim pos As Double = AxWindowsMediaPlayer1.currentMedia.duration * e.X / WaveFormDisplay.Width
            AxWindowsMediaPlayer1.Ctlcontrols.currentPosition = pos
            moveCursor(e.X)
        End If
    End Sub

    Public Sub updateStats()
        ' Shows the position and duration as "position / duration".
        stats.Text = AxWindowsMediaPlayer1.Ctlcontrols.currentPositionString & " / " & AxWindowsMediaPlayer1.currentMedia.durationString
    End Sub

    Private Sub timer_Tick(sender As System.Object, e As System.EventArgs) Handles timer.Tick
        ' While playing or paused, the cursor is placed at position ÷ duration × width, so 30 s of
        ' a 120 s track in 400 px gives 100 px. Positions at 0 or at the end leave the cursor
        ' where it is. In any other state the cursor goes back to 0 and the stats are cleared.
        If (AxWindowsMediaPlayer1.playState = WMPLib.WMPPlayState.wmppsPlaying Or AxWindowsMediaPlayer1.playState = WMPLib.WMPPlayState.wmppsPaused) And Not IsNothing(AxWindowsMediaPlayer1.currentMedia) Then
            If AxWindowsMediaPlayer1.Ctlcontrols.currentPosition > 0 And AxWindowsMediaPlayer1.Ctlcontrols.currentPosition < AxWindowsMediaPlayer1.currentMedia.duration Then
                moveCursor(AxWindowsMediaPlayer1.Ctlcontrols.currentPosition / AxWindowsMediaPlayer1.currentMedia.duration * WaveFormDisplay.Width)
            End If
            updateStats()
        Else
            moveCursor(0)
            stats.Text = ""
        End If
    End Sub

    Private Sub AxWindowsMediaPlayer1_PlayStateChange(sender As System.Object, e As AxWMPLib._WMPOCXEvents_PlayStateChangeEvent) Handles AxWindowsMediaPlayer1.PlayStateChange
        ' When playback stops, the cursor timer stops and the cursor returns to the start. A click
        ' on the waveform restarts both.
        If e.newState = WMPLib.WMPPlayState.wmppsStopped Then
            timer.Enabled = False
            moveCursor(0)
        End If
    End Sub

    Private Sub srcTree_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles srcTree.KeyPress
        ' Enter opens the new-folder form just below the selected node's label. Ctrl+F, which
        ' arrives as character 6, opens the search.
        If e.KeyChar = Chr(Keys.Enter) Then
            e.Handled = True
            If Not IsNothing(srcTree.SelectedNode) Then
                frmNewFolder.Show()
                frmNewFolder.Location = srcTree.PointToScreen(New Point(srcTree.SelectedNode.Bounds.Left, srcTree.SelectedNode.Bounds.Bottom))
                frmNewFolder.folderName.Focus()
            End If
        ElseIf e.KeyChar = Chr(6) Then
            e.Handled = True
            searchFiles()
        End If
    End Sub

    Private Sub srcTree_AfterSelect(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles srcTree.AfterSelect
        ' Lists the files of the folder just selected.
        populateFiles(e.Node.Tag.ToString)
    End Sub

    Public Sub searchFiles()
        If fileList.Items.Count > 0 Then
            ' Centres the search form over this form. DoEvents lets it appear before the current
            ' folder is listed again.
            Dim centre As New Point(Me.Location.X + (Me.Width / 2), Me.Location.Y + (Me.Height / 2))
            frmSearch.Location = New Point(centre.X - frmSearch.Width / 2, centre.Y - frmSearch.Height / 2)
            frmSearch.Show()
            frmSearch.tex.Focus()
            Application.DoEvents()
            If Not IsNothing(srcTree.SelectedNode) Then
                populateFiles(srcTree.SelectedNode.Tag.ToString)
            End If
        Else
            MsgBox("No files in the current folder to search!", MsgBoxStyle.Information)
        End If
    End Sub
End Class
