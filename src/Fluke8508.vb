Imports NationalInstruments.NI4882

Public Class Fluke8508

    ''' <summary>
    ''' GPIB handle on board 0 at the given address, created once in the constructor and used for
    ''' every write and read in this class.
    ''' </summary>
    Private myDevice As Device

    Public Sub New(ByVal address As Byte)
        myDevice = New Device(0, address)
        myDevice.IOTimeout = TimeoutValue.T10s

        Try
            ' An InvalidOperationException from the clear is only shown to the user, so the object
            ' is still built and later calls go to the uncleared device.
            myDevice.Clear()
        Catch ex As InvalidOperationException
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub ExecuteSFCommand(sf As Form1.StdFunc)
        Dim outMsg As String = ""
        Dim needsZeroCheck As Boolean = False

        ' A command holding TRG_SRCE, ZERO? or any "*" is sent verbatim with no unit scaling; only
        ' ZERO? also waits for a reply.
        If sf.altCommand.Contains("TRG_SRCE") Or sf.altCommand.Contains("ZERO?") Or sf.altCommand.Contains("*") Then
            outMsg = sf.altCommand
            If sf.altCommand.Contains("ZERO?") Then
                needsZeroCheck = True
            End If
        Else
            Dim unit As String = sf.primaryUnit
            Dim val As Decimal = sf.primaryVal
            Dim secondaryUnit As String = sf.secondaryUnit
            ' The "Normal Ohms" marker is dropped from what is sent; the function itself keeps it.
            Dim altCommand As String = sf.altCommand
            ' For a frequency reading the secondary unit and value become the measured quantity,
            ' and secondaryUnit becomes "Hz" so the AC branch is chosen below; e.g. primary "Hz",
            ' secondary "mV" sends "ACV " plus the scaled secondary value.
            If unit.Contains("Hz") Then
                unit = secondaryUnit
                val = sf.secondaryVal
                secondaryUnit = "Hz"
            End If
            Dim unitBase As String = unit.Last()

            ' Only the first character is read as a prefix, so a bare "V" or "A" leaves the
            ' multiplier at 1; e.g. unit "mV" with value 250 gives 0.001 × 250 = 0.250, sent as
            ' "DCV 0.250".
            Dim prefix As Char = unit.First
            Dim multiplier As Decimal = 1
            Select Case prefix
                Case "u"
                    multiplier = 0.000001D
                Case "m"
                    multiplier = 0.001D
                Case "k"
                    multiplier = 1000
                Case "M"
                    multiplier = 1000000

            End Select

            ' If the last character matches no case, outMsg stays empty and only the number and
            ' altCommand are sent.
            Select Case unitBase
                Case "V"
                    If secondaryUnit.Contains("Hz") Then
                        outMsg = "ACV "
                    Else
                        outMsg = "DCV "
                    End If

                Case "A"
                    If secondaryUnit.Contains("Hz") Then
                        outMsg = "ACI "
                    Else
                        outMsg = "DCI "
                    End If
                Case "m"
                    If sf.altCommand.Contains("NormalOhms") Then
                        outMsg = "OHMS "
                        Dim index As Integer = sf.altCommand.IndexOf("NormalOhms")
                        ' When the marker is not at the start, the character before it is removed
                        ' too (11 characters); at the start only its 10 characters go.
                        If index > 0 Then
                            altCommand = sf.altCommand.Remove(index - 1, 11)
                        Else
                            altCommand = sf.altCommand.Remove(index, 10)
                        End If


                    Else
                        outMsg = "TRUE_OHMS "
                    End If
            End Select

            outMsg &= (multiplier * val).ToString()
            ' altCommand follows the number directly, with no separator added here.
            outMsg &= altCommand
        End If

        SendMessage(outMsg)

        If needsZeroCheck Then
            Dim keepGoing = True
            ' The first successful read ends the loop. A read that throws GpibException, such as a
            ' time-out from a meter that does not answer, stops the run with that error.
            ' A reply containing "1" means the zero failed.
            While keepGoing
                Try
                    If myDevice.ReadString().Contains("1") Then
                        MessageBox.Show("Zero failed on 8508")
                    End If
                    keepGoing = False
                Catch ex As GpibException
                    Throw
                End Try

            End While

        End If


    End Sub

    Public Sub SendMessage(msg As String)
        myDevice.Write(msg)
    End Sub

    Public Function Monitor() As String
        ' Trigger and reading request go out in one message, so a single reply carries the new
        ' reading.
        Dim msg As String = "*TRG;RDG?"
        Dim reply As String = Nothing
        Dim keepGoing = True
        SendMessage(msg)

        ' Loops until a non-empty reply arrives, so ParseOutput never gets an empty string. A read
        ' that throws GpibException, such as a time-out, stops the run with that error.
        While keepGoing
            Try
                reply = myDevice.ReadString()
                If reply <> "" Then keepGoing = False
            Catch ex As GpibException
                Throw
            End Try
        End While

        Return ParseOutput(reply)
    End Function


    Private Function ParseOutput(ByVal strResponse As String) As String
        ' Drops the reply's final character; a one-character reply becomes an empty string.
        Return (strResponse.Substring(0, strResponse.Length - 1))
    End Function

End Class
