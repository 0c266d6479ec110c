' Replacement for the BASS audio library as Form1 calls it through Bass.Net (Un4seen.Bass,
' Un4seen.Bass.Misc), which no package registry serves. Only what Form1 calls is here: BASS_Init
' makes decoding possible, and WaveForm reads a file through AudioFile (NAudio.Core and NLayer) into
' one peak a frame and draws them. Nothing is played and no licence key is checked.

Namespace Un4seen.Bass
    Public Enum BASSInit
        BASS_DEVICE_DEFAULT = 0
    End Enum

    Public Enum BASSFlag
        BASS_DEFAULT = 0
    End Enum

    Public Class BassNet
        Friend Shared Email As String
        Friend Shared Key As String

        ''' <summary>Keeps what it is given; nothing is checked.</summary>
        Public Shared Sub Registration(email As String, key As String)
            BassNet.Email = email
            BassNet.Key = key
        End Sub
    End Class

    Public Class Bass
        Friend Shared Initialized As Boolean

        ''' <summary>Any device, 0 (no sound) among them, makes decoding possible.</summary>
        Public Shared Function BASS_Init(device As Integer, freq As Integer, flags As BASSInit, win As IntPtr) As Boolean
            ' The freq, flags and win arguments are ignored in this stub, whereas the real
            ' BASS_Init uses them to set up the output device; here it only sets the Initialized
            ' flag that RenderStart checks.
            Initialized = True
            Return True
        End Function

        ''' <summary>Nothing plays, so there is nothing to stop.</summary>
        Public Shared Function BASS_Stop() As Boolean
            Return Initialized
        End Function

        Public Shared Function BASS_Free() As Boolean
            Initialized = False
            Return True
        End Function
    End Class
End Namespace

Namespace Un4seen.Bass.Misc
    Public Delegate Sub WAVEFORMPROC(framesDone As Integer, framesTotal As Integer, elapsedTime As TimeSpan, finished As Boolean)

    Public Class WaveForm
        Public Enum WAVEFORMDRAWTYPE
            Mono = 1
        End Enum

        Public Property FrameResolution As Double = 0.02
        ''' <summary>
        ''' CallbackFrequency is stored but never read in this stub; in Bass.Net it sets how many
        ''' milliseconds apart the WAVEFORMPROC is called while rendering, whereas Render here calls
        ''' it only when done.
        ''' </summary>
        Public Property CallbackFrequency As Integer
        Public Property ColorBackground As Color = Color.Black
        Public Property ColorLeft As Color = Color.Green
        Public Property ColorLeftEnvelope As Color = Color.Gray
        Public Property DrawGradient As Boolean
        Public Property DrawCenterLine As Boolean = True
        Public Property DrawWaveForm As WAVEFORMDRAWTYPE = WAVEFORMDRAWTYPE.Mono
        Private ReadOnly FileName As String
        Private ReadOnly Proc As WAVEFORMPROC
        Private ReadOnly Win As System.Windows.Forms.Control
        ' One peak (0 to 1) a frame, set once the whole file is read.
        Private Peaks As Single() = {}
        Private Rendering As Boolean
        Private Stopped As Boolean

        Public Sub New()
        End Sub

        Public Sub New(fileName As String, proc As WAVEFORMPROC, win As System.Windows.Forms.Control)
            Me.FileName = fileName
            Me.Proc = proc
            Me.Win = win
        End Sub

        Public ReadOnly Property IsRenderingInProgress As Boolean
            Get
                Return Rendering
            End Get
        End Property

        ''' <summary>Reads the file, on a worker thread when background, then calls the
        ''' WAVEFORMPROC once on the control's thread. False where BASS is not initialised or the file
        ''' can't be read.</summary>
        Public Function RenderStart(background As Boolean, flags As BASSFlag) As Boolean
            If Not Bass.Initialized Or Rendering Then Return False
            Dim file As AudioFile
            Try
                file = New AudioFile(FileName)
            Catch ex As Exception
                Return False
            End Try
            Rendering = True
            Stopped = False
            If background Then
                Dim worker As New Threading.Thread(Sub() Render(file)) With {.IsBackground = True}
                worker.Start()
            Else
                Render(file)
            End If
            Return True
        End Function

        Public Sub RenderStop()
            Stopped = True
            Rendering = False
        End Sub

        Private Sub Render(file As AudioFile)
            Dim started As Date = Date.Now
            Dim frameLength As Integer = Math.Max(1, CInt(file.SampleRate * FrameResolution)) * file.Channels
            Dim found As New List(Of Single)
            Dim buffer(frameLength - 1) As Single
            Using file
                Do Until Stopped
                    Dim count As Integer = 0, read As Integer
                    Do
                        read = file.Read(buffer, count, frameLength - count)
                        count += read
                    Loop While read > 0 And count < frameLength
                    If count = 0 Then Exit Do
                    Dim peak As Single = 0
                    For i As Integer = 0 To count - 1
                        peak = Math.Max(peak, Math.Abs(buffer(i)))
                    Next
                    found.Add(Math.Min(peak, 1))
                Loop
            End Using
            If Stopped Then Return
            Peaks = found.ToArray()
            Dim finish As Action = Sub()
                                       If Stopped Then Return
                                       Rendering = False
                                       Proc(Peaks.Length, Peaks.Length, Date.Now - started, True)
                                   End Sub
            If Win IsNot Nothing AndAlso Win.InvokeRequired Then Win.BeginInvoke(finish) Else finish()
        End Sub

        ''' <summary>Draws frames frameStart to frameEnd (-1 and -1: all) into a bitmap of that size.</summary>
        Public Function CreateBitmap(width As Integer, height As Integer, frameStart As Integer, frameEnd As Integer, highQuality As Boolean) As Bitmap
            If frameStart < 0 Then frameStart = 0
            If frameEnd < 0 Or frameEnd >= Peaks.Length Then frameEnd = Peaks.Length - 1
            Dim bitmap As New Bitmap(width, height)
            Dim middle As Single = height / 2.0F
            Using g As Graphics = Graphics.FromImage(bitmap), envelope As New Pen(ColorLeftEnvelope)
                g.Clear(ColorBackground)
                If highQuality Then g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                Dim fill As Brush
                If DrawGradient Then
                    Dim gradient As New Drawing2D.LinearGradientBrush(New Rectangle(0, 0, width, height), ColorBackground, ColorLeft, Drawing2D.LinearGradientMode.Vertical)
                    gradient.SetBlendTriangularShape(0.5F)
                    fill = gradient
                Else
                    fill = New SolidBrush(ColorLeft)
                End If
                Dim frames As Integer = frameEnd - frameStart + 1
                For x As Integer = 0 To width - 1
                    If frames <= 0 Then Exit For
                    Dim first As Integer = frameStart + CLng(x) * frames \ width
                    Dim last As Integer = Math.Max(first, frameStart + CLng(x + 1) * frames \ width - 1)
                    Dim peak As Single = 0
                    For frame As Integer = first To last
                        peak = Math.Max(peak, Peaks(frame))
                    Next
                    Dim reach As Single = peak * middle
                    If reach > 0 Then
                        g.FillRectangle(fill, x, middle - reach, 1, 2 * reach)
                        g.DrawLine(envelope, x, middle - reach, x + 1, middle - reach)
                        g.DrawLine(envelope, x, middle + reach, x + 1, middle + reach)
                    End If
                Next
                If DrawCenterLine Then g.DrawLine(envelope, 0, middle, width, middle)
                fill.Dispose()
            End Using
            Return bitmap
        End Function
    End Class
End Namespace
