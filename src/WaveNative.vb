Namespace WaveNative

    ''' <summary>
    ''' The winmm wave input calls, as Windows declares them.
    ''' </summary>
    Public Class WaveNative

        ''' <summary>
        ''' Passed as the device to waveInOpen, it lets the system choose the default input.
        ''' </summary>
        Public Const WAVE_MAPPER As Integer = -1
        ''' <summary>
        ''' The driver sets this bit in dwFlags once it has filled a buffer; RecordLoop polls for
        ''' it.
        ''' </summary>
        Public Const WHDR_DONE As Integer = 1

        ''' <summary>
        ''' Sequential layout keeps the fields in the order and sizes of the native structure; for
        ''' plain PCM, cbSize stays 0.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential)> _
        Public Structure WAVEFORMATEX
            Public wFormatTag As Short
            Public nChannels As Short
            Public nSamplesPerSec As Integer
            Public nAvgBytesPerSec As Integer
            Public nBlockAlign As Short
            Public wBitsPerSample As Short
            Public cbSize As Short
        End Structure

        <StructLayout(LayoutKind.Sequential)> _
        Public Structure WAVEHDR
            ''' <summary>
            ''' The pointer-sized fields are IntPtr, so the structure has its native size in both
            ''' 32-bit and 64-bit processes.
            ''' </summary>
            Public lpData As IntPtr
            Public dwBufferLength As Integer
            Public dwBytesRecorded As Integer
            Public dwUser As IntPtr
            Public dwFlags As Integer
            Public dwLoops As Integer
            Public lpNext As IntPtr
            Public reserved As IntPtr
        End Structure

        <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)> _
        Public Structure WAVEINCAPS
            Public wMid As Short
            Public wPid As Short
            Public vDriverVersion As Integer
            ''' <summary>
            ''' A fixed inline buffer of 32 characters, Unicode as the CharSet says, as in the
            ''' native structure.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=32)> Public szPname As String
            Public dwFormats As Integer
            Public wChannels As Short
            Public wReserved1 As Short
        End Structure

        Public Declare Function waveInGetNumDevs Lib "winmm.dll" () As Integer
        Public Declare Unicode Function waveInGetDevCaps Lib "winmm.dll" Alias "waveInGetDevCapsW" (ByVal uDeviceID As IntPtr, ByRef pwic As WAVEINCAPS, ByVal cbwic As Integer) As Integer
        ''' <summary>
        ''' An fdwOpen of 0 asks for no callback; RecordLoop learns of full buffers by polling
        ''' WHDR_DONE instead.
        ''' </summary>
        Public Declare Function waveInOpen Lib "winmm.dll" (ByRef phwi As IntPtr, ByVal uDeviceID As Integer, ByRef pwfx As WAVEFORMATEX, ByVal dwCallback As IntPtr, ByVal dwInstance As IntPtr, ByVal fdwOpen As Integer) As Integer
        Public Declare Function waveInPrepareHeader Lib "winmm.dll" (ByVal hwi As IntPtr, ByVal pwh As IntPtr, ByVal cbwh As Integer) As Integer
        Public Declare Function waveInUnprepareHeader Lib "winmm.dll" (ByVal hwi As IntPtr, ByVal pwh As IntPtr, ByVal cbwh As Integer) As Integer
        Public Declare Function waveInAddBuffer Lib "winmm.dll" (ByVal hwi As IntPtr, ByVal pwh As IntPtr, ByVal cbwh As Integer) As Integer
        Public Declare Function waveInStart Lib "winmm.dll" (ByVal hwi As IntPtr) As Integer
        Public Declare Function waveInReset Lib "winmm.dll" (ByVal hwi As IntPtr) As Integer
        Public Declare Function waveInClose Lib "winmm.dll" (ByVal hwi As IntPtr) As Integer

        ' The names of the system's wave input devices.
        Public Shared Function GetDevNames() As String()
            ' With no devices the upper bound is -1 and the array is empty.
            Dim names(waveInGetNumDevs() - 1) As String
            For i As Integer = 0 To names.Length - 1
                Dim caps As New WAVEINCAPS
                waveInGetDevCaps(New IntPtr(i), caps, Marshal.SizeOf(caps))
                names(i) = caps.szPname
            Next
            Return names
        End Function

    End Class

    ''' <summary>
    ''' Records 44100 Hz, 16 bit, mono from a wave input device and keeps the last 30 seconds.
    ''' </summary>
    Public Class WaveReader

        Const SampleRate As Integer = 44100
        ''' <summary>
        ''' 1764 bytes are 882 16-bit mono samples, which is 20 ms at 44100 Hz.
        ''' </summary>
        Const BufferBytes As Integer = 1764 ' 20 ms
        ReadOnly HeaderSize As Integer = Marshal.SizeOf(GetType(WaveNative.WAVEHDR))

        Dim hWaveIn As IntPtr
        ''' <summary>
        ''' Eight buffers, so about 160 ms of audio can be queued with the driver.
        ''' </summary>
        ReadOnly Headers(7) As IntPtr
        Dim RecordThread As Threading.Thread
        Dim Recording As Boolean

        ''' <summary>
        ''' A ring of 44100 * 30 = 1,323,000 samples; sample number p lives at p Mod its length.
        ''' </summary>
        ReadOnly Samples(SampleRate * 30 - 1) As Short
        Dim SampleCount As Long ' samples recorded since the program started
        Dim StartPoint As Long
        Dim Level As Double

        Public ReadOnly Property RecordingInputIsActive() As Boolean
            Get
                Return Recording
            End Get
        End Property

        ' The input level on a log scale: 0 at -60 dB and below, 1 at full scale. It falls by at
        ' most 2 per second, so it stays up across the short gaps inside one spoken phrase.
        Public ReadOnly Property VuMeterLog() As Double
            Get
                Return Level
            End Get
        End Property

        ' device -1 is the system's default input (WAVE_MAPPER); while recording, it restarts there.
        Public Sub StartRecording(ByVal device As Integer)
            StopRecording()
            Dim format As New WaveNative.WAVEFORMATEX With {.wFormatTag = 1, .nChannels = 1, .nSamplesPerSec = SampleRate, _
                .nAvgBytesPerSec = SampleRate * 2, .nBlockAlign = 2, .wBitsPerSample = 16}
            ' If the device can't be opened, the method returns with Recording still False.
            If WaveNative.waveInOpen(hWaveIn, device, format, IntPtr.Zero, IntPtr.Zero, 0) <> 0 Then Return
            For i As Integer = 0 To Headers.Length - 1
                ' Data and headers live in unmanaged memory, since the driver writes to them after
                ' these calls return.
                Dim hdr As New WaveNative.WAVEHDR With {.lpData = Marshal.AllocHGlobal(BufferBytes), .dwBufferLength = BufferBytes}
                Headers(i) = Marshal.AllocHGlobal(HeaderSize)
                Marshal.StructureToPtr(hdr, Headers(i), False)
                WaveNative.waveInPrepareHeader(hWaveIn, Headers(i), HeaderSize)
                WaveNative.waveInAddBuffer(hWaveIn, Headers(i), HeaderSize)
            Next
            ' Set before the thread starts, or RecordLoop would exit at once.
            Recording = True
            WaveNative.waveInStart(hWaveIn)
            RecordThread = New Threading.Thread(AddressOf RecordLoop) With {.IsBackground = True}
            RecordThread.Start()
        End Sub

        Public Sub StopRecording()
            If Not Recording Then Return
            Recording = False
            ' Joining first means RecordLoop no longer reads or requeues headers once they are
            ' unprepared and freed.
            RecordThread.Join()
            ' waveInReset hands every queued buffer back before the headers are unprepared.
            WaveNative.waveInReset(hWaveIn)
            For Each h As IntPtr In Headers
                WaveNative.waveInUnprepareHeader(hWaveIn, h, HeaderSize)
                ' lpData is the structure's first field, so the pointer read at h is the data
                ' block, which is freed before its header.
                Marshal.FreeHGlobal(Marshal.ReadIntPtr(h))
                Marshal.FreeHGlobal(h)
            Next
            WaveNative.waveInClose(hWaveIn)
        End Sub

        ' The buffers come back in the order they were queued; each is read and queued again.
        Private Sub RecordLoop()
            Dim data(BufferBytes \ 2 - 1) As Short
            Dim n As Integer = 0
            Do While Recording
                Dim hdr As WaveNative.WAVEHDR = Marshal.PtrToStructure(Headers(n), GetType(WaveNative.WAVEHDR))
                If (hdr.dwFlags And WaveNative.WHDR_DONE) <> 0 Then
                    Marshal.Copy(hdr.lpData, data, 0, hdr.dwBytesRecorded \ 2)
                    AddSamples(data, hdr.dwBytesRecorded \ 2)
                    ' Clearing WHDR_DONE in the written-back header keeps this buffer from being
                    ' read twice before the driver fills it again.
                    hdr.dwFlags = hdr.dwFlags And Not WaveNative.WHDR_DONE
                    Marshal.StructureToPtr(hdr, Headers(n), False)
                    WaveNative.waveInAddBuffer(hWaveIn, Headers(n), HeaderSize)
                    n = (n + 1) Mod Headers.Length
                Else
                    ' 5 ms is well under the 20 ms a buffer holds, so a full buffer waits only
                    ' briefly.
                    Threading.Thread.Sleep(5)
                End If
            Loop
        End Sub

        Private Sub AddSamples(ByVal data As Short(), ByVal count As Integer)
            Dim sum As Double = 0
            ' GetBufferAsByteArray_FromStartPoint locks Samples too, so a copy never sees a
            ' half-written block.
            SyncLock Samples
                For i As Integer = 0 To count - 1
                    Samples(CInt(SampleCount Mod Samples.Length)) = data(i)
                    SampleCount += 1
                    sum += CDbl(data(i)) * data(i)
                Next
            End SyncLock
            Dim rms As Double = Math.Sqrt(sum / Math.Max(count, 1)) / 32768.0
            ' The decibels of the RMS are mapped from -60..0 to 0..1: RMS 0.1 is -20 dB and gives
            ' 1 - 20/60 = 0.67. The 0.000001 floor keeps Log10 away from 0.
            Dim v As Double = Math.Max(0, 1 + 20 * Math.Log10(Math.Max(rms, 0.000001)) / 60)
            ' The level falls by 2 per second of audio, so one 882-sample buffer takes off at most
            ' 0.04.
            Level = Math.Max(v, Level - 2.0 * count / SampleRate)
        End Sub

        Public Sub SetStartPoint()
            StartPoint = SampleCount
        End Sub

        Public Function GetMillisecFromStartPoint() As Integer
            ' 66150 samples after the start point are 1500 ms.
            Return CInt((SampleCount - StartPoint) * 1000 \ SampleRate)
        End Function

        ' The 16-bit samples from prestartMs before the start point up to now.
        Public Function GetBufferAsByteArray_FromStartPoint(ByVal prestartMs As Integer) As Byte()
            SyncLock Samples
                ' The copy starts prestartMs before the start point, but not before sample 0 and
                ' not further back than the 30 s the ring still holds: StartPoint 100000 and
                ' prestartMs 200 give 100000 - 8820 = 91180.
                Dim first As Long = Math.Max(Math.Max(0, StartPoint - prestartMs * SampleRate \ 1000), SampleCount - Samples.Length)
                ' Two bytes per sample; if first equals SampleCount, the array is empty.
                Dim bytes(CInt(SampleCount - first) * 2 - 1) As Byte
                For p As Long = first To SampleCount - 1
                    ' BitConverter gives each sample's two bytes in the machine's byte order.
                    BitConverter.GetBytes(Samples(CInt(p Mod Samples.Length))).CopyTo(bytes, CInt(p - first) * 2)
                Next
                Return bytes
            End SyncLock
        End Function

    End Class

End Namespace
