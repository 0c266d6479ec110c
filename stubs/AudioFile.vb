' Part of the stand-ins in stubs/: reads an audio file for the Windows Media Player stand-in (its
' duration) and the BASS replacement (its samples). WAV and AIFF are decoded by NAudio.Core, MP3 by
' NLayer; any other file throws, and the callers treat it as unreadable.
Friend Class AudioFile
    Implements IDisposable

    Public ReadOnly Duration As Double
    Public ReadOnly SampleRate As Integer
    Public ReadOnly Channels As Integer
    Private ReadOnly Source As IDisposable
    Private ReadOnly ReadSamples As Func(Of Single(), Integer, Integer, Integer)

    Public Sub New(path As String)
        Dim extension As String = IO.Path.GetExtension(path).ToLowerInvariant()
        Select Case extension
            Case ".mp3"
                Dim mp3 As New NLayer.MpegFile(path)
                Source = mp3
                Duration = mp3.Duration.TotalSeconds
                SampleRate = mp3.SampleRate
                Channels = mp3.Channels
                ReadSamples = AddressOf mp3.ReadSamples
            Case ".wav", ".aiff", ".aif"
                Dim wave As NAudio.Wave.WaveStream
                If extension = ".wav" Then
                    wave = New NAudio.Wave.WaveFileReader(path)
                Else
                    wave = New NAudio.Wave.AiffFileReader(path)
                End If
                Source = wave
                Duration = wave.TotalTime.TotalSeconds
                SampleRate = wave.WaveFormat.SampleRate
                Channels = wave.WaveFormat.Channels
                ReadSamples = AddressOf NAudio.Wave.WaveExtensionMethods.ToSampleProvider(wave).Read
            Case Else
                Throw New NotSupportedException("Unsupported audio file: " & path)
        End Select
    End Sub

    ''' <summary>Fills buffer from offset with interleaved samples from -1 to 1; returns how many, 0 at the end.</summary>
    Public Function Read(buffer As Single(), offset As Integer, count As Integer) As Integer
        Return ReadSamples(buffer, offset, count)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Source.Dispose()
    End Sub
End Class
