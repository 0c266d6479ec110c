''' <summary>The jobs that run through the helper dialogs: new folder and search.</summary>
Public Class DialogJobTests
    Inherits Driver

    ''' <summary>Enter on the left folder opens the dialog; Enter in it creates the folder it names.</summary>
    Private Sub NewFolder(name As String)
        KeyPress(Form, "srcTree_KeyPress", Form.srcTree, Chr(Keys.Enter))
        ' My.Forms hands back the default instance, and both dialogs' handlers only hide
        ' themselves, so this is the same dialog the key press showed and its text box can be
        ' filled directly.
        Dim dialog As frmNewFolder = Global.Sample_Manager.My.Forms.frmNewFolder
        Assert.True(dialog.Visible)
        dialog.folderName.Text = name
        KeyPress(dialog, "folderName_KeyPress", dialog.folderName, Chr(Keys.Enter))
        ' frmNewFolder hides itself after Enter whether or not a name was given, so this also
        ' holds in the empty-name test.
        Assert.False(dialog.Visible)
    End Sub

    <Fact>
    Public Sub EnterOnTheLeftThenANameCreatesTheFolderAndShowsIt()
        Run(Sub()
                Open(Folder)
                NewFolder("drums")
                ' After creating the folder, the dialog's handler refills and expands the selected
                ' node; the new child is keyed by its full path, as Reach expects.
                Assert.True(Form.srcTree.SelectedNode.IsExpanded)
                Assert.True(Form.srcTree.SelectedNode.Nodes.ContainsKey(IO.Path.Combine(Folder, "drums")))
            End Sub)
        Assert.True(IO.Directory.Exists(IO.Path.Combine(Folder, "drums")))
    End Sub

    <Fact>
    Public Sub AnEmptyNameCreatesNothing()
        Run(Sub()
                Open(Folder)
                NewFolder("")
            End Sub)
        ' Folder is a fresh temporary directory made by Driver, so any subfolder here could only
        ' have come from the dialog.
        Assert.Empty(IO.Directory.GetDirectories(Folder))
    End Sub

    ''' <summary>Ctrl+F opens the search dialog; Enter in it searches for text. Returns the message shown, if any.</summary>
    Private Function Search(text As String) As String
        KeyUp("fileList_KeyUp", Form.fileList, Keys.Control Or Keys.F)
        Dim dialog As frmSearch = Global.Sample_Manager.My.Forms.frmSearch
        Assert.True(dialog.Visible)
        dialog.tex.Text = text
        ' Answer closes the information box that frmSearch shows when nothing matches and returns
        ' its text, or Nothing when no box appeared.
        Search = Answer(Sub() KeyPress(dialog, "tex_KeyPress", dialog.tex, Chr(Keys.Enter)))
        Assert.False(dialog.Visible)
    End Function

    <Fact>
    Public Sub CtrlFKeepsOnlyTheMatchingFilesIgnoringCase()
        MakeFile(Folder, "Kick 01.wav")
        MakeFile(Folder, "kick 02.wav")
        MakeFile(Folder, "snare.wav")
        Run(Sub()
                Open(Folder)
                Assert.Null(Search("KICK"))
                Assert.Equal({"Kick 01.wav", "kick 02.wav"}, Listed())
            End Sub)
    End Sub

    <Fact>
    Public Sub ASearchThatMatchesNothingSaysSoAndKeepsTheList()
        MakeFile(Folder, "snare.wav")
        Run(Sub()
                Open(Folder)
                Assert.Contains("hat", Search("hat"))
                Assert.Equal({"snare.wav"}, Listed())
            End Sub)
    End Sub
End Class
