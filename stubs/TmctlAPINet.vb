' Stand-in for Yokogawa's TMCTL .NET library (the Ethernet path of the power analyzers): no network
' instrument is here. A connection writes to and reads from the files of StubFiles, named
' TMCTL-<address>. Each call returns 0 on success, as the library does.
Imports System.Collections.Generic
Imports System.Text

Namespace TmctlAPINet
    Public Class TMCTL
        Private Shared ReadOnly connections As New Dictionary(Of Integer, String)
        Private Shared lastId As Integer = 0

        Public Function Initialize(wire As Integer, address As String, ByRef id As Integer) As Integer
            SyncLock connections
                lastId += 1
                id = lastId
                connections(id) = "TMCTL-" + address
            End SyncLock
            Return 0
        End Function

        Public Function SetTerm(id As Integer, eos As Integer, eot As Integer) As Integer
            Return If(connections.ContainsKey(id), 0, 1)
        End Function

        Public Function SetTimeout(id As Integer, timeout As Integer) As Integer
            Return If(connections.ContainsKey(id), 0, 1)
        End Function

        Public Function Send(id As Integer, message As String) As Integer
            If Not connections.ContainsKey(id) Then Return 1
            StubFiles.AppendLine(connections(id), message)
            Return 0
        End Function

        Public Function Receive(id As Integer, buffer As StringBuilder, length As Integer, ByRef receivedLength As Integer) As Integer
            If Not connections.ContainsKey(id) Then Return 1
            Dim reply As String = StubFiles.NextReply(connections(id))
            If reply Is Nothing Then Return 1
            If reply.Length > length Then reply = reply.Substring(0, length)
            buffer.Append(reply)
            receivedLength = reply.Length
            Return 0
        End Function

        Public Function Finish(id As Integer) As Integer
            SyncLock connections
                Return If(connections.Remove(id), 0, 1)
            End SyncLock
        End Function
    End Class
End Namespace
