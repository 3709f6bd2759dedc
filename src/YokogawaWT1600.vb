' Drives a power analyzer over GPIB board 0: ExecuteSFCommand turns a Form1.StdFunc into
' input-range and numeric-item commands, and Monitor sends the numeric-value query and parses the
' reply into doubles. The element count nElem is shared between them: a "NumElem" value in
' altCommand or Monitor's argument sets it. It decides whether ExecuteSFCommand sets up one
' element or elements 1 to nElem, and how many reply fields ParseOutput returns. ExecuteSFCommand
' returns the count in force after it runs.
Option Strict On
Imports NationalInstruments.NI4882

Public Class YokogawaWT1600
    Private myDevice As Device
    ''' <summary>
    ''' Zero or less means single-element mode, where the element number comes from the "Elem" key.
    ''' The value persists across calls, so a StdFunc without "NumElem" reuses the count set by an
    ''' earlier one or by Monitor.
    ''' </summary>
    Private nElem As Integer = 0

    Public Sub New(address As Byte)

        ' Board index 0 is paired with the caller's primary address; the 10 s timeout bounds each
        ' write and the read in Monitor.
        myDevice = New Device(0, address)
        myDevice.IOTimeout = TimeoutValue.T10s

        Try
            ' A device clear that raises InvalidOperationException is reported in a message box,
            ' and the object is still constructed.
            myDevice.Clear()
        Catch ex As System.InvalidOperationException
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Function ExecuteSFCommand(sf As Form1.StdFunc) As Integer
        'this is the location to handle special commands. here the only special command is to extract the element number from the altCommand struction
        If sf.altCommand.Contains("NumElem") Then
            'Parse the measurement element number from the altCommand parameter
            Dim pStart As Integer
            Dim pEnd As Integer
            ' Adding 7, the length of "NumElem", puts pStart just after the key. Example: "NumElem
            ' 3, Hz" gives pEnd at the comma, sParse " 3" and nElem 3; with no comma the value
            ' runs to the end of altCommand.
            pStart = sf.altCommand.IndexOf("NumElem") + 7
            pEnd = sf.altCommand.IndexOf(",", pStart)
            If pEnd < 0 Then pEnd = sf.altCommand.Length
            ' Spaces are stripped before parsing; text that is still not an integer, including
            ' empty text, makes Integer.Parse throw and nElem keeps its old value.
            Dim sParse As String = sf.altCommand.Substring(pStart, pEnd - pStart)
            'convert the string value to an integer and store as an instance variable
            nElem = Integer.Parse(sParse.Replace(" ", ""))
        End If

        ' Any altCommand containing "*" is written as it stands, then a reset and a 100 ms update
        ' rate are sent, and no range or item setup follows; a "NumElem" in the same text has
        ' already updated nElem.
        If sf.altCommand.Contains("*") Then
            SendMessage(sf.altCommand)
            SendMessage("*RST")
            SendMessage(":RATE 100MS")
            Return nElem
        End If
        ' Single-element path: only the element named by "Elem" is set up and only numeric item 1
        ' is assigned; with no primary unit nothing is sent.
        If nElem < 1 Then
            If sf.primaryUnit <> "" Then
                Dim UnitQ As String
                Dim sUnitQ As String
                ' Only the last character of each unit is compared, so "mV" counts as volts and
                ' "mA" as amps, while the full unit text is still appended to current ranges.
                UnitQ = sf.primaryUnit.Last
                sUnitQ = ""
                If sf.secondaryUnit <> "" Then
                    sUnitQ = sf.secondaryUnit.Last
                End If
                'parse the command modifier to get the element number
                Dim eNo As String
                ' eNo is pasted into commands as it stands. It is "1" when "Elem" is absent and
                ' keeps any spaces. The "Elem" inside "NumElem" is not the element key.
                eNo = GetElementNum(sf.altCommand.Replace("NumElem", ""), "Elem")

                ' A secondary unit other than Hz marks a voltage-current pair, which is measured
                ' as power (item P); an empty or Hz secondary unit means one quantity.
                If Not sf.secondaryUnit.Contains("Hz") And sf.secondaryUnit <> "" Then
                    ' With an external sensor the current input is switched to the sensor
                    ' terminal; the primary value sets the voltage range and the secondary value
                    ' and unit set the current range, whatever the units' last letters are.
                    If sf.altCommand.Contains("Ext. Sensor") Then
                        Dim vRange As Integer
                        ' Ranges round up to whole numbers: primaryVal 2.3 with eNo "1" sends
                        ' ":INP:VOLT:RANG:ELEM1 3V".
                        vRange = CInt(Math.Ceiling(sf.primaryVal))
                        SendMessage(":INP:VOLT:RANG:ELEM" + eNo + " " + (vRange).ToString + "V")
                        SendMessage(":INP:CURR:TERM:ELEM" + eNo + " SENS")
                        Dim aRange As Integer
                        aRange = CInt(Math.Ceiling(sf.secondaryVal))
                        SendMessage(":INP:CURR:RANG:ELEM" + eNo + " " + (aRange).ToString + sf.secondaryUnit)
                    Else
                        ' Whichever unit ends in V sets the voltage range and whichever ends in A
                        ' the current range; with no match the range stays 0 (unit "A") and is
                        ' still sent.
                        Dim vRange As Integer
                        vRange = 0
                        If UnitQ = "V" Then
                            vRange = CInt(Math.Ceiling(sf.primaryVal))
                        ElseIf sUnitQ = "V" Then
                            vRange = CInt(Math.Ceiling(sf.secondaryVal))
                        End If
                        SendMessage(":INP:VOLT:RANG:ELEM" + eNo + " " + (vRange).ToString + "V")
                        Dim aRange As Integer
                        aRange = 0
                        Dim aUnit As String
                        aUnit = "A"
                        ' Example: primary 230 V and secondary 4.2 A send ":INP:VOLT:RANG:ELEM1
                        ' 230V" and ":INP:CURR:RANG:ELEM1 5A".
                        If UnitQ = "A" Then
                            aRange = CInt(Math.Ceiling(sf.primaryVal))
                            aUnit = sf.primaryUnit
                        ElseIf sUnitQ = "A" Then
                            aRange = CInt(Math.Ceiling(sf.secondaryVal))
                            aUnit = sf.secondaryUnit
                        End If
                        SendMessage(":INP:CURR:RANG:ELEM" + eNo + " " + (aRange).ToString + aUnit)
                    End If
                    'the instrument must be sent the item type followed by the element number, to set the measurement
                    SendMessage(":NUM:ITEM1 P" + "," + eNo)
                Else
                    ' Here the secondary unit is empty or contains Hz, so any secondary unit, or "
                    ' Hz" in altCommand, selects IRMS, and otherwise IDC; the primary value and
                    ' unit set the sensor range.
                    If sf.altCommand.Contains("Ext. Sensor") Then
                        SendMessage(":INP:CURR:TERM:ELEM" + eNo + " SENS")
                        Dim iRange As Integer
                        iRange = CInt(Math.Ceiling(sf.primaryVal))
                        SendMessage(":INP:CURR:RANG:ELEM" + eNo + " " + iRange.ToString + sf.primaryUnit)
                        If sf.secondaryUnit <> "" Or sf.altCommand.Contains(" Hz") Then
                            SendMessage(":NUM:ITEM1 IRMS" + "," + eNo)
                        Else
                            SendMessage(":NUM:ITEM1 IDC" + "," + eNo)
                        End If
                    ElseIf UnitQ = "V" Then
                        If sf.secondaryUnit.Contains("Hz") Then
                            SendMessage(":NUM:ITEM1 URMS," + eNo)
                        Else
                            SendMessage(":NUM:ITEM1 UDC," + eNo)
                        End If

                        Dim vRange As Integer
                        vRange = CInt(Math.Ceiling(sf.primaryVal))
                        SendMessage(":INP:VOLT:RANG:ELEM" + eNo + " " + (vRange).ToString + "V")
                    ElseIf UnitQ = "A" Then
                        If sf.secondaryUnit.Contains("Hz") Or sf.altCommand.Contains("Hz") Then
                            SendMessage(":NUM:ITEM1 IRMS" + "," + eNo)
                        Else
                            SendMessage(":NUM:ITEM1 IDC" + "," + eNo)
                        End If

                        Dim aRange As Integer
                        Dim aUnit As String
                        aRange = CInt(Math.Ceiling(sf.primaryVal))
                        aUnit = sf.primaryUnit
                        SendMessage(":INP:CURR:RANG:ELEM" + eNo + " " + (aRange).ToString + aUnit)
                    End If
                End If
            End If
        Else
            ' Multi-element path: the same setup is repeated for elements 1 to nElem, with element
            ' i assigned to numeric item i, and the "Elem" key is not read. Example: nElem 2 with
            ' 230 V and 4.2 A sends the ELEM1 ranges and ":NUM:ITEM1 P,1", then the same for
            ' element 2 with item 2.
            For i As Integer = 1 To nElem
                If sf.primaryUnit <> "" Then
                    Dim UnitQ As String
                    Dim sUnitQ As String
                    UnitQ = sf.primaryUnit.Last
                    sUnitQ = ""
                    If sf.secondaryUnit <> "" Then
                        sUnitQ = sf.secondaryUnit.Last
                    End If

                    If Not sf.secondaryUnit.Contains("Hz") And sf.secondaryUnit <> "" Then
                        If sf.altCommand.Contains("Ext. Sensor") Then
                            Dim vRange As Integer
                            vRange = CInt(Math.Ceiling(sf.primaryVal))
                            SendMessage(":INP:VOLT:RANG:ELEM" + i.ToString + " " + (vRange).ToString + "V")
                            SendMessage(":INP:CURR:TERM:ELEM" + i.ToString + " SENS")
                            Dim aRange As Integer
                            aRange = CInt(Math.Ceiling(sf.secondaryVal))
                            SendMessage(":INP:CURR:RANG:ELEM" + i.ToString + " " + (aRange).ToString + sf.secondaryUnit)
                        Else
                            Dim vRange As Integer
                            vRange = 0
                            If UnitQ = "V" Then
                                vRange = CInt(Math.Ceiling(sf.primaryVal))
                            ElseIf sUnitQ = "V" Then
                                vRange = CInt(Math.Ceiling(sf.secondaryVal))
                            End If
                            SendMessage(":INP:VOLT:RANG:ELEM" + i.ToString + " " + (vRange).ToString + "V")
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
                            SendMessage(":INP:CURR:RANG:ELEM" + i.ToString + " " + (aRange).ToString + aUnit)
                        End If
                        'the instrument must be sent the item type followed by the element number, to set the measurement
                        SendMessage(":NUM:ITEM" + i.ToString + " P" + "," + i.ToString)
                    Else
                        ' Unlike the single path, single quantities here have no "Ext. Sensor"
                        ' handling, and only the secondary unit decides RMS versus DC.
                        If UnitQ = "V" Then
                            If sf.secondaryUnit.Contains("Hz") Then
                                SendMessage(":NUM:ITEM" + i.ToString + " URMS," + i.ToString)
                            Else
                                SendMessage(":NUM:ITEM" + i.ToString + " UDC," + i.ToString)
                            End If

                            Dim vRange As Integer
                            vRange = CInt(Math.Ceiling(sf.primaryVal))
                            SendMessage(":INP:VOLT:RANG:ELEM" + i.ToString + " " + (vRange).ToString + "V")
                        ElseIf UnitQ = "A" Then
                            If sf.secondaryUnit.Contains("Hz") Then
                                SendMessage(":NUM:ITEM" + i.ToString + " IRMS," + i.ToString)
                            Else
                                SendMessage(":NUM:ITEM" + i.ToString + " IDC," + i.ToString)
                            End If

                            Dim aRange As Integer
                            Dim aUnit As String
                            aRange = CInt(Math.Ceiling(sf.primaryVal))
                            aUnit = sf.primaryUnit
                            SendMessage(":INP:CURR:RANG:ELEM" + i.ToString + " " + (aRange).ToString + aUnit)
                        End If
                    End If
                End If
            Next

        End If

        Return nElem
    End Function
    Public Sub SendMessage(msg As String)
        myDevice.Write(msg)
    End Sub

    ''' <summary>
    ''' Overwrites nElem with numberElements, which both sizes the parsed list and changes the path
    ''' a later ExecuteSFCommand takes. ReadString waits for the reply up to the 10 s timeout.
    ''' </summary>
    Public Function Monitor(numberElements As Integer) As Generic.List(Of Double)
        nElem = numberElements
        Dim msg As String
        msg = ":NUM:VAL?"
        SendMessage(msg)

        Dim strOutput As String
        strOutput = myDevice.ReadString()
        Return ParseOutput(strOutput)
    End Function


    ''' <summary>
    ''' Returns the first nElem comma-separated fields, or one field when nElem is 0 or less. For
    ''' example, "1.5E+00,2.0E+00" with nElem 2 gives {1.5, 2.0}. Fewer fields than nElem makes the
    ''' index throw. Parsing uses the invariant culture, in which the analyzer writes its numbers.
    ''' </summary>
    Private Function ParseOutput(strOutput As String) As Generic.List(Of Double)
        Dim arrOutput() As String = strOutput.Split(","c)
        Dim x As New Generic.List(Of Double)
        If nElem > 0 Then
            For i As Integer = 1 To nElem
                x.Add(0.0)
                ' A field that fails to parse gives 0.0, as TryParse's ByRef result is copied back
                ' into the list slot.
                Double.TryParse(arrOutput(i - 1), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, x(i - 1))
            Next
        Else
            x.Add(0.0)
            Double.TryParse(arrOutput(0), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, x(0))
        End If
        Return x
    End Function


    ''' <summary>
    ''' Returns the text between strKey and the next comma, or "1" if strKey is absent. For
    ''' example, "Elem2, Ext. Sensor" gives "2". The first "Elem" found may be the one inside
    ''' "NumElem", so the caller drops "NumElem" first.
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
