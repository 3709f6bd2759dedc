' Wraps one GPIB instrument on board 0 at the given address, clearing it when constructed, and
' builds a single command string from a Form1.StdFunc which it writes to the device.
Imports NationalInstruments.NI4882

Public Class HP3458
    Private myDevice As Device

    Public Sub New(address As Byte)

        myDevice = New Device(0, address)
        myDevice.IOTimeout = TimeoutValue.T10s
        Try
            myDevice.Clear()
        Catch ex As System.InvalidOperationException
            MsgBox(ex.Message)
        End Try


    End Sub

    Public Sub ExecuteSFCommand(sf As Form1.StdFunc)
        Dim strCom As String
        strCom = ""

        'handle if unit is not present (F, Hz, etc)
        If (sf.primaryUnit <> "") Then
            strCom = strCom + "DCV " + sf.primaryVal.ToString
        End If
        'parse special commands
        If (sf.altCommand <> "") Then
            If strCom <> "" Then
                strCom = strCom + "; " + sf.altCommand
            Else
                strCom = sf.altCommand
            End If
        End If
        SendMessage(strCom)
    End Sub
    Public Sub SendMessage(msg As String)
        myDevice.Write(msg)
    End Sub
End Class
