' Drives a power analyzer over GPIB through the NI-488.2 Device class. The constructor opens and
' clears the instrument. ExecuteSFCommand turns one Form1.StdFunc into input mode, range and
' display-item commands. Monitor then queries the numeric values and keeps only the first, which
' is the item ExecuteSFCommand set as ITEM1. Every command goes through SendMessage, so the single
' Device field is the only shared state.
Imports NationalInstruments.NI4882
Imports TmctlAPINet

Public Class YokogawaWT3000E
    Dim myDevice As Device
    Public Sub New(address As Byte)
        ' The device is opened on board index 0 at the given primary address. The 10 s I/O timeout
        ' limits each later Write and ReadString.
        myDevice = New Device(0, address)
        myDevice.IOTimeout = TimeoutValue.T10s

        'Initialize the Device
        Try
            ' A failed Clear is only shown to the user and is not rethrown, so the object is still
            ' built and later calls still go to this device.
            myDevice.Clear()
        Catch ex As InvalidOperationException
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The units in sf pick the branch. A secondary unit without Hz means a power setup, which ends
    ''' early. Otherwise the primary unit picks a voltage or a current setup. Nothing is sent when
    ''' primaryUnit is empty.
    ''' </summary>
    Public Sub ExecuteSFCommand(sf As Form1.StdFunc)
        ' An altCommand with an asterisk is sent unchanged, and none of the unit logic runs.
        If sf.altCommand.Contains("*") Then
            SendMessage(sf.altCommand)
        Else
            If sf.primaryUnit <> "" Then

                ' Last takes the final character, so "mA" and "A" both give "A" and "kV" gives
                ' "V". The tests below see only the base unit, while the full unit string is still
                ' sent with current ranges.
                Dim primaryUnit As String = sf.primaryUnit.Last
                Dim secondaryUnit As String = ""
                If sf.secondaryUnit <> "" Then
                    secondaryUnit = sf.secondaryUnit.Last
                End If
                Dim elementNum As String
                ' For "Power Elem2,Hz" this gives "2". Without "Elem" it gives "1". The "Elem"
                ' inside "NumElem" is not the element key.
                elementNum = GetElementNum(sf.altCommand.Replace("NumElem", ""), "Elem")

                ' Single Power Measurement Function
                If Not sf.secondaryUnit.Contains("Hz") And sf.secondaryUnit <> "" Then
                    ' Set Volt/Curr type
                    If sf.altCommand.Contains("Hz") = True Then
                        ' Here Hz can only come from altCommand, because this branch has already
                        ' ruled it out of secondaryUnit.
                        SendMessage(":INP:CURR:MODE:ELEM" & elementNum & " RMS")
                        SendMessage(":INP:VOLT:MODE:ELEM" & elementNum & " RMS")
                    Else
                        SendMessage(":INP:CURR:MODE:ELEM" & elementNum & " DC")
                        SendMessage(":INP:VOLT:MODE:ELEM" & elementNum & " DC")
                    End If

                    ' Set Ranges

                    If sf.altCommand.Contains("Ext. Sensor") Then
                        ' With an external sensor, primaryVal is taken as volts and secondaryVal
                        ' as the EXT range with its full unit. Ceiling rounds up, so 4.2 becomes
                        ' 5.
                        Dim tempVolt As Integer = Math.Ceiling(sf.primaryVal)
                        SendMessage(":INP:VOLT:RANG:ELEM" & elementNum & " " & tempVolt & "V")
                        Dim tempCurr As Integer = Math.Ceiling(sf.secondaryVal)
                        SendMessage(":INP:CURR:RANG:ELEM" & elementNum & " EXT," & tempCurr & sf.secondaryUnit)
                    Else
                        ' Get values
                        Dim msgVoltage As Integer = 0
                        If primaryUnit = "V" Then
                            msgVoltage = Math.Ceiling(sf.primaryVal)
                        ElseIf secondaryUnit = "V" Then
                            msgVoltage = Math.Ceiling(sf.secondaryVal)
                        End If

                        ' If neither unit ends in V, the range is sent as 0V.
                        SendMessage(":INP:VOLT:RANG:ELEM" & elementNum & " " & msgVoltage & "V")

                        Dim tempCurr As Integer = 0
                        ' currUnit keeps the full unit, so a secondary of 2.5 mA is sent as "3mA".
                        Dim currUnit As String = "A"
                        If primaryUnit = "A" Then
                            tempCurr = Math.Ceiling(sf.primaryVal)
                            currUnit = sf.primaryUnit
                        ElseIf secondaryUnit = "A" Then
                            tempCurr = Math.Ceiling(sf.secondaryVal)
                            currUnit = sf.secondaryUnit
                        End If

                        SendMessage(":INP:CURR:RANG:ELEM" & elementNum & " " & tempCurr & currUnit)
                    End If

                    ' Set up Display to gather data
                    SendMessage(":NUM:ITEM1 P," & elementNum & ",TOTAL")
                    ' Leaving here keeps the single-unit range and display steps below from
                    ' overwriting ITEM1 after a power setup.
                    Exit Sub

                ElseIf sf.secondaryUnit.Contains("Hz") Or sf.altCommand.Contains("Hz") Then
                    ' Power Measure with Frequency
                    ' Set Volt/Curr type
                    SendMessage(":INP:CURR:MODE:ELEM" & elementNum & " RMS")
                    ' This branch is also reached when secondaryUnit is empty but altCommand
                    ' contains Hz.
                    SendMessage(":INP:VOLT:MODE:ELEM" & elementNum & " RMS")
                Else
                    ' Set Volt/Curr type
                    SendMessage(":INP:CURR:MODE:ELEM" & elementNum & " DC")
                    ' DC is chosen whenever Hz appears in neither field, including when
                    ' secondaryUnit is empty.
                    SendMessage(":INP:VOLT:MODE:ELEM" & elementNum & " DC")

                End If

                ' Only a primary unit ending in V or A gets a range and a display item. Any other
                ' unit leaves just the mode commands.
                If primaryUnit = "V" Then
                    If sf.altCommand.Contains("Ext. Sensor") Then
                        Dim range As Integer = Math.Ceiling(sf.primaryVal)
                        ' A V-unit value on an external sensor is sent as an EXT current range, so
                        ' the display shows current (I), not voltage.
                        SendMessage(":INP:CURR:RANG:ELEM" & elementNum & " EXT," & range & sf.primaryUnit)
                        ' Set Display Output
                        SendMessage(":NUM:ITEM1 I," & elementNum & ",TOTAL")
                    Else
                        ' Adjust Range for Voltage
                        Dim range As Integer = Math.Ceiling(sf.primaryVal)
                        SendMessage(":INP:VOLT:RANG:ELEM" & elementNum & " " & range & "V")
                        ' Set Display Output
                        SendMessage(":NUM:ITEM1 U," & elementNum & ",TOTAL")
                    End If
                ElseIf primaryUnit = "A" Then
                    ' Adjust Range for Current
                    Dim range As Integer = Math.Ceiling(sf.primaryVal)
                    SendMessage(":INP:CURR:RANG:ELEM" & elementNum & " " & range & sf.primaryUnit)
                    'Set Display Output
                    SendMessage(":NUM:ITEM1 I," & elementNum & ",TOTAL")
                End If
            End If
        End If
    End Sub

    Public Sub SendMessage(msg As String)
        ' Every command goes through this single Write. Driver exceptions are not caught here.
        myDevice.Write(msg)
    End Sub

    Public Function Monitor() As String
        Dim monitorCmd As String = ":NUM:VAL?"
        SendMessage(monitorCmd)
        Dim result As String
        ' The read is limited by the 10 s timeout set in New.
        result = myDevice.ReadString()
        Return ParseOutput(result)
    End Function

    Private Function ParseOutput(strOutput As String) As String
        ' Only the first value before a comma is returned; a reply without a comma is that value.
        Dim firstComma As Integer = strOutput.IndexOf(",")
        ' A reply without a comma is kept whole. For "1.23E+00,4.5E+01" the result is "1.23E+00".
        If firstComma < 0 Then firstComma = strOutput.Length
        Return strOutput.Substring(0, firstComma)
    End Function

    ''' <summary>
    ''' Returns the text after strKey up to the next comma, or "1" when strKey is absent.
    ''' </summary>
    Private Function GetElementNum(strCommand As String, strKey As String) As String
        Dim elemStart As Integer = strCommand.IndexOf(strKey)
        If (elemStart < 0) Then
            Return "1"
        End If
        ' The comma search starts at the key, so commas before the key are ignored. With no comma
        ' after the key, the rest of the string is taken.
        Dim elemEnd As Integer = strCommand.IndexOf(",", elemStart)
        elemStart += strKey.Length
        If (elemEnd < 0) Then
            elemEnd = strCommand.Length
        End If
        ' For "Power Elem12" the result is "12". A key followed directly by a comma gives an empty
        ' string.
        Return strCommand.Substring(elemStart, elemEnd - elemStart)
    End Function
End Class
