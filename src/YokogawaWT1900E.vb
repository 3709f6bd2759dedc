' Sets up a power analyzer on GPIB board 0 for one Form1.StdFunc and reads back one value.
' ExecuteSFCommand picks the element from the "Elem" key in altCommand, sends voltage and current
' ranges, and assigns numeric item 1 to power, voltage or current with a TOTAL argument. Monitor
' then sends the numeric-value query and returns the first field of the reply. The class keeps no
' state besides the device.
Option Strict On
Imports NationalInstruments.NI4882

Public Class YokogawaWT1900E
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
        ' An altCommand containing "*" is written as it stands, then a reset is sent, and no range
        ' or item setup follows.
        If sf.altCommand.Contains("*") Then
            SendMessage(sf.altCommand)
            SendMessage("*RST")
            Return
        End If
        ' Without a primary unit nothing is sent. Units are matched by their last character, so
        ' "mA" counts as amps.
        If sf.primaryUnit <> "" Then
            Dim UnitQ As String
            Dim sUnitQ As String
            UnitQ = sf.primaryUnit.Last
            sUnitQ = ""
            If sf.secondaryUnit <> "" Then
                sUnitQ = sf.secondaryUnit.Last
            End If
            'parse the command modifier to get the element number
            Dim eNo As String
            ' The "Elem" inside "NumElem" is not the element key; without "Elem" this gives "1".
            eNo = GetElementNum(sf.altCommand.Replace("NumElem", ""), "Elem")

            ' A secondary unit other than Hz marks a voltage-current pair set up as power; an
            ' empty or Hz secondary unit means one quantity.
            If Not sf.secondaryUnit.Contains("Hz") And sf.secondaryUnit <> "" Then
                If sf.altCommand.Contains("Ext. Sensor") Then
                    Dim vRange As Integer
                    vRange = CInt(Math.Ceiling(sf.primaryVal))
                    SendMessage(":INP:VOLT:RANG:ELEM" + eNo + " " + CStr(vRange) + "V")
                    Dim aRange As Integer
                    aRange = CInt(Math.Ceiling(sf.secondaryVal))
                    ' The external sensor is selected by "EXT," inside the range command:
                    ' secondaryVal 4.2 with unit "A" and eNo "1" sends ":INP:CURR:RANG:ELEM1
                    ' EXT,5A".
                    SendMessage(":INP:CURR:RANG:ELEM" + eNo + " EXT," + CStr(aRange) + sf.secondaryUnit)
                Else
                    ' Whichever unit ends in V sets the voltage range and whichever ends in A the
                    ' current range; with no match a range of 0 is sent.
                    Dim vRange As Integer
                    vRange = 0
                    If UnitQ = "V" Then
                        vRange = CInt(Math.Ceiling(sf.primaryVal))
                    ElseIf sUnitQ = "V" Then
                        vRange = CInt(Math.Ceiling(sf.secondaryVal))
                    End If
                    SendMessage(":INP:VOLT:RANG:ELEM" + eNo + " " + CStr(vRange) + "V")
                    Dim aRange As Integer
                    aRange = 0
                    Dim aUnit As String
                    aUnit = "A"
                    If UnitQ = "A" Then
                        aRange = CInt(Math.Ceiling(sf.primaryVal))
                        aUnit = sf.primaryUnit
                    ElseIf sUnitQ = "A" Then
                        aRange = CInt(Math.Ceiling(sf.secondaryVal))
                        aUnit = sf.secondaryUnit
                    End If
                    SendMessage(":INP:CURR:RANG:ELEM" + eNo + " " + CStr(aRange) + aUnit)
                End If
                'the instrument must be sent the item type followed by the element number, to set the measurement
                SendMessage(":NUM:ITEM1 P" + "," + eNo + ",TOTAL")
            Else
                ' For single quantities "Ext. Sensor" is not checked, and a primary unit ending in
                ' neither V nor A sends nothing.
                If UnitQ = "V" Then
                    If sf.secondaryUnit.Contains("Hz") Then
                        SendMessage(":NUM:ITEM1 URMS," + eNo + ",TOTAL")
                    Else
                        SendMessage(":NUM:ITEM1 UDC," + eNo + ",TOTAL")
                    End If

                    Dim vRange As Integer
                    vRange = CInt(Math.Ceiling(sf.primaryVal))
                    SendMessage(":INP:VOLT:RANG:ELEM" + eNo + " " + CStr(vRange) + "V")
                ElseIf UnitQ = "A" Then
                    If sf.secondaryUnit.Contains("Hz") Then
                        SendMessage(":NUM:ITEM1 IRMS" + "," + eNo + ",TOTAL")
                    Else
                        SendMessage(":NUM:ITEM1 IDC" + "," + eNo + ",TOTAL")
                    End If


                    Dim aRange As Integer
                    Dim aUnit As String
                    aRange = CInt(Math.Ceiling(sf.primaryVal))
                    aUnit = sf.primaryUnit
                    SendMessage(":INP:CURR:RANG:ELEM" + eNo + " " + CStr(aRange) + aUnit)
                End If
            End If
        End If
    End Sub
    Public Sub SendMessage(msg As String)
        myDevice.Write(msg)
    End Sub

    Public Function Monitor() As String
        Dim msg As String
        msg = ":NUM:VAL?"
        SendMessage(msg)

        Dim strOutput As String
        strOutput = myDevice.ReadString()
        Return ParseOutput(strOutput)
    End Function


    Private Function ParseOutput(strOutput As String) As String
        Dim pEnd As Integer
        ' A reply with no comma is returned whole.
        pEnd = strOutput.IndexOf(",")
        If pEnd < 0 Then pEnd = strOutput.Length
        Return strOutput.Substring(0, pEnd)
    End Function

    ''' <summary>
    ''' Returns the text between strKey and the next comma, or "1" when strKey is absent: "Elem3,
    ''' Hz" gives "3" and "Elem 3" gives " 3", spaces kept.
    ''' </summary>
    Private Function GetElementNum(strCommand As String, strKey As String) As String
        Dim pStart As Integer
        Dim pEnd As Integer
        Dim sParse As String

        pStart = strCommand.IndexOf(strKey)
        If pStart < 0 Then
            sParse = "1"
        Else
            pEnd = strCommand.IndexOf(",", pStart)
            pStart = pStart + strKey.Length
            If pEnd < 0 Then pEnd = strCommand.Length
            sParse = strCommand.Substring(pStart, pEnd - pStart)
        End If

        Return sParse
    End Function

End Class
