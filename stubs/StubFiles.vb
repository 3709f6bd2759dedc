' Stand-in for the bench's instruments, used by the NI-488.2 and TMCTL stand-ins: there are no
' devices here. Each device has a transcript file (<device>.log) that gets every message sent to it,
' and a reply file (<device>.replies) whose lines are its answers, in the folder named by the
' environment variable INSTRUMENT_STUB_DIR (the current directory when it is unset).
Imports System
Imports System.Collections.Generic
Imports System.IO

Friend Module StubFiles
    Private ReadOnly positions As New Dictionary(Of String, Integer)

    Private Function DevicePath(device As String, extension As String) As String
        Dim folder As String = Environment.GetEnvironmentVariable("INSTRUMENT_STUB_DIR")
        If String.IsNullOrEmpty(folder) Then folder = Directory.GetCurrentDirectory()
        Return Path.Combine(folder, device + extension)
    End Function

    Public Sub AppendLine(device As String, message As String)
        SyncLock positions
            File.AppendAllText(DevicePath(device, ".log"), message + vbLf)
        End SyncLock
    End Sub

    ''' <summary>
    ''' The next line of the device's reply file, ended by a line feed; the last line repeats once
    ''' the others are used. Nothing when the device has no replies.
    ''' </summary>
    Public Function NextReply(device As String) As String
        Dim replyPath As String = DevicePath(device, ".replies")
        SyncLock positions
            If Not File.Exists(replyPath) Then Return Nothing
            Dim lines As String() = File.ReadAllLines(replyPath)
            If lines.Length = 0 Then Return Nothing
            Dim index As Integer = 0
            positions.TryGetValue(replyPath, index)
            positions(replyPath) = index + 1
            Return lines(Math.Min(index, lines.Length - 1)) + vbLf
        End SyncLock
    End Function
End Module
