Imports NationalInstruments.NI4882

''' <summary>
''' The Fluke 5500 multifunction calibrator. The 5520 and 5730 take the same output commands.
''' </summary>
Public Class Fluke5500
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

    ''' <summary>
    ''' Builds the output command. For example, primary 10 V, secondary 60 Hz and altCommand ";OPER"
    ''' give "OUT 10 V, 60 Hz;OPER". A command holding "*" is sent on its own, and with no primary
    ''' unit only the alt command is sent.
    ''' </summary>
    Public Sub ExecuteSFCommand(sf As Form1.StdFunc)
        Dim strCom As String = ""
        If sf.altCommand.Contains("*") Then
            strCom = sf.altCommand
        Else
            If sf.primaryUnit <> "" Then
                strCom = "OUT " + sf.primaryVal.ToString + " " + sf.primaryUnit
                If sf.secondaryUnit <> "" Then
                    strCom = strCom + ", " + sf.secondaryVal.ToString + " " + sf.secondaryUnit
                End If
            End If
            strCom = strCom + sf.altCommand
        End If
        SendMessage(strCom)
    End Sub

    Public Sub SendMessage(msg As String)
        myDevice.Write(msg)
    End Sub
End Class
