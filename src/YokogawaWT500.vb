' Drives a power analyzer over either Ethernet, through the TMCTL library, or GPIB, through the
' NI-488.2 Device class. The constructor chooses the transport once, by whether the address
' contains a dot. isGPIB then routes every SendMessage, Monitor and FreeDevice call to the
' matching transport, and m_iID serves as the Ethernet handle. ExecuteSFCommand maps one
' Form1.StdFunc to range and display-item commands. Monitor queries the values and keeps the
' first, and FreeDevice releases the connection when the caller is done.
Imports TmctlAPINet
Imports NationalInstruments.NI4882
Imports System.Text


Public Class YokogawaWT500
    ''' <summary>
    ''' This object is created in every case but is only used on Ethernet.
    ''' </summary>
    Dim myEthDevice As TMCTL
    Dim myGPIBDevice As Device

    ''' <summary>
    ''' m_iID is passed to Initialize and then to every later TMCTL call. Its value is -1 until
    ''' Initialize runs.
    ''' </summary>
    Private m_iID As Integer
    Dim isGPIB As Boolean
    Public Sub New(address As String)
        myEthDevice = New TMCTL()
        ' A dot marks an IP address. Any other text must be a plain GPIB address number.
        If address.Contains(".") Then
            isGPIB = False
            Dim device As Integer
            Dim ipAddress As String

            ' 0. Set values
            device = 8
            ipAddress = address

            ' 1. Initialize
            m_iID = -1
            ' Each setup step runs only if the step before returned 0. A step failing after
            ' Initialize ends the session with Finish. Every failure is only reported in a message
            ' box, so the object is still built.
            If (myEthDevice.Initialize(device, ipAddress, m_iID) = 0) Then

                ' 2. Set message terminator
                If (myEthDevice.SetTerm(m_iID, 2, 1) = 0) Then

                    ' 3. Set recieve timeout
                    If (myEthDevice.SetTimeout(m_iID, 1) = 0) Then

                    Else
                        myEthDevice.Finish(m_iID)
                        MsgBox("Error with Yokogawa WT500 Setup")
                    End If
                Else
                    myEthDevice.Finish(m_iID)
                    MsgBox("Error with Yokogawa WT500 Setup")
                End If
            Else
                MsgBox("Error with Yokogawa WT500 Setup")
            End If
        Else
            isGPIB = True
            ' Integer.Parse throws on non-numeric text and CByte throws above 255, so a bad GPIB
            ' address fails the constructor.
            myGPIBDevice = New Device(0, CByte(Integer.Parse(address)))
            myGPIBDevice.IOTimeout = TimeoutValue.T10s

            'Initialize the Device
            Try
                ' A failed Clear is shown to the user and not rethrown.
                myGPIBDevice.Clear()
            Catch ex As InvalidOperationException
                MsgBox(ex.Message)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' The branching follows the same units as in the WT3000E class, but no input mode commands are
    ''' sent. The RMS or DC choice is carried instead in the display item name: URMS, UDC, IRMS or
    ''' IDC.
    ''' </summary>
    Public Sub ExecuteSFCommand(sf As Form1.StdFunc)
        If sf.altCommand.Contains("*") Then
            SendMessage(sf.altCommand)
            ' A *RST is always sent right after the pass-through command, so the instrument is
            ' reset before any later configuration.
            SendMessage("*RST")
        Else
            If sf.primaryUnit <> "" Then
                ' Only the last character is compared, so "mA" tests as "A", while the full unit
                ' is still sent with current ranges.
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
                    ' In the power branch, the external sensor takes primaryVal as volts and
                    ' secondaryVal, rounded up, as the EXT current range with the full secondary
                    ' unit.
                    If sf.altCommand.Contains("Ext. Sensor") Then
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

                        ' The range is sent as 0V when neither unit ends in V.
                        SendMessage(":INP:VOLT:RANG:ELEM" & elementNum & " " & msgVoltage & "V")

                        Dim tempCurr As Integer = 0
                        Dim currUnit As String = "A"
                        If primaryUnit = "A" Then
                            tempCurr = Math.Ceiling(sf.primaryVal)
                            currUnit = sf.primaryUnit
                        ElseIf secondaryUnit = "A" Then
                            tempCurr = Math.Ceiling(sf.secondaryVal)
                            currUnit = sf.secondaryUnit
                        End If

                        ' For example, a primary of 230 V and a secondary of 4.1 A give ranges
                        ' 230V and 5A, and then the display item P.
                        SendMessage(":INP:CURR:RANG:ELEM" & elementNum & " " & tempCurr & currUnit)
                    End If

                    ' Set up Display to gather data
                    SendMessage(":NUM:ITEM1 P," & elementNum & ",TOTAL")
                    ' Ending here keeps the single-unit steps below from overwriting ITEM1.
                    Exit Sub
                End If

                ' Only V and A primaries are handled. Any other unit sends nothing more.
                If primaryUnit = "V" Then
                    If sf.altCommand.Contains("Ext. Sensor") Then
                        Dim range As Integer = Math.Ceiling(sf.primaryVal)
                        ' A V-unit value on an external sensor sets the EXT current range, so the
                        ' display shows current, not voltage.
                        SendMessage(":INP:CURR:RANG:ELEM" & elementNum & " EXT," & range & sf.primaryUnit)
                        ' Set Display Output
                        If sf.secondaryUnit.Contains("Hz") Or sf.altCommand.Contains("Hz") Then
                            ' Hz in either secondaryUnit or altCommand gives IRMS here, while the
                            ' other two paths look only at secondaryUnit.
                            SendMessage(":NUM:ITEM1 IRMS," & elementNum & ",TOTAL")
                        Else
                            SendMessage(":NUM:ITEM1 IDC," & elementNum & ",TOTAL")
                        End If
                    Else
                        'Set Display Output
                        If sf.secondaryUnit.Contains("Hz") Then
                            ' An altCommand containing Hz does not switch this path to URMS.
                            SendMessage(":NUM:ITEM1 URMS," & elementNum & ",TOTAL")
                        Else
                            SendMessage(":NUM:ITEM1 UDC," & elementNum & ",TOTAL")
                        End If

                        ' Adjust Range for Voltage
                        Dim range As Integer = Math.Ceiling(sf.primaryVal)
                        ' Unlike in the WT3000E class, the display item is chosen before the range
                        ' is set.
                        SendMessage(":INP:VOLT:RANG:ELEM" & elementNum & " " & range & "V")
                    End If
                ElseIf primaryUnit = "A" Then
                    'Set Display Output
                    If sf.secondaryUnit.Contains("Hz") Then
                        SendMessage(":NUM:ITEM1 IRMS," & elementNum & ",TOTAL")
                    Else
                        SendMessage(":NUM:ITEM1 IDC," & elementNum & ",TOTAL")
                    End If

                    ' Adjust Range for Current
                    Dim range As Integer = Math.Ceiling(sf.primaryVal)

                    ' Ceiling rounds up, so 0.3 with unit "mA" is sent as "1mA".
                    SendMessage(":INP:CURR:RANG:ELEM" & elementNum & " " & range & sf.primaryUnit)
                End If
            End If
        End If
    End Sub

    Public Sub SendMessage(msg As String)
        If isGPIB Then
            myGPIBDevice.Write(msg)
        Else
            ' A nonzero Send result ends the Ethernet session with Finish and raises nothing, so
            ' later calls keep passing the same m_iID.
            Dim sendResult As Integer = myEthDevice.Send(m_iID, msg)
            If (sendResult <> 0) Then
                myEthDevice.Finish(m_iID)
            End If
        End If
    End Sub

    Public Function Monitor() As String
        Dim monitorCmd As String = ":NUM:VAL?"
        SendMessage(monitorCmd)
        Dim result As String
        If isGPIB Then
            ' The read is limited by the 10 s timeout set in New.
            result = myGPIBDevice.ReadString()
        Else
            ' At most 256 characters are requested, and iRecvLen receives the count actually read.
            Dim iLen As Integer = 256
            Dim iRecvLen As Integer = 0
            Dim sRecv As StringBuilder = New StringBuilder(256)

            Dim recvResult As Integer = myEthDevice.Receive(m_iID, sRecv, iLen, iRecvLen)
            ' A failed receive is an error, as a time-out on GPIB is.
            If recvResult <> 0 Then Throw New InvalidOperationException("Error with Yokogawa WT500 receive")
            result = sRecv.ToString()
        End If
        Return ParseOutput(result)
    End Function

    Private Function ParseOutput(strOutput As String) As String
        ' Only the first value is returned; a reply without a comma is that value.
        Dim firstComma As Integer = strOutput.IndexOf(",")
        ' For example, "2.30E+02,1.2E+00" gives "2.30E+02".
        If firstComma < 0 Then firstComma = strOutput.Length
        Return strOutput.Substring(0, firstComma)
    End Function
    ''' <summary>
    ''' Returns the text between strKey and the next comma after it, or "1" when strKey is absent.
    ''' For example, "Elem3" gives "3".
    ''' </summary>
    Private Function GetElementNum(strCommand As String, strKey As String) As String
        Dim elemStart As Integer = strCommand.IndexOf(strKey)
        If (elemStart < 0) Then
            Return "1"
        End If
        ' Searching from elemStart skips commas before the key. With no comma after it, the rest
        ' of the string is taken.
        Dim elemEnd As Integer = strCommand.IndexOf(",", elemStart)
        elemStart += strKey.Length
        If (elemEnd < 0) Then
            elemEnd = strCommand.Length
        End If
        Return strCommand.Substring(elemStart, elemEnd - elemStart)
    End Function
    ''' <summary>
    ''' Releases whichever transport New opened, as chosen by isGPIB.
    ''' </summary>
    Public Sub FreeDevice()
        If isGPIB Then
            myGPIBDevice.Dispose()
        Else
            myEthDevice.Finish(m_iID)
        End If
    End Sub
End Class
