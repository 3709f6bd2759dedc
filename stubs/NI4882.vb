' Stand-in for National Instruments' NI-488.2 .NET library (the GPIB driver): no board is here.
' A Device writes to and reads from the files of StubFiles, named GPIB<board>-<address>.
Namespace NationalInstruments.NI4882
    Public Enum TimeoutValue
        T10s = 13
    End Enum

    Public Class GpibException
        Inherits System.Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class Device
        Implements System.IDisposable
        Private ReadOnly name As String
        Public Property IOTimeout As TimeoutValue

        Public Sub New(boardNumber As Integer, primaryAddress As Byte)
            name = "GPIB" & boardNumber & "-" & primaryAddress
        End Sub

        Public Sub Clear()
        End Sub

        Public Sub Dispose() Implements System.IDisposable.Dispose
        End Sub

        Public Sub Write(data As String)
            StubFiles.AppendLine(name, data)
        End Sub

        Public Function ReadString() As String
            Dim reply As String = StubFiles.NextReply(name)
            If reply Is Nothing Then Throw New GpibException("Timeout: no reply from " + name)
            Return reply
        End Function
    End Class
End Namespace
