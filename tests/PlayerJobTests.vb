Imports WMPLib

''' <summary>Play, pause, seek, position, waveform and close, through the player stand-in and the BASS replacement.</summary>
Public Class PlayerJobTests
    Inherits Driver

    ''' <summary>Opens the folder of a 2-second file, loud in its first half, and clicks the file.
    ''' The WAV is written here, the MP3 (MPEG-2, 22.05 kHz) ships with the tests.</summary>
    Private Sub PlayWave(Optional seconds As Double = 2, Optional name As String = "loop.wav")
        ' A name ending in .mp3 is copied from the test binaries' base directory into the test
        ' folder. Any other name goes to MakeWave with the requested length, and the match is
        ' case-sensitive, so LOOP.WAV takes this second path.
        If name.EndsWith(".mp3") Then
            IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name), IO.Path.Combine(Folder, name))
        Else
            MakeWave(name, seconds)
        End If
        Open(Folder)
        SelectFiles(name)
        ' The form's fileList_MouseClick handler is raised by name with a single left click at (5,
        ' 5). It comes after SelectFiles, so the click acts on the file just selected.
        Raise(Form, "fileList_MouseClick", Form.fileList, New MouseEventArgs(MouseButtons.Left, 1, 5, 5, 0))
    End Sub

    <Fact>
    Public Sub ClickingAFilePlaysItAndShowsItsName()
        Run(Sub()
                ' The upper-case name checks that the shown name keeps its case and drops the
                ' extension: LOOP.WAV must display as LOOP.
                PlayWave(name:="LOOP.WAV")
                Assert.Equal(WMPPlayState.wmppsPlaying, Form.AxWindowsMediaPlayer1.playState)
                Assert.Equal("LOOP", Form.fileName.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub ArrowKeyUpPlaysTheNewlySelectedFile()
        MakeWave("a.wav", 1)
        MakeWave("b.wav", 1)
        Run(Sub()
                Open(Folder)
                SelectFiles("b.wav")
                ' With b.wav already selected, releasing Down must play that selection, so the URL
                ' is b.wav's full path inside Folder.
                KeyUp("fileList_KeyUp", Form.fileList, Keys.Down)
                Assert.Equal(IO.Path.Combine(Folder, "b.wav"), Form.AxWindowsMediaPlayer1.URL)
                Assert.Equal(WMPPlayState.wmppsPlaying, Form.AxWindowsMediaPlayer1.playState)
            End Sub)
    End Sub

    <Fact>
    Public Sub SpacePausesAndResumes()
        Run(Sub()
                PlayWave()
                KeyUp("fileList_KeyUp", Form.fileList, Keys.Space)
                Assert.Equal(WMPPlayState.wmppsPaused, Form.AxWindowsMediaPlayer1.playState)
                Dim held As Double = Form.AxWindowsMediaPlayer1.Ctlcontrols.currentPosition
                ' The condition never holds, so this only waits 0.2 seconds. While paused, the
                ' position read before the wait must be unchanged after it.
                Pump(Function() False, 0.2)
                Assert.Equal(held, Form.AxWindowsMediaPlayer1.Ctlcontrols.currentPosition)
                KeyUp("fileList_KeyUp", Form.fileList, Keys.Space)
                Assert.Equal(WMPPlayState.wmppsPlaying, Form.AxWindowsMediaPlayer1.playState)
            End Sub)
    End Sub

    <Fact>
    Public Sub ClickingTheWaveformSeeksAndMovesTheCursor()
        Run(Sub()
                PlayWave()
                ' On the 2-second file a click at a quarter of the width maps to 0.5 s. The
                ' assertion compares to one decimal place.
                Dim quarter As Integer = Form.WaveFormDisplay.Width \ 4
                Raise(Form, "WaveFormDisplay_MouseDown", Form.WaveFormDisplay, New MouseEventArgs(MouseButtons.Left, 1, quarter, 10, 0))
                Assert.Equal(0.5, Form.AxWindowsMediaPlayer1.Ctlcontrols.currentPosition, 1)
                ' The cursor line is placed in the form's coordinates, so its Left is the
                ' display's Left plus the click's x.
                Assert.Equal(Form.WaveFormDisplay.Left + quarter, Form.line.Left)
            End Sub)
    End Sub

    <Fact>
    Public Sub TimerTickShowsPositionAndDuration()
        Run(Sub()
                PlayWave()
                Raise(Form, "timer_Tick", Form.timer, EventArgs.Empty)
                ' One tick right after playback starts shows position and duration as mm:ss, which
                ' is 00:00 / 00:02 for this file.
                Assert.Equal("00:00 / 00:02", Form.stats.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub PlayingToTheEndStopsTheTimerAndReturnsTheCursor()
        Run(Sub()
                ' A 0.3-second file ends well inside the 3-second pump limit. At the end the
                ' position is back at 0, the timer is off and the cursor is at the display's left
                ' edge.
                PlayWave(0.3)
                Pump(Function() Form.AxWindowsMediaPlayer1.playState = WMPPlayState.wmppsStopped, 3)
                Assert.Equal(0, Form.AxWindowsMediaPlayer1.Ctlcontrols.currentPosition)
                Assert.False(Form.timer.Enabled)
                Assert.Equal(Form.WaveFormDisplay.Left, Form.line.Left)
            End Sub)
    End Sub

    <Theory>
    <InlineData("loop.wav")>
    <InlineData("loud-then-silent.mp3")>
    Public Sub SelectingAFileReadsItsDurationAndDrawsItsWaveform(name As String)
        Run(Sub()
                PlayWave(name:=name)
                ' The range leaves slack around 2 seconds for both the WAV and the MP3.
                Assert.InRange(Form.AxWindowsMediaPlayer1.currentMedia.duration, 1.95, 2.1)
                ' The image is waited for rather than read at once.
                Pump(Function() Form.WaveFormDisplay.BackgroundImage IsNot Nothing)
                Dim image As Bitmap = Form.WaveFormDisplay.BackgroundImage
                Dim background As Integer = Color.WhiteSmoke.ToArgb()
                Assert.Equal(Form.WaveFormDisplay.Size, image.Size)
                ' The file is loud only in its first half. A quarter of the way across, something
                ' is drawn over the WhiteSmoke background; three quarters across, the pixel is
                ' still background.
                Assert.NotEqual(background, image.GetPixel(image.Width \ 4, image.Height \ 4).ToArgb())
                Assert.Equal(background, image.GetPixel(image.Width * 3 \ 4, image.Height \ 4).ToArgb())
            End Sub)
    End Sub

    <Fact>
    Public Sub ClosingTheWindowFreesBass()
        Dim wave As String = MakeWave("loop.wav", 1)
        Run(Sub() Form.Close())
        ' Once the form has closed, starting a new WaveForm render on the file must fail. The test
        ' takes that as BASS having been freed.
        Assert.False(New Un4seen.Bass.Misc.WaveForm(wave, Nothing, Nothing).RenderStart(False, Un4seen.Bass.BASSFlag.BASS_DEFAULT))
    End Sub
End Class
