''' <summary>Jobs 1, 2, 6 and 8: start, open, save and the instruments' commands.</summary>
Public Class BuildJobsTests
    ''' <summary>
    ''' Each "*" line opens a section as record name, two empty fields and section name. An "&amp;"
    ''' line opens a test point, followed by two flags; the second flag sets whether the point is
    ''' checked, so "Spare point" ("True", "False") loads unchecked. A "^" line opens a function,
    ''' followed by primary value and unit, secondary value and unit, alt command and max time. For
    ''' example, the Fluke 5520 line becomes "OUT 10 V, 60 Hz;OPER".
    ''' </summary>
    Private Shared ReadOnly Procedure As String() = {
        "*Bench Cal,,,DC Volts",
        "&10 V point", "False", "True",
        "^Fluke 5520", "10", "V", "60", "Hz", ";OPER", "0",
        "&Spare point", "True", "False",
        "*Bench Cal,,,Power",
        "&Power point", "False", "True",
        "^Yokogawa WT3000E", "100", "V", "0", "", ", Elem1", "0"}

    <Fact>
    Public Sub Job1_MainWindowOpensOnItsTwoTabs()
        OnForm(Sub(form, folder)
                   Assert.True(form.Visible)
                   ' The tab captions are compared in order, so reordering or renaming the tabs
                   ' fails this test.
                   Assert.Equal({"Run Calibration", "Edit Calibration"}, form.TabControl1.TabPages.Cast(Of TabPage).Select(Function(page) page.Text).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub Job2_OpenShowsSectionsRecordNameAndFirstSectionsTestPoints()
        OnForm(Sub(form, folder)
                   ' EditOpen puts the path into OpenFileDialog1 and answers that dialog's default
                   ' button, so the file is picked without a user.
                   EditOpen(form, WriteCpm(folder, "bench.cpm", Procedure))
                   Assert.EndsWith("bench.cpm", form.txtEditOpen.Text)
                   ' Every section name is listed in file order, but the test-point list below
                   ' shows only the first section's points; "Power point" must not appear.
                   Assert.Equal({"DC Volts", "Power"}, form.cmbSection.Items.Cast(Of String).ToArray())
                   Assert.Equal("Bench Cal", form.txtTestRecord.Text)
                   Assert.Equal({"10 V point", "Spare point"}, form.clbTestRecord.Items.Cast(Of String).ToArray())
                   Assert.True(form.clbTestRecord.GetItemChecked(0))
                   Assert.False(form.clbTestRecord.GetItemChecked(1))
               End Sub)
    End Sub

    <Fact>
    Public Sub Job6_SaveAsWritesWhatOpenReadsAndSaveWritesTheOpenFile()
        OnForm(Sub(form, folder)
                   Dim copy As String = Path.Combine(folder, "copy.cpm")
                   ' Save before any file is opened or saved asks for one, as Save As does.
                   form.TabControl1.SelectedTab = form.TabPage2
                   form.SaveFileDialog1.FileName = Path.Combine(folder, "new.cpm")
                   ' Two modal windows are expected here, and each gets its default button. If
                   ' fewer open, the answering thread gives up after 30 s and the next assertion
                   ' fails.
                   AcceptDialogs(2)
                   form.btnSave.PerformClick()
                   Assert.True(File.Exists(Path.Combine(folder, "new.cpm")))

                   EditOpen(form, WriteCpm(folder, "bench.cpm", Procedure))
                   form.SaveFileDialog1.FileName = copy
                   AcceptDialogs(2)
                   form.btnSaveAs.PerformClick()
                   ' The Save As output must match the lines Open read, one for one, so Save
                   ' writes the same layout that Open parses.
                   Assert.Equal(Procedure, File.ReadAllLines(copy))

                   form.txtTestRecord.Text = "Renamed"
                   ' Only one modal window is answered this time, against two for the first Save,
                   ' because copy.cpm, written by Save As, is now the open file.
                   AcceptDialogs(1)
                   form.btnSave.PerformClick()
                   EditOpen(form, copy)
                   Assert.Equal("Renamed", form.txtTestRecord.Text)
                   Assert.Equal({"DC Volts", "Power"}, form.cmbSection.Items.Cast(Of String).ToArray())
                   Assert.Equal({"10 V point", "Spare point"}, form.clbTestRecord.Items.Cast(Of String).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub Job8_RunSendsEachStandardsCommands()
        OnForm(Sub(form, folder)
                   ' NextReply repeats a reply file's last line once the others are used, so every
                   ' WT1600 reading gets these two values.
                   File.WriteAllLines(Path.Combine(folder, "GPIB0-2.replies"), {"1.5E+00,2.0E+00"})
                   ' This is the 8508's answer to "ZERO?". Without it, ReadString throws and the
                   ' run fails.
                   File.WriteAllLines(Path.Combine(folder, "GPIB0-1.replies"), {"0"})
                   RunProcedure(form, WriteCpm(folder, "run.cpm",
                       "*Bench,,,All standards",
                       "&Point", "False", "True",
                       "^Fluke 5520", "10", "V", "60", "Hz", ";OPER", "0",
                       "^Fluke 5500", "1", "mA", "0", "", "", "0",
                       "^Fluke 5730", "0", "", "0", "", "*RST", "0",
                       "^HP 3458", "10", "V", "0", "", "NPLC 10", "0",
                       "^Fluke 8508", "250", "mV", "0", "", "", "0",
                       "^Fluke 8508", "0", "", "0", "", "ZERO?", "0",
                       "^Yokogawa WT3000E", "100", "V", "0", "", ", Elem1", "0",
                       "^Yokogawa WT1900", "5", "A", "0", "", ", NumElem4, Elem2", "0",
                       "^Yokogawa WT1600", "10", "V", "0", "", ", NumElem2", "0",
                       "^Monitor", "0", "", "0", "", "Yokogawa WT1600*0;", "0",
                       "^Yokogawa WT1600", "5", "V", "0", "", ", NumElem0, Elem2", "0",
                       "^Yokogawa WT500", "2", "A", "50", "Hz", "", "0"))
                   Assert.True(PumpUntil(Function() LogHas(form, "Finished")))
                   ' All three Fluke calibrators write to address 4. "*RST" holds "*", so it goes
                   ' out alone. The 5500 has no secondary unit and no alt, which leaves plain "OUT
                   ' 1 mA".
                   Assert.Equal({"OUT 10 V, 60 Hz;OPER", "OUT 1 mA", "*RST"}, Sent(folder, "GPIB0-4"))
                   ' For the 3458, 10 V becomes "DCV 10", and its alt command follows after "; ".
                   Assert.Equal({"DCV 10; NPLC 10"}, Sent(folder, "GPIB0-22"))
                   ' For the 8508, 250 mV is sent in volts as "DCV 0.250", and the alt-only
                   ' function sends "ZERO?" unchanged.
                   Assert.Equal({"DCV 0.250", "ZERO?"}, Sent(folder, "GPIB0-1"))
                   ' A timed Monitor with max time 0 reads again while under a millisecond has passed, so a run of reads counts as one.
                   Dim wt1600 As String() = Sent(folder, "GPIB0-2")
                   ' The filter keeps a ":NUM:VAL?" line only when the line before it differs, so
                   ' a run of repeated reads collapses to one. NumElem2 sets two items and ranges
                   ' (elements 1 and 2). NumElem0 with Elem2 sets a single item on element 2.
                   Assert.Equal({":NUM:ITEM1 UDC,1", ":INP:VOLT:RANG:ELEM1 10V", ":NUM:ITEM2 UDC,2", ":INP:VOLT:RANG:ELEM2 10V", ":NUM:VAL?",
                                 ":NUM:ITEM1 UDC,2", ":INP:VOLT:RANG:ELEM2 5V"},
                                wt1600.Where(Function(line, i) i = 0 OrElse line <> ":NUM:VAL?" OrElse wt1600(i - 1) <> line).ToArray())
                   ' The element count set by the WT1600 function is kept for its monitor: each reading gives two values.
                   Dim values As String() = CsvRows(folder).Select(Function(row) row(1)).ToArray()
                   Assert.NotEmpty(values)
                   ' Each reply "1.5E+00,2.0E+00" must be recorded as "1.5" then "2", with an even
                   ' number of values; an odd count makes the repeated pairs fall one short.
                   Assert.Equal(Enumerable.Repeat({"1.5", "2"}, values.Length \ 2).SelectMany(Function(pair) pair).ToArray(), values)
                   ' The WT3000E, WT1900 and WT500 all write to address 6. The traced setup is:
                   ' Elem1 at 100 V DC, then current item IDC on element 2 at the 5 A range, then
                   ' IRMS on element 1 at the 2 A range.
                   Assert.Equal({":INP:CURR:MODE:ELEM1 DC", ":INP:VOLT:MODE:ELEM1 DC", ":INP:VOLT:RANG:ELEM1 100V", ":NUM:ITEM1 U,1,TOTAL",
                                 ":NUM:ITEM1 IDC,2,TOTAL", ":INP:CURR:RANG:ELEM2 5A",
                                 ":NUM:ITEM1 IRMS,1,TOTAL", ":INP:CURR:RANG:ELEM1 2A"}, Sent(folder, "GPIB0-6"))
               End Sub)
    End Sub
End Class
