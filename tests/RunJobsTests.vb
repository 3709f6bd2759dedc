''' <summary>Jobs 7 and 9 to 13: runs from the Run tab, their log, CSV file and standards.</summary>
Public Class RunJobsTests
    Private Shared Function Held(form As Form1) As List(Of String)
        ' These are the names of standards held by running runs, read from a private field. An
        ' empty list means every standard is free.
        Return CType(Field(form, "registeredStandards"), List(Of String))
    End Function

    <Fact>
    Public Sub Job7_RunLogsBeginAndFinishedAndSkipsInactiveTestPoints()
        OnForm(Sub(form, folder)
                   RunProcedure(form, WriteCpm(folder, "run.cpm",
                       "*Bench,,,Sec",
                       "&First", "False", "True", "^Fluke 5520", "1", "V", "0", "", "", "0",
                       "&Skipped", "False", "False", "^Fluke 5520", "2", "V", "0", "", "", "0",
                       "&Last", "False", "True", "^Fluke 5520", "3", "V", "0", "", "", "0"))
                   Assert.Equal(1, form.tcbCalibrations.TabPages.Count)
                   Assert.True(PumpUntil(Function() LogHas(form, "Finished: Bench")))
                   Assert.StartsWith("Begin: Bench", form.lstLog.Items(0).ToString())
                   ' "Skipped" is unchecked, so its "OUT 2 V" is never sent.
                   Assert.Equal({"OUT 1 V", "OUT 3 V"}, Sent(folder, "GPIB0-4"))
                   Assert.Equal(0, form.tcbCalibrations.TabPages.Count)
                   ' Loading a run leaves the Edit tab's section list alone.
                   Assert.Equal(0, form.cmbSection.Items.Count)
               End Sub)
    End Sub

    <Fact>
    Public Sub Job9_TimedMonitorStopsOnceSettledOrAtMaxTime()
        OnForm(Sub(form, folder)
                   ' The same reply line repeats on every read, so the readings never change and
                   ' the timed monitor can settle early.
                   File.WriteAllLines(Path.Combine(folder, "GPIB0-6.replies"), {"1450,5.0E+01"})
                   Dim started As Date = Date.Now
                   RunProcedure(form, WriteCpm(folder, "steady.cpm",
                       "*Bench,,,Sec", "&TP", "False", "True",
                       "^Monitor", "0", "", "0", "", "Yokogawa WT3000E*0;", "5"))
                   Assert.True(PumpUntil(Function() LogHas(form, "Finished")))
                   ' Ending before the 5 s max time shows the monitor stopped on settling.
                   Assert.True((Date.Now - started).TotalSeconds < 5)
                   Dim rows As String()() = CsvRows(folder)
                   Assert.True(rows.Length >= 4)
                   ' Each row is labelled section:test point:meter entry; for the reply 1450, the
                   ' value recorded is "1.45".
                   Assert.All(rows, Sub(row) Assert.Equal({"Sec:TP:Yokogawa WT3000E*0", "1.45"}, row.Take(2).ToArray()))
                   Assert.All(rows, Sub(row) Assert.True(Date.TryParse(row(2), Nothing)))

                   ' A listed meter that gives no reading never settles: the monitor runs to max time.
                   started = Date.Now
                   ' No reply file exists for address 22, so every 3458 read times out through
                   ' GpibException.
                   RunProcedure(form, WriteCpm(folder, "unread.cpm",
                       "*Bench,,,Sec", "&TP", "False", "True",
                       "^Monitor", "0", "", "0", "", "HP 3458*0;", "2"))
                   Assert.True(PumpUntil(Function() LogLines(form).Count(Function(line) line.StartsWith("Finished")) = 2))
                   ' The two-second run time shows this monitor ran all the way to its max time.
                   Assert.True((Date.Now - started).TotalSeconds >= 2)
               End Sub)
    End Sub

    <Fact>
    Public Sub Job9_AnalyzersNumbersAreReadAlikeOnAMachineWithDecimalCommas()
        Dim machine As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Try
            Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("de-DE")
            OnForm(Sub(form, folder)
                       Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
                       File.WriteAllLines(Path.Combine(folder, "GPIB0-2.replies"), {"1.5E+00,2.0E+00"})
                       ' A reply of one value, with no comma after it.
                       File.WriteAllLines(Path.Combine(folder, "GPIB0-6.replies"), {"1.25E+00"})
                       RunProcedure(form, WriteCpm(folder, "timed.cpm",
                           "*Bench,,,Sec", "&TP", "False", "True",
                           "^Monitor", "0", "", "0", "", "Yokogawa WT1600*0;Yokogawa WT1900*0;Yokogawa WT500*0;Yokogawa WT3000E*0;", "1"))
                       Assert.True(PumpUntil(Function() LogHas(form, "Finished")), String.Join("|", LogLines(form)))
                       Dim readBefore As Integer = Sent(folder, "GPIB0-6").Length
                       RunProcedure(form, WriteCpm(folder, "open.cpm",
                           "*Open,,,Sec", "&TP", "False", "True",
                           "^Monitor", "0", "", "0", "", "Yokogawa WT3000E*0;", "-1"))
                       ' The open-ended monitor (max time -1) must read at least once before it is
                       ' cancelled.
                       Assert.True(PumpUntil(Function() Sent(folder, "GPIB0-6").Length > readBefore))
                       form.tcbCalibrations.SelectedIndex = 0
                       ' Each run tab holds exactly one button, and pressing it cancels that run.
                       form.tcbCalibrations.TabPages(0).Controls.OfType(Of Button).Single().PerformClick()
                       Assert.True(PumpUntil(Function() LogHas(form, "Open was cancelled")))
                       ' Only the text after the "*0," that ends each label is kept, leaving the
                       ' values.
                       Dim values As String() = Directory.GetFiles(folder, "*.csv").SelectMany(AddressOf File.ReadAllLines).Select(Function(row) row.Substring(row.IndexOf("*0,") + 3)).ToArray()
                       ' Under de-DE, the reply "1.5E+00" must still read as one and a half,
                       ' written "1,5", and not as fifteen.
                       Assert.Contains(values, Function(value) value.StartsWith("1,5,"))
                       Assert.Equal(values.Length, values.Count(Function(value) value.StartsWith("1,5,") Or value.StartsWith("1,25,")))
                   End Sub)
        Finally
            Globalization.CultureInfo.DefaultThreadCurrentCulture = Nothing
            ' The UI thread serves every test, so its machine culture is restored on that thread.
            OnForm(Sub(form, folder) Threading.Thread.CurrentThread.CurrentCulture = machine)
        End Try
    End Sub

    <Fact>
    Public Sub Job10_WaitAddBlankDataAndMessage()
        OnForm(Sub(form, folder)
                   Dim started As Date = Date.Now
                   RunProcedure(form, WriteCpm(folder, "steps.cpm",
                       "*Bench,,,Sec", "&TP", "False", "True",
                       "^Wait", "0", "", "0", "", "", "1",
                       "^Add Blank Data", "0", "", "0", "", "2", "0",
                       "^Message", "0", "", "0", "", "Connect the leads", "0"))
                   Assert.True(PumpUntil(Function() Application.OpenForms.Cast(Of Form).Any(Function(box) box.Modal)))
                   Assert.True((Date.Now - started).TotalSeconds >= 1)
                   ' While the box is open, the run must not finish within half a second.
                   Assert.False(PumpUntil(Function() LogHas(form, "Finished"), 0.5))
                   AcceptDialogs(1)
                   Assert.True(PumpUntil(Function() LogHas(form, "Finished")))
                   ' Each blank row has an empty label, NaN and an empty time.
                   Assert.Equal({",NaN,", ",NaN,"}, CsvRows(folder).Select(Function(row) String.Join(",", row)).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub Job11_CancelStopsTheRunRemovesItsTabAndFreesItsStandards()
        OnForm(Sub(form, folder)
                   File.WriteAllLines(Path.Combine(folder, "GPIB0-6.replies"), {"2.5E+00,5.0E+01"})
                   ' The monitor with max time -1, which only a cancel ends, is the first section's last function.
                   RunProcedure(form, WriteCpm(folder, "long.cpm",
                       "*Long,,,L1", "&TP", "False", "True",
                       "^Fluke 5520", "1", "V", "0", "", "", "0",
                       "^Monitor", "0", "", "0", "", "Yokogawa WT3000E*0;", "-1",
                       "*Long,,,L2", "&TP", "False", "True",
                       "^HP 3458", "5", "V", "0", "", "", "0"))
                   ' A run that needs the calibrator the first one holds waits for it.
                   RunProcedure(form, WriteCpm(folder, "queued.cpm",
                       "*Queued,,,Q", "&TP", "False", "True",
                       "^Fluke 5520", "3", "V", "0", "", "", "0"))
                   ' The second run needs the Fluke 5520 that the first holds. It logs that it is
                   ' waiting at once, before any messages are pumped.
                   Assert.True(LogHas(form, "Waiting for Stds: Queued"))
                   Assert.True(PumpUntil(Function() Sent(folder, "GPIB0-6").Length >= 2))
                   ' Only the Fluke 5520 is held, even while the WT3000E monitor is reading.
                   Assert.Equal({"Fluke 5520"}, Held(form))
                   ' Tabs are copied to a list first because each cancel removes one. Each tab is
                   ' selected before its button is pressed.
                   For Each tab As TabPage In form.tcbCalibrations.TabPages.Cast(Of TabPage).ToList()
                       form.tcbCalibrations.SelectedTab = tab
                       tab.Controls.OfType(Of Button).Single().PerformClick()
                   Next
                   Assert.True(PumpUntil(Function() LogHas(form, "Long was cancelled") And LogHas(form, "Queued was cancelled")), String.Join("|", LogLines(form)))
                   Assert.Equal(0, form.tcbCalibrations.TabPages.Count)
                   Assert.Empty(Held(form))
                   ' Neither L2's 3458 command nor the queued run's "OUT 3 V" is ever sent.
                   Assert.Equal({"OUT 1 V"}, Sent(folder, "GPIB0-4"))
                   Assert.Empty(Sent(folder, "GPIB0-22"))
                   Assert.False(LogHas(form, "Continuing") Or LogHas(form, "Finished"))
                   ' The monitor recorded its readings until the cancel.
                   Assert.NotEmpty(CsvRows(folder))
                   Assert.All(CsvRows(folder), Sub(row) Assert.Equal({"L1:TP:Yokogawa WT3000E*0", "2.5"}, row.Take(2).ToArray()))
               End Sub)
    End Sub

    <Fact>
    Public Sub Job12_RunWaitsForAStandardAnotherRunHolds()
        OnForm(Sub(form, folder)
                   Dim procedure As String = WriteCpm(folder, "shared.cpm",
                       "*Bench,,,Sec", "&TP", "False", "True",
                       "^Fluke 5520", "1", "V", "0", "", "", "0",
                       "^Wait", "0", "", "0", "", "", "1")
                   RunProcedure(form, procedure)
                   RunProcedure(form, procedure)
                   Assert.True(LogHas(form, "Waiting for Stds: Bench"))
                   ' The second run can start only after the first releases the calibrator, so the
                   ' wait is allowed up to 30 s.
                   Assert.True(PumpUntil(Function() LogLines(form).Count(Function(line) line.StartsWith("Finished")) = 2, 30))
                   Dim log As String() = LogLines(form)
                   ' The waiting run continues only after the first run's Finished line.
                   Assert.True(Array.FindIndex(log, Function(line) line.StartsWith("Finished")) < Array.FindIndex(log, Function(line) line.StartsWith("Continuing")))
                   Assert.Equal({"OUT 1 V", "OUT 1 V"}, Sent(folder, "GPIB0-4"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Job13_FailureIsLoggedAndReleasesStandards()
        OnForm(Sub(form, folder)
                   ' The 8508 gives no reply to its zero check, nor to a monitor's reading.
                   RunProcedure(form, WriteCpm(folder, "broken.cpm",
                       "*Bench,,,Sec", "&TP", "False", "True",
                       "^Fluke 5520", "1", "V", "0", "", "", "0",
                       "^Fluke 8508", "0", "", "0", "", "ZERO?", "0"))
                   ' The 8508 has no reply file, so its read throws. The run must log the error,
                   ' free its standards and drop its tab.
                   Assert.True(PumpUntil(Function() LogHas(form, "Error: Bench")))
                   Assert.Empty(Held(form))
                   Assert.Equal(0, form.tcbCalibrations.TabPages.Count)
                   RunProcedure(form, WriteCpm(folder, "unread.cpm",
                       "*Unread,,,Sec", "&TP", "False", "True",
                       "^Monitor", "0", "", "0", "", "Fluke 8508*0;", "-1"))
                   ' A monitor with max time -1 must still end with an error when its meter never
                   ' replies.
                   Assert.True(PumpUntil(Function() LogHas(form, "Error: Unread")))
               End Sub)
    End Sub
End Class
