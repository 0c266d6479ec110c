''' <summary>Form1's jobs on folders and files: start, help, browse, list, move, copy, undo, delete, rename, select all.</summary>
Public Class FolderJobTests
    Inherits Driver

    <Fact>
    Public Sub StartListsTheDrivesInBothTrees()
        Run(Sub()
                ' Every other test walks the trees from a root node keyed "/" through Reach, so
                ' both trees must offer it as soon as Form1 is shown.
                Assert.True(Form.srcTree.Nodes.ContainsKey("/"))
                Assert.True(Form.dstTree.Nodes.ContainsKey("/"))
            End Sub)
    End Sub

    <Fact>
    Public Sub HelpButtonShowsTheKeys()
        Run(Sub()
                Dim e As New ComponentModel.CancelEventArgs
                ' Raise hands this same e to the handler, so a Cancel set there is visible to the
                ' assertion below, while Answer captures the help box's text.
                Dim text As String = Answer(Sub() Raise(Form, "Form1_HelpButtonClicked", Form, e))
                Assert.True(e.Cancel)
                Assert.Contains("CTRL+Z", text)
            End Sub)
    End Sub

    <Fact>
    Public Sub ExpandingAFolderFillsItsGrandchildrenLeftAndRight()
        Dim deep As String = MakeFolder("a", "b", "c")
        Run(Sub()
                For Each tree As TreeView In {Form.srcTree, Form.dstTree}
                    ' Reach expands the nodes above a but not a itself; expanding a must already
                    ' have filled b's children, keyed by full path, on both sides.
                    Dim a As TreeNode = Reach(tree, IO.Path.Combine(Folder, "a"))
                    a.Expand()
                    Assert.True(a.Nodes(IO.Path.Combine(Folder, "a", "b")).Nodes.ContainsKey(deep))
                Next
            End Sub)
    End Sub

    <Fact>
    Public Sub SelectingAFolderListsItsFiles()
        MakeFile(Folder, "kick.wav")
        MakeFile(Folder, "snare.mp3")
        MakeFolder("loops")
        Run(Sub()
                Open(Folder)
                ' The loops subfolder is made but must not appear, because the list holds only
                ' files; Listed returns them sorted by name.
                Assert.Equal({"kick.wav", "snare.mp3"}, Listed())
            End Sub)
    End Sub

    ''' <summary>Lists source, chooses target on the right and selects the named files.</summary>
    Private Sub ChooseFiles(source As String, target As String, ParamArray names As String())
        ' Opening the source first fills the list, which SelectFiles needs before it can mark
        ' items.
        Open(source)
        Form.dstTree.SelectedNode = Reach(Form.dstTree, target)
        SelectFiles(names)
    End Sub

    <Fact>
    Public Sub EnterMovesTheSelectedFilesAndAppendsZeroToATakenName()
        Dim source As String = MakeFolder("src"), target As String = MakeFolder("dst")
        MakeFile(source, "a.txt")
        MakeFile(source, "b.txt")
        MakeFile(source, "c.txt")
        ' MakeFile writes each file's own name as its content, so "taken" marks the file already
        ' in the target, and the moved a.txt is recognised below by its content.
        IO.File.WriteAllText(IO.Path.Combine(target, "a.txt"), "taken")
        Run(Sub()
                ChooseFiles(source, target, "a.txt", "b.txt")
                KeyUp("fileList_KeyUp", Form.fileList, Keys.Enter)
                ' The moved items leave the list at once, before the work ends; AwaitWork then
                ' waits until the list is enabled again.
                Assert.Equal({"c.txt"}, Listed())
                AwaitWork()
            End Sub)
        Assert.Equal({"c.txt"}, IO.Directory.GetFiles(source).Select(AddressOf IO.Path.GetFileName))
        Assert.Equal("taken", IO.File.ReadAllText(IO.Path.Combine(target, "a.txt")))
        ' The name clash is resolved by appending 0 before the extension: a.txt arrives as a0.txt,
        ' while b.txt keeps its name.
        Assert.Equal("a.txt", IO.File.ReadAllText(IO.Path.Combine(target, "a0.txt")))
        Assert.True(IO.File.Exists(IO.Path.Combine(target, "b.txt")))
    End Sub

    <Fact>
    Public Sub CtrlEnterCopiesAndUndoDeletesTheCopies()
        Dim source As String = MakeFolder("src"), target As String = MakeFolder("dst")
        MakeFile(source, "a.txt")
        Run(Sub()
                ChooseFiles(source, target, "a.txt")
                KeyUp("fileList_KeyUp", Form.fileList, Keys.Control Or Keys.Enter)
                ' A copy leaves the source list as it was.
                Assert.Equal({"a.txt"}, Listed())
                AwaitWork()
                Assert.True(IO.File.Exists(IO.Path.Combine(target, "a.txt")))
                ' Undo of a copy deletes the copy in the target and leaves the source file alone,
                ' as the checks after Run confirm.
                Assert.Equal("Undid the last move!", Answer(Sub() KeyUp("fileList_KeyUp", Form.fileList, Keys.Control Or Keys.Z)))
            End Sub)
        Assert.True(IO.File.Exists(IO.Path.Combine(source, "a.txt")))
        Assert.False(IO.File.Exists(IO.Path.Combine(target, "a.txt")))
    End Sub

    <Fact>
    Public Sub CtrlZUndoesTheLastMoveOnlyOnce()
        Dim source As String = MakeFolder("src"), target As String = MakeFolder("dst")
        MakeFile(source, "a.txt")
        MakeFile(source, "b.txt")
        Run(Sub()
                ChooseFiles(source, target, "a.txt")
                ' Enter in the right tree starts the same move as Enter in the list.
                KeyPress(Form, "dstTree_KeyPress", Form.dstTree, Chr(Keys.Enter))
                ' Enter while the move runs starts nothing: b.txt, selected now, stays.
                KeyPress(Form, "dstTree_KeyPress", Form.dstTree, Chr(Keys.Enter))
                AwaitWork()
                Assert.Equal({"b.txt"}, Listed())
                ' A Ctrl+Enter that copies nothing leaves the undo of the move as it is.
                Form.dstTree.SelectedNode = Nothing
                Assert.Equal("Select a destination on the right!", Answer(Sub() KeyUp("fileList_KeyUp", Form.fileList, Keys.Control Or Keys.Enter)))
                Assert.Equal("Undid the last move!", Answer(Sub() KeyUp("fileList_KeyUp", Form.fileList, Keys.Control Or Keys.Z)))
                Assert.Equal({"a.txt", "b.txt"}, Listed())
                ' The restored file comes back into the list selected.
                Assert.Equal("a.txt", Form.fileList.SelectedItems(0).Text)
                ' The undo is spent after one use, so a second Ctrl+Z only reports that nothing is
                ' left.
                Assert.Equal("Nothing to undo!", Answer(Sub() KeyUp("fileList_KeyUp", Form.fileList, Keys.Control Or Keys.Z)))
            End Sub)
        Assert.True(IO.File.Exists(IO.Path.Combine(source, "a.txt")))
        Assert.False(IO.File.Exists(IO.Path.Combine(target, "a.txt")))
    End Sub

    <Fact>
    Public Sub MoveRefusesAMissingDestinationAndDropsAVanishedOne()
        MakeFile(Folder, "a.txt")
        Dim gone As String = MakeFolder("gone")
        Run(Sub()
                Open(Folder)
                SelectFiles("a.txt")
                ' Nothing has been chosen on the right yet, so the first Enter is refused with a
                ' message.
                Assert.Equal("Select a destination on the right!", Answer(Sub() KeyUp("fileList_KeyUp", Form.fileList, Keys.Enter)))
                Form.dstTree.SelectedNode = Reach(Form.dstTree, gone)
                ' The folder vanishes on disk after being chosen, so the move has to notice this
                ' when it runs and drop the folder's node from the right tree.
                IO.Directory.Delete(gone)
                Assert.Equal("Destination does not exist!", Answer(Sub() KeyUp("fileList_KeyUp", Form.fileList, Keys.Enter)))
                Assert.False(Reach(Form.dstTree, Folder).Nodes.ContainsKey(gone))
                Assert.Equal({"a.txt"}, Listed())
            End Sub)
        Assert.True(IO.File.Exists(IO.Path.Combine(Folder, "a.txt")))
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheSelectedFilesAndSelectsTheNext()
        MakeFile(Folder, "a.txt")
        MakeFile(Folder, "b.txt")
        MakeFile(Folder, "c.txt")
        Dim gone As String = MakeFile(Folder, "gone.txt")
        Run(Sub()
                Open(Folder)
                ' gone.txt is still listed but no longer on disk, so deleting it fails; the
                ' message names it, and the list must be enabled again afterwards.
                IO.File.Delete(gone)
                SelectFiles("gone.txt")
                Assert.Contains("gone.txt", Answer(Sub() KeyUp("fileList_KeyUp", Form.fileList, Keys.Delete)))
                Assert.True(Form.fileList.Enabled)
                SelectFiles("a.txt", "b.txt")
                KeyUp("fileList_KeyUp", Form.fileList, Keys.Delete)
                Assert.Equal({"c.txt"}, Listed())
                ' After a and b are deleted, the remaining c.txt, now first, is selected.
                Assert.True(Form.fileList.Items(0).Selected)
            End Sub)
        Assert.Equal({"c.txt"}, IO.Directory.GetFiles(Folder).Select(AddressOf IO.Path.GetFileName))
    End Sub

    <Fact>
    Public Sub DeleteOnTheLeftRemovesTheFolder()
        Dim doomed As String = MakeFolder("doomed", "inner")
        Dim gone As String = MakeFolder("doomed", "gone")
        MakeFile(doomed, "a.txt")
        Run(Sub()
                Open(gone)
                ' The opened folder is removed on disk, so Delete on the left reports its path in
                ' a message instead of failing outright.
                IO.Directory.Delete(gone)
                Assert.Contains(gone, Answer(Sub() KeyUp("srcTree_KeyUp", Form.srcTree, Keys.Delete)))
                Assert.True(Form.srcTree.Enabled)
                Open(IO.Path.Combine(Folder, "doomed"))
                ' doomed holds a subfolder with a file, so the deletion has to be recursive for
                ' the folder to be gone after Run.
                KeyUp("srcTree_KeyUp", Form.srcTree, Keys.Delete)
                Assert.False(Reach(Form.srcTree, Folder).Nodes.ContainsKey(IO.Path.Combine(Folder, "doomed")))
            End Sub)
        Assert.False(IO.Directory.Exists(IO.Path.Combine(Folder, "doomed")))
    End Sub

    <Fact>
    Public Sub RightClickRenamesAFolder()
        Dim old As String = IO.Path.Combine(Folder, "old")
        MakeFile(MakeFolder("old", "inner"), "a.txt")
        Run(Sub()
                Open(Folder)
                Dim node As TreeNode = Reach(Form.srcTree, old)
                ' A right click on a node starts label editing; the raised AfterLabelEdit then
                ' plays the part of the user typing "new".
                Raise(Form, "srcTree_NodeMouseClick", Form.srcTree, New TreeNodeMouseClickEventArgs(node, MouseButtons.Right, 1, 0, 0))
                Assert.True(node.IsEditing)
                Raise(Form, "srcTree_AfterLabelEdit", Form.srcTree, New NodeLabelEditEventArgs(node, "new"))
                Assert.Equal("new", node.Text)
                ' Selecting the child after the rename must show no error box, and the child's
                ' stored path has to follow the renamed parent for a.txt to be listed.
                Assert.Null(Answer(Sub() Form.srcTree.SelectedNode = node.Nodes(0)))
                Assert.Equal({"a.txt"}, Listed())
            End Sub)
        Assert.True(IO.File.Exists(IO.Path.Combine(Folder, "new", "inner", "a.txt")))
        Assert.False(IO.Directory.Exists(old))
    End Sub

    <Fact>
    Public Sub RightClickRenamesAFile()
        MakeFile(Folder, "a.txt")
        Run(Sub()
                Open(Folder)
                SelectFiles("a.txt")
                ' The right click on the list, with a.txt selected, switches label editing on;
                ' item 0 is then given the new name.
                Raise(Form, "fileList_MouseClick", Form.fileList, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                Assert.True(Form.fileList.LabelEdit)
                Raise(Form, "fileList_AfterLabelEdit", Form.fileList, New LabelEditEventArgs(0, "b.txt"))
                Assert.Equal({"b.txt"}, Listed())
            End Sub)
        Assert.Equal({"b.txt"}, IO.Directory.GetFiles(Folder).Select(AddressOf IO.Path.GetFileName))
    End Sub

    <Fact>
    Public Sub RenamingAFileToATakenNameIsRefused()
        MakeFile(Folder, "a.txt")
        MakeFile(Folder, "b.txt")
        Run(Sub()
                Open(Folder)
                SelectFiles("a.txt")
                Raise(Form, "fileList_MouseClick", Form.fileList, New MouseEventArgs(MouseButtons.Right, 1, 5, 5, 0))
                Dim e As New LabelEditEventArgs(0, "b.txt")
                ' Passing e lets the test see that the edit is cancelled as well as reported, and
                ' the file content shows that a.txt was not overwritten.
                Assert.Contains("exists", Answer(Sub() Raise(Form, "fileList_AfterLabelEdit", Form.fileList, e)))
                Assert.True(e.CancelEdit)
                Assert.Equal({"a.txt", "b.txt"}, Listed())
            End Sub)
        Assert.Equal("a.txt", IO.File.ReadAllText(IO.Path.Combine(Folder, "a.txt")))
    End Sub

    <Fact>
    Public Sub CtrlASelectsAllFiles()
        MakeFile(Folder, "a.txt")
        MakeFile(Folder, "b.txt")
        Run(Sub()
                Open(Folder)
                ' Keys.Control Or Keys.A is the KeyData of Ctrl+A, as KeyUp builds it.
                KeyUp("fileList_KeyUp", Form.fileList, Keys.Control Or Keys.A)
                Assert.Equal(2, Form.fileList.SelectedItems.Count)
            End Sub)
    End Sub
End Class
