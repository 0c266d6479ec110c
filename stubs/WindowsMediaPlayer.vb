' Stand-in for the Windows Media Player ActiveX control (AxWMPLib, WMPLib), which needs COM and
' Windows. It plays nothing aloud: it opens the file to learn its real duration (AudioFile) and keeps
' the play position with the clock, with the states and events that Form1 reads. Only the members
' that Form1 and its designer use are here; settings, currentPlaylist and Ctlcontrols are the
' control itself.
Namespace WMPLib
    Public Enum WMPPlayState
        wmppsStopped = 1
        wmppsPaused = 2
        wmppsPlaying = 3
    End Enum

    ''' <summary>The open file: its duration in seconds and as "mm:ss".</summary>
    Public Class WMPMedia
        Public ReadOnly Property duration As Double

        Public Sub New(duration As Double)
            Me.duration = duration
        End Sub

        Public ReadOnly Property durationString As String
            Get
                Return AxWMPLib.AxWindowsMediaPlayer.ToClock(duration)
            End Get
        End Property
    End Class
End Namespace

Namespace AxWMPLib
    Public Class _WMPOCXEvents_PlayStateChangeEvent
        Public newState As Integer

        Public Sub New(newState As Integer)
            Me.newState = newState
        End Sub
    End Class

    Public Class AxWindowsMediaPlayer
        Inherits System.Windows.Forms.Control
        Implements System.ComponentModel.ISupportInitialize

        Public Event PlayStateChange(sender As Object, e As _WMPOCXEvents_PlayStateChangeEvent)

        Public Property OcxState As System.Windows.Forms.AxHost.State
        Public Property autoStart As Boolean = True
        Public ReadOnly Property currentMedia As WMPLib.WMPMedia
        Public ReadOnly Property playState As WMPLib.WMPPlayState = WMPLib.WMPPlayState.wmppsStopped
        Private FileURL As String = ""
        ' The position is StartPosition plus the time played since Clock was started.
        Private StartPosition As Double
        Private ReadOnly Clock As New Diagnostics.Stopwatch
        ' Notices the end of the file on the UI thread.
        Private WithEvents EndTimer As New System.Windows.Forms.Timer With {.Interval = 50}

        Public ReadOnly Property settings As AxWindowsMediaPlayer
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property currentPlaylist As AxWindowsMediaPlayer
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Ctlcontrols As AxWindowsMediaPlayer
            Get
                Return Me
            End Get
        End Property

        ''' <summary>Opens the file; a file that can't be read leaves currentMedia Nothing.</summary>
        Public Property URL As String
            Get
                Return FileURL
            End Get
            Set(value As String)
                clear()
                FileURL = value
                Try
                    Using file As New AudioFile(value)
                        _currentMedia = New WMPLib.WMPMedia(file.Duration)
                    End Using
                Catch ex As Exception
                    Return
                End Try
                If autoStart Then play()
            End Set
        End Property

        Public Property currentPosition As Double
            Get
                Return Math.Min(StartPosition + Clock.Elapsed.TotalSeconds, If(currentMedia Is Nothing, 0, currentMedia.duration))
            End Get
            Set(value As Double)
                StartPosition = value
                If Clock.IsRunning Then Clock.Restart() Else Clock.Reset()
            End Set
        End Property

        Public ReadOnly Property currentPositionString As String
            Get
                Return ToClock(currentPosition)
            End Get
        End Property

        Public Sub play()
            If currentMedia Is Nothing Or playState = WMPLib.WMPPlayState.wmppsPlaying Then Return
            Clock.Start()
            EndTimer.Start()
            SetState(WMPLib.WMPPlayState.wmppsPlaying)
        End Sub

        Public Sub pause()
            If playState <> WMPLib.WMPPlayState.wmppsPlaying Then Return
            Clock.Stop()
            EndTimer.Stop()
            SetState(WMPLib.WMPPlayState.wmppsPaused)
        End Sub

        ''' <summary>Stops and closes the file.</summary>
        Public Sub clear()
            [stop]()
            FileURL = ""
            _currentMedia = Nothing
        End Sub

        Private Sub [stop]()
            EndTimer.Stop()
            Clock.Reset()
            StartPosition = 0
            SetState(WMPLib.WMPPlayState.wmppsStopped)
        End Sub

        Private Sub EndTimer_Tick(sender As Object, e As EventArgs) Handles EndTimer.Tick
            If currentPosition >= currentMedia.duration Then [stop]()
        End Sub

        Private Sub SetState(state As WMPLib.WMPPlayState)
            If state = playState Then Return
            _playState = state
            RaiseEvent PlayStateChange(Me, New _WMPOCXEvents_PlayStateChangeEvent(state))
        End Sub

        Friend Shared Function ToClock(seconds As Double) As String
            Return TimeSpan.FromSeconds(Math.Floor(seconds)).ToString("mm\:ss")
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then EndTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace
