Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives Form1 as the program joins it: through the default instances that My keeps for the UI
''' thread. All tests share one UI thread with a message loop, as Mono's WinForms posts
''' BackgroundWorker's reports to the first thread that used them.
''' </summary>
Public Class Driver
    Implements IDisposable

    Private Shared ReadOnly UIThread As Threading.SynchronizationContext = StartUIThread()
    Public ReadOnly Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "sm-" & Guid.NewGuid().ToString("N"))
    Public Form As Form1

    Public Sub New()
        IO.Directory.CreateDirectory(Folder)
    End Sub

    Private Shared Function StartUIThread() As Threading.SynchronizationContext
        Dim context As Threading.SynchronizationContext = Nothing
        Dim ready As New Threading.ManualResetEvent(False)
        Dim ui As New Threading.Thread(Sub()
                                           X11.AwaitDisplay()
                                           context = New WindowsFormsSynchronizationContext()
                                           Threading.SynchronizationContext.SetSynchronizationContext(context)
                                           ready.Set()
                                           Application.Run()
                                       End Sub) With {.IsBackground = True}
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ready.WaitOne()
        Return context
    End Function

    ''' <summary>Runs the test body on the UI thread with a new Form1 shown, and closes it at the end.</summary>
    Public Sub Run(body As Action)
        Dim failure As Exception = Nothing
        UIThread.Send(Sub()
                          Try
                              Form = Global.Sample_Manager.My.Forms.Form1
                              Form.Show()
                              Pump()
                              body()
                          Catch ex As Exception
                              failure = ex
                          Finally
                              Form.Close()
                          End Try
                      End Sub, Nothing)
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
    End Sub

    Public Function MakeFolder(ParamArray names As String()) As String
        Return IO.Directory.CreateDirectory(IO.Path.Combine(Folder, IO.Path.Combine(names))).FullName
    End Function

    Public Function MakeFile(folderPath As String, name As String) As String
        Dim path As String = IO.Path.Combine(folderPath, name)
        IO.File.WriteAllText(path, name)
        Return path
    End Function

    ''' <summary>Writes a mono WAV at 8000 Hz whose first half is loud and second half silent.</summary>
    Public Function MakeWave(name As String, seconds As Double) As String
        Dim path As String = IO.Path.Combine(Folder, name)
        Using writer As New NAudio.Wave.WaveFileWriter(path, New NAudio.Wave.WaveFormat(8000, 16, 1))
            For i As Integer = 0 To CInt(8000 * seconds) - 1
                writer.WriteSample(If(i < 4000 * seconds, CSng(0.9 * Math.Sin(i / 4.0)), 0F))
            Next
        End Using
        Return path
    End Function

    ''' <summary>Expands the tree from the drive root down to path, as a user opens folder after folder.</summary>
    Public Function Reach(tree As TreeView, path As String) As TreeNode
        Dim node As TreeNode = tree.Nodes("/")
        Dim sofar As String = ""
        For Each part As String In path.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            node.Expand()
            sofar &= "/" & part
            node = node.Nodes(sofar)
        Next
        Return node
    End Function

    ''' <summary>Selects a folder in the left tree, which lists its files, and gives the list the focus.</summary>
    Public Sub Open(folderPath As String)
        Form.srcTree.SelectedNode = Reach(Form.srcTree, folderPath)
        Form.fileList.Focus()
        Pump()
    End Sub

    Public Sub SelectFiles(ParamArray names As String())
        For Each item As ListViewItem In Form.fileList.Items
            item.Selected = names.Contains(item.Text)
        Next
    End Sub

    Public Function Listed() As String()
        Return (From item As ListViewItem In Form.fileList.Items Select item.Text Order By Text).ToArray()
    End Function

    ''' <summary>Calls a handler of target (Form1 or a dialog) as its control's event does.</summary>
    Public Sub Raise(target As Object, handler As String, sender As Object, e As EventArgs)
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, {sender, e})
    End Sub

    Public Sub KeyUp(handler As String, sender As Object, key As Keys)
        Raise(Form, handler, sender, New KeyEventArgs(key))
    End Sub

    Public Sub KeyPress(target As Object, handler As String, sender As Object, key As Char)
        Raise(target, handler, sender, New KeyPressEventArgs(key))
    End Sub

    ''' <summary>Runs action and closes the message box it shows, if any; returns that box's text.</summary>
    Public Function Answer(action As Action) As String
        Dim text As String = Nothing
        Using closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        For Each box As Form In Application.OpenForms
                                            If box.GetType().Name = "MessageBoxForm" Then
                                                text = CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                                                box.Close()
                                                Exit For
                                            End If
                                        Next
                                    End Sub
            closer.Start()
            action()
        End Using
        Return text
    End Function

    Public Sub Pump(Optional until As Func(Of Boolean) = Nothing, Optional seconds As Double = 10)
        Dim limit As Date = Date.Now.AddSeconds(seconds)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop Until If(until Is Nothing, True, until()) Or Date.Now > limit
    End Sub

    ''' <summary>Waits until a move, copy or undo has finished and the list is enabled again.</summary>
    Public Sub AwaitWork()
        Pump(Function() Form.fileList.Enabled, 20)
        Assert.True(Form.fileList.Enabled)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If IO.Directory.Exists(Folder) Then IO.Directory.Delete(Folder, True)
    End Sub
End Class

''' <summary>
''' Under load, Mono's WinForms at times failed to open the X display (5 of 30 runs); its type
''' initializer then fails for good, the UI thread ends and the tests wait for ever. With a
''' connection opened here first and kept open, it has not failed (0 of 60 runs).
''' </summary>
Friend Class X11
    <Runtime.InteropServices.DllImport("libX11.so.6")>
    Private Shared Function XOpenDisplay(name As IntPtr) As IntPtr
    End Function

    Public Shared Sub AwaitDisplay()
        For tries As Integer = 1 To 50
            If XOpenDisplay(IntPtr.Zero) <> IntPtr.Zero Then Return
            Threading.Thread.Sleep(100)
        Next
    End Sub
End Class
