' A Windows Forms tool that builds, saves and runs test procedures kept in .cpm text files, where
' each procedure is a list of sections, each section a list of test points, and each test point a
' list of StdFunc steps. The edit controls work on EditTestRecord, with EditTPList holding the
' steps of the test point being composed, and the Save buttons and LoadEditData write and read
' that tree in one fixed line layout. LoadRunData fills RunTestRecord from the same layout, and
' RunNewThread then starts a BackgroundWorker that runs one section per pass. Each pass appends
' its readings to a CSV file through ProgressChanged. RunWorkerCompleted then restarts the same
' worker on the next section whose instruments are not already claimed in registeredStandards, so
' several runs can share instruments without two of them using one at the same time. RunNewThread
' reads RunTestRecord(0), so a run file must be loaded before a run is started.
Imports NationalInstruments.NI4882
Imports NationalInstruments
Imports System.ComponentModel
Public Class Form1
    ''' <summary>
    ''' Sections being edited, kept index-for-index with cmbSection.Items; cmbSection.SelectedIndex
    ''' chooses whose TPList is shown in clbTestRecord.
    ''' </summary>
    Private EditTestRecord As List(Of Section)
    ''' <summary>
    ''' Filled by LoadRunData and read by RunNewThread, which hands each run its own bkgData built
    ''' from it.
    ''' </summary>
    Private RunTestRecord As List(Of Section)
    ''' <summary>
    ''' Steps of the test point being composed, kept index-for-index with clbTP.Items; the add and
    ''' replace handlers give each new TestPoint a new list filled from this one, so clearing it
    ''' later does not empty a stored test point.
    ''' </summary>
    Private EditTPList As List(Of StdFunc)
    ''' <summary>
    ''' Full path Save writes to; empty until a file is opened in the editor or written with Save
    ''' As.
    ''' </summary>
    Private editPath As String
    ''' <summary>
    ''' One entry per running procedure, appended together with its tab and removed at the same
    ''' index, so an entry's position here matches its tab's position in tcbCalibrations.
    ''' </summary>
    Private myThreads As List(Of ThreadData)
    ''' <summary>
    ''' Instrument names currently claimed by any running section, shared by all runs; a name
    ''' present here blocks every other run from starting a section that uses it.
    ''' </summary>
    Private registeredStandards As List(Of String)
    ''' <summary>
    ''' Holds the value returned by one instrument step in ExecuteThreadCommand and is later handed
    ''' to that same reader type's Monitor call; one field serves all workers.
    ''' </summary>
    Private uutData As Integer

    ''' <summary>
    ''' Readings gathered during one worker pass, stored as four lists that grow together so that
    ''' index i in each describes the same reading.
    ''' </summary>
    Private Class collectedData
        Public myVals As List(Of Double)
        Public valNames As List(Of String)
        Public timeStamps As List(Of String)
        Public timeInMil As List(Of Long)
        ''' <summary>
        ''' First entry not yet written to the CSV; ProgressChanged writes from here to the end, and
        ''' the worker moves it to the list count after each report.
        ''' </summary>
        Public saveIndex As Integer
        Public savePath As String
        Public Sub New()
            myVals = New List(Of Double)
            valNames = New List(Of String)
            timeStamps = New List(Of String)
            timeInMil = New List(Of Long)
            saveIndex = 0
            ' Only a default; DoWork replaces it with the run's CSV path before any reading is
            ' stored.
            savePath = My.Computer.FileSystem.CurrentDirectory
        End Sub
    End Class
    ''' <summary>
    ''' State of one run that travels between worker passes as e.Argument and e.Result, so a run
    ''' resumes where the previous pass stopped.
    ''' </summary>
    Public Class bkgData
        Public mySections As List(Of Section)
        ''' <summary>
        ''' Parallel to mySections; a section is marked True by RunWorkerCompleted once a pass over
        ''' it ends without cancel or error.
        ''' </summary>
        Public finishedSections As List(Of Boolean)
        ''' <summary>
        ''' Index of the section to run; GetNextSection also puts -1 here for "wait for instruments"
        ''' and -2 for "nothing left".
        ''' </summary>
        Public currentSection As Integer
        Public startDate As String
        Public Sub New(ByVal sectionList As List(Of Section))
            ' A new list is built so that a later RunTestRecord.Clear in LoadRunData does not
            ' change the sections of a run already going.
            mySections = New List(Of Section)
            finishedSections = New List(Of Boolean)
            For Each sect As Section In sectionList
                mySections.Add(sect)
                finishedSections.Add(False)
            Next
            currentSection = 0
            ' The "/" and ":" separators are removed because this text becomes part of the CSV
            ' file name in DoWork; the same text is used for every pass of the run, so all its
            ' sections append to one file.
            startDate = Date.Now.ToString
            startDate = startDate.Replace("/", "")
            startDate = startDate.Replace(":", "")
        End Sub
    End Class
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        OpenFileDialog1.InitialDirectory = My.Computer.FileSystem.CurrentDirectory
        OpenFileDialog1.Filter = "cpm files (*.cpm)|*.cpm|All files (*.*)|*.*"
        OpenFileDialog1.FilterIndex = 1
        OpenFileDialog1.RestoreDirectory = False
        SaveFileDialog1.Filter = "cpm files (*.cpm)|*.cpm"
        SaveFileDialog1.RestoreDirectory = False
        ' Populating the combos sets SelectedIndex 0, which fires
        ' cmbStdsFuncs_SelectedIndexChanged and fills cmbCommonCmds for the first entry before any
        ' list below exists; that handler touches none of them.
        PopulateStdsFuncs()
        PopulateUnits()
        EditTestRecord = New List(Of Section)
        RunTestRecord = New List(Of Section)
        EditTPList = New List(Of StdFunc)
        registeredStandards = New List(Of String)
        editPath = ""
        myThreads = New List(Of ThreadData)
        ' Kept off; ExecuteThreadCommand turns it on only while a message step's box is open.
        Timer1.Enabled = False

    End Sub

    ''' <summary>
    ''' Shows only the file name, e.g. "dir\proc.cpm" gives start just past the last "\" and text
    ''' "proc.cpm"; LoadRunData reads through OpenFileDialog1.OpenFile, so it relies on the dialog
    ''' still holding this choice.
    ''' </summary>
    Private Sub btnRunBrowseCal_Click(sender As Object, e As EventArgs) Handles btnRunBrowseCal.Click
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            Dim filename As String = OpenFileDialog1.FileName
            Dim start As Integer = filename.LastIndexOf("\") + 1
            Dim length As Integer = filename.Length - start
            txtRunOpenCal.Text = filename.Substring(start, length)
            LoadRunData()
        End If
    End Sub

    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        ' Does nothing until a run file has been chosen and its name shown.
        If txtRunOpenCal.Text <> "" Then
            RunDialog.Show()
            RunDialog.CalibrationName(txtRunOpenCal.Text)
        End If
    End Sub

    ''' <summary>
    ''' Loads a file into the editor; LoadEditData also keeps the full path in editPath so Save
    ''' writes back to it.
    ''' </summary>
    Private Sub btnEditOpen_Click(sender As Object, e As EventArgs) Handles btnEditOpen.Click
        If OpenFileDialog1.ShowDialog = DialogResult.OK Then
            Dim filename As String = OpenFileDialog1.FileName
            Dim start As Integer = filename.LastIndexOf("\") + 1
            Dim length As Integer = filename.Length - start
            txtEditOpen.Text = filename.Substring(start, length)
            LoadEditData()
        End If
    End Sub

    'save to the file that matches the open file
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' File layout, which LoadRunData and LoadEditData read back in this exact order. Each
        ' section starts with a "*" line: test record name, ",,," and section name. Each test
        ' point has a "&" name line, then execLast and isActive. Each function has a "^" name
        ' line, then primary value, primary unit, secondary value, secondary unit, alt command and
        ' max time, one per line. An existing file at editPath is overwritten. With no file opened
        ' or saved yet, Save asks for one as Save As does.
        If editPath = "" Then
            ' Save As writes the file and sets editPath, so later Saves go to the chosen file
            ' without asking.
            btnSaveAs_Click(sender, e)
            Exit Sub
        End If
        Dim sw As New System.IO.StreamWriter(editPath)
        For Each sect As Section In EditTestRecord
            Dim tp As TestPoint
            ' Every section gets the one record name typed in txtTestRecord, so all sections in
            ' the file carry the same test name.
            sect.testName = txtTestRecord.Text
            'write section name
            sw.WriteLine("*" + sect.testName + ",,," + sect.myName)
            For Each tp In sect.TPList
                sw.WriteLine("&" + tp.myName)
                sw.WriteLine(tp.execLast.ToString)
                sw.WriteLine(tp.isActive.ToString)
                For Each sf As StdFunc In tp.listStdFunc
                    sw.WriteLine("^" + sf.myName)
                    sw.WriteLine(sf.primaryVal.ToString)
                    sw.WriteLine(sf.primaryUnit)
                    sw.WriteLine(sf.secondaryVal.ToString)
                    sw.WriteLine(sf.secondaryUnit)
                    sw.WriteLine(sf.altCommand)
                    sw.WriteLine(sf.maxTime.ToString)
                Next
            Next
        Next

        If sw IsNot Nothing Then
            sw.Close()
        End If
        ' Chr(13) puts the path on its own line in the box.
        MessageBox.Show("File saved to" + Chr(13) + editPath)
    End Sub

    'create new file wiht save as dialog
    Private Sub btnSaveAs_Click(sender As Object, e As EventArgs) Handles btnSaveAs.Click
        ' Writes the same layout as btnSave_Click; editPath is only set after writing, so a
        ' cancelled dialog leaves the current target unchanged.
        If SaveFileDialog1.ShowDialog = DialogResult.OK Then
            Dim sw As New System.IO.StreamWriter(SaveFileDialog1.FileName)
            If sw IsNot Nothing Then
                For Each sect As Section In EditTestRecord
                    Dim tp As TestPoint
                    sect.testName = txtTestRecord.Text
                    'write section name
                    sw.WriteLine("*" + sect.testName + ",,," + sect.myName)
                    For Each tp In sect.TPList
                        sw.WriteLine("&" + tp.myName)
                        sw.WriteLine(tp.execLast.ToString)
                        sw.WriteLine(tp.isActive.ToString)
                        For Each sf As StdFunc In tp.listStdFunc
                            sw.WriteLine("^" + sf.myName)
                            sw.WriteLine(sf.primaryVal.ToString)
                            sw.WriteLine(sf.primaryUnit)
                            sw.WriteLine(sf.secondaryVal.ToString)
                            sw.WriteLine(sf.secondaryUnit)
                            sw.WriteLine(sf.altCommand)
                            sw.WriteLine(sf.maxTime.ToString)
                        Next
                    Next
                Next
                sw.Close()
                MessageBox.Show("File saved to" + Chr(13) + SaveFileDialog1.FileName)
                editPath = SaveFileDialog1.FileName
            End If
        End If
    End Sub

    ''' <summary>
    ''' Redraws the test point list for the chosen section; a -1 index from clearing the combo is
    ''' ignored.
    ''' </summary>
    Private Sub cmbSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbSection.SelectedIndexChanged
        If cmbSection.SelectedIndex >= 0 Then
            LoadEditSection(cmbSection.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Removes at one index from both cmbSection.Items and EditTestRecord so they stay aligned,
    ''' then selects the item that moved into the gap or the new last one; e.g. removing index 2 of
    ''' 3 selects index 1.
    ''' </summary>
    Private Sub btnRemoveSection_Click(sender As Object, e As EventArgs) Handles btnRemoveSection.Click
        'get selected
        Dim i As Integer = cmbSection.SelectedIndex
        If i >= 0 And i < cmbSection.Items.Count Then
            'remove
            cmbSection.Items.RemoveAt(i)
            EditTestRecord.RemoveAt(i)
            'get new selected index
            If i >= cmbSection.Items.Count Then
                i = cmbSection.Items.Count - 1
            End If
            'select
            If i >= 0 Then
                cmbSection.SelectedIndex = i
            Else
                ' With no section left nothing fires a redraw, so the test point list is emptied
                ' here by hand.
                clbTestRecord.Items.Clear()
            End If
        End If
    End Sub

    Private Sub btnAddSection_Click(sender As Object, e As EventArgs) Handles btnAddSection.Click
        SectionDialog.Show()
    End Sub

    ''' <summary>
    ''' Inserts before the selected test point, or at position 0 when none is selected; when that
    ''' position is at or past the end the test point is appended instead.
    ''' </summary>
    Private Sub btnAddTPBefore_Click(sender As Object, e As EventArgs) Handles btnAddTPBefore.Click
        Dim myIndex As Integer
        myIndex = clbTestRecord.SelectedIndex
        If myIndex < 0 Then
            myIndex = 0
        End If
        If cmbSection.SelectedIndex >= 0 Then
            If EditTestRecord(cmbSection.SelectedIndex).TPList.Count <= myIndex Then
                Dim newList As New List(Of StdFunc)
                For Each f As StdFunc In EditTPList
                    newList.Add(f)
                Next
                ' New test points start active (checked) and take their run-last flag from
                ' chkExcLast.
                EditTestRecord(cmbSection.SelectedIndex).TPList.Add(New TestPoint(txtTPName.Text, chkExcLast.Checked, True, newList))
                clbTestRecord.Items.Add(txtTPName.Text)
                clbTestRecord.SetItemChecked(myIndex, True)
            Else
                Dim newList As New List(Of StdFunc)
                For Each f As StdFunc In EditTPList
                    newList.Add(f)
                Next
                EditTestRecord(cmbSection.SelectedIndex).TPList.Insert(myIndex, New TestPoint(txtTPName.Text, chkExcLast.Checked, True, newList))
                clbTestRecord.Items.Insert(myIndex, txtTPName.Text)
                clbTestRecord.SetItemChecked(myIndex, True)
            End If
            clbTestRecord.SelectedIndex = myIndex
        End If
    End Sub

    ''' <summary>
    ''' Inserts after the selected test point: SelectedIndex + 1, so no selection gives 0 and a
    ''' selected last item of 5 gives 5, which equals the count and appends.
    ''' </summary>
    Private Sub btnAddTPAfter_Click(sender As Object, e As EventArgs) Handles btnAddTPAfter.Click
        Dim myIndex As Integer
        myIndex = clbTestRecord.SelectedIndex + 1
        If myIndex < 0 Then
            myIndex = 0
        End If
        If cmbSection.SelectedIndex >= 0 Then
            If EditTestRecord(cmbSection.SelectedIndex).TPList.Count <= myIndex Then
                Dim newList As New List(Of StdFunc)
                For Each f As StdFunc In EditTPList
                    newList.Add(f)
                Next
                EditTestRecord(cmbSection.SelectedIndex).TPList.Add(New TestPoint(txtTPName.Text, chkExcLast.Checked, True, newList))
                clbTestRecord.Items.Add(txtTPName.Text)
                clbTestRecord.SetItemChecked(myIndex, True)
            Else
                Dim newList As New List(Of StdFunc)
                For Each f As StdFunc In EditTPList
                    newList.Add(f)
                Next
                EditTestRecord(cmbSection.SelectedIndex).TPList.Insert(myIndex, New TestPoint(txtTPName.Text, chkExcLast.Checked, True, newList))
                clbTestRecord.Items.Insert(myIndex, txtTPName.Text)
                clbTestRecord.SetItemChecked(myIndex, True)
            End If
            clbTestRecord.SelectedIndex = myIndex
        End If
    End Sub

    ''' <summary>
    ''' Replaces the selected test point by removal and insertion at the same index in both the
    ''' model list and the checked list; with an empty section it appends instead.
    ''' </summary>
    Private Sub btnTPReplace_Click(sender As Object, e As EventArgs) Handles btnTPReplace.Click
        Dim myIndex As Integer
        myIndex = clbTestRecord.SelectedIndex
        If myIndex < 0 Then
            myIndex = 0
        End If
        If cmbSection.SelectedIndex >= 0 Then
            If EditTestRecord(cmbSection.SelectedIndex).TPList.Count <= myIndex Then
                Dim newList As New List(Of StdFunc)
                For Each f As StdFunc In EditTPList
                    newList.Add(f)
                Next
                EditTestRecord(cmbSection.SelectedIndex).TPList.Add(New TestPoint(txtTPName.Text, chkExcLast.Checked, True, newList))
                clbTestRecord.Items.Add(txtTPName.Text)
                clbTestRecord.SetItemChecked(myIndex, True)
            Else
                Dim newList As New List(Of StdFunc)
                For Each f As StdFunc In EditTPList
                    newList.Add(f)
                Next
                EditTestRecord(cmbSection.SelectedIndex).TPList.RemoveAt(myIndex)
                EditTestRecord(cmbSection.SelectedIndex).TPList.Insert(myIndex, New TestPoint(txtTPName.Text, chkExcLast.Checked, True, newList))
                clbTestRecord.Items.RemoveAt(myIndex)
                clbTestRecord.Items.Insert(myIndex, txtTPName.Text)
                clbTestRecord.SetItemChecked(myIndex, True)
            End If
            clbTestRecord.SelectedIndex = myIndex
        End If
    End Sub

    ''' <summary>
    ''' Same index rule as the test point handlers, applied to clbTP and EditTPList; the shown text
    ''' is the step name, " :", then only the parts that are set, e.g. value 10 with unit "V" and
    ''' nothing else gives "Monitor : 10 V".
    ''' </summary>
    Private Sub btnAddFuncBefore_Click(sender As Object, e As EventArgs) Handles btnAddFuncBefore.Click
        Dim myIndex As Integer
        myIndex = clbTP.SelectedIndex
        If myIndex < 0 Then
            myIndex = 0
        End If
        If EditTPList.Count <= myIndex Then
            EditTPList.Add(New StdFunc(cmbStdsFuncs.SelectedItem.ToString, cmbPrimary.SelectedItem.ToString, cmbSecondary.SelectedItem.ToString, txtAlt.Text, nudPrimary.Value, nudSecondary.Value, Convert.ToInt32(nudMaxTime.Value)))
            Dim tpname As String = " :"
            ' Unit index 0 is the empty unit added first in PopulateUnits, so an index above 0
            ' means a unit was chosen.
            If cmbPrimary.SelectedIndex > 0 Then
                tpname = tpname + " " + nudPrimary.Value.ToString + " " + cmbPrimary.SelectedItem.ToString
            End If
            If cmbSecondary.SelectedIndex > 0 Then
                tpname = tpname + ", " + nudSecondary.Value.ToString + " " + cmbSecondary.SelectedItem.ToString
            End If
            If txtAlt.Text <> "" Then
                tpname = tpname + ", " + txtAlt.Text
            End If
            clbTP.Items.Add(cmbStdsFuncs.SelectedItem.ToString + tpname)
        Else
            EditTPList.Insert(myIndex, New StdFunc(cmbStdsFuncs.SelectedItem.ToString, cmbPrimary.SelectedItem.ToString, cmbSecondary.SelectedItem.ToString, txtAlt.Text, nudPrimary.Value, nudSecondary.Value, Convert.ToInt32(nudMaxTime.Value)))
            Dim tpname As String = " :"
            If cmbPrimary.SelectedIndex > 0 Then
                tpname = tpname + " " + nudPrimary.Value.ToString + " " + cmbPrimary.SelectedItem.ToString
            End If
            If cmbSecondary.SelectedIndex > 0 Then
                tpname = tpname + ", " + nudSecondary.Value.ToString + " " + cmbSecondary.SelectedItem.ToString
            End If
            If txtAlt.Text <> "" Then
                tpname = tpname + ", " + txtAlt.Text
            End If
            clbTP.Items.Insert(myIndex, cmbStdsFuncs.SelectedItem.ToString + tpname)
        End If
        clbTP.SelectedIndex = myIndex
    End Sub

    ''' <summary>
    ''' Inserts after the selected step: SelectedIndex + 1, so no selection gives 0 and a selected
    ''' last step appends.
    ''' </summary>
    Private Sub btnAddFuncAfter_Click(sender As Object, e As EventArgs) Handles btnAddFuncAfter.Click
        Dim myIndex As Integer
        myIndex = clbTP.SelectedIndex + 1
        If myIndex < 0 Then
            myIndex = 0
        End If
        If EditTPList.Count <= myIndex Then
            EditTPList.Add(New StdFunc(cmbStdsFuncs.SelectedItem.ToString, cmbPrimary.SelectedItem.ToString, cmbSecondary.SelectedItem.ToString, txtAlt.Text, nudPrimary.Value, nudSecondary.Value, Convert.ToInt32(nudMaxTime.Value)))
            Dim tpname As String = " :"
            If cmbPrimary.SelectedIndex > 0 Then
                tpname = tpname + " " + nudPrimary.Value.ToString + " " + cmbPrimary.SelectedItem.ToString
            End If
            If cmbSecondary.SelectedIndex > 0 Then
                tpname = tpname + ", " + nudSecondary.Value.ToString + " " + cmbSecondary.SelectedItem.ToString
            End If
            If txtAlt.Text <> "" Then
                tpname = tpname + ", " + txtAlt.Text
            End If
            clbTP.Items.Add(cmbStdsFuncs.SelectedItem.ToString + tpname)
        Else
            EditTPList.Insert(myIndex, New StdFunc(cmbStdsFuncs.SelectedItem.ToString, cmbPrimary.SelectedItem.ToString, cmbSecondary.SelectedItem.ToString, txtAlt.Text, nudPrimary.Value, nudSecondary.Value, Convert.ToInt32(nudMaxTime.Value)))
            Dim tpname As String = " :"
            If cmbPrimary.SelectedIndex > 0 Then
                tpname = tpname + " " + nudPrimary.Value.ToString + " " + cmbPrimary.SelectedItem.ToString
            End If
            If cmbSecondary.SelectedIndex > 0 Then
                tpname = tpname + ", " + nudSecondary.Value.ToString + " " + cmbSecondary.SelectedItem.ToString
            End If
            If txtAlt.Text <> "" Then
                tpname = tpname + ", " + txtAlt.Text
            End If
            clbTP.Items.Insert(myIndex, cmbStdsFuncs.SelectedItem.ToString + tpname)
        End If
        clbTP.SelectedIndex = myIndex
    End Sub

    ''' <summary>
    ''' Replaces the selected step in EditTPList and clbTP at the same index; with no steps yet it
    ''' appends.
    ''' </summary>
    Private Sub btnFuncReplace_Click(sender As Object, e As EventArgs) Handles btnFuncReplace.Click
        Dim myIndex As Integer
        myIndex = clbTP.SelectedIndex
        If myIndex < 0 Then
            myIndex = 0
        End If
        If EditTPList.Count <= myIndex Then
            EditTPList.Add(New StdFunc(cmbStdsFuncs.SelectedItem.ToString, cmbPrimary.SelectedItem.ToString, cmbSecondary.SelectedItem.ToString, txtAlt.Text, nudPrimary.Value, nudSecondary.Value, Convert.ToInt32(nudMaxTime.Value)))
            Dim tpname As String = " :"
            If cmbPrimary.SelectedIndex > 0 Then
                tpname = tpname + " " + nudPrimary.Value.ToString + " " + cmbPrimary.SelectedItem.ToString
            End If
            If cmbSecondary.SelectedIndex > 0 Then
                tpname = tpname + ", " + nudSecondary.Value.ToString + " " + cmbSecondary.SelectedItem.ToString
            End If
            If txtAlt.Text <> "" Then
                tpname = tpname + ", " + txtAlt.Text
            End If
            clbTP.Items.Add(cmbStdsFuncs.SelectedItem.ToString + tpname)
        Else
            ' The model entry and the display text are removed and reinserted at one index so
            ' EditTPList and clbTP stay aligned.
            EditTPList.RemoveAt(myIndex)
            EditTPList.Insert(myIndex, New StdFunc(cmbStdsFuncs.SelectedItem.ToString, cmbPrimary.SelectedItem.ToString, cmbSecondary.SelectedItem.ToString, txtAlt.Text, nudPrimary.Value, nudSecondary.Value, Convert.ToInt32(nudMaxTime.Value)))
            clbTP.Items.RemoveAt(myIndex)
            Dim tpname As String = " :"
            If cmbPrimary.SelectedIndex > 0 Then
                tpname = tpname + " " + nudPrimary.Value.ToString + " " + cmbPrimary.SelectedItem.ToString
            End If
            If cmbSecondary.SelectedIndex > 0 Then
                tpname = tpname + ", " + nudSecondary.Value.ToString + " " + cmbSecondary.SelectedItem.ToString
            End If
            If txtAlt.Text <> "" Then
                tpname = tpname + ", " + txtAlt.Text
            End If
            clbTP.Items.Insert(myIndex, cmbStdsFuncs.SelectedItem.ToString + tpname)
        End If
        clbTP.SelectedIndex = myIndex
    End Sub

    ''' <summary>
    ''' A right click removes the selected step from both lists, then selects the step that moved
    ''' into its place or the new last one.
    ''' </summary>
    Private Sub clbTP_MouseUp(sender As Object, e As MouseEventArgs) Handles clbTP.MouseUp
        If e.Button = MouseButtons.Right Then
            'remove
            'get selected
            Dim i As Integer = clbTP.SelectedIndex

            If i >= 0 And i < clbTP.Items.Count Then
                'remove
                EditTPList.RemoveAt(i)
                clbTP.Items.RemoveAt(i)
                'get new selected index
                If i >= clbTP.Items.Count Then
                    i = clbTP.Items.Count - 1
                End If
                'select
                If i >= 0 Then
                    clbTP.SelectedIndex = i
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' A left double-click loads the selected step into the edit controls.
    ''' </summary>
    Private Sub clbTP_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles clbTP.MouseDoubleClick
        If e.Button = MouseButtons.Left Then
            btnPullSFData_Click(sender, New EventArgs)
        End If
    End Sub

    'pulls data for current clbTP index to edit screen
    Private Sub btnPullSFData_Click(sender As Object, e As EventArgs) Handles btnPullSFData.Click
        Dim myIndex As Integer = clbTP.SelectedIndex
        If myIndex >= 0 And myIndex < clbTP.Items.Count Then
            Dim mySF As StdFunc = EditTPList(myIndex)
            cmbStdsFuncs.SelectedItem = mySF.myName
            ' The stored values must lie within each NumericUpDown's Minimum and Maximum, since
            ' setting Value outside that range throws.
            nudPrimary.Value = mySF.primaryVal
            cmbPrimary.SelectedItem = mySF.primaryUnit
            nudSecondary.Value = mySF.secondaryVal
            cmbSecondary.SelectedItem = mySF.secondaryUnit
            txtAlt.Text = mySF.altCommand
            nudMaxTime.Value = mySF.maxTime
        End If
    End Sub

    ''' <summary>
    ''' A right click removes the selected test point from the shown section and both lists, then
    ''' moves the selection as for steps.
    ''' </summary>
    Private Sub clbTestRecord_MouseUp(sender As Object, e As MouseEventArgs) Handles clbTestRecord.MouseUp
        If e.Button = MouseButtons.Right Then
            Dim myIndex As Integer = clbTestRecord.SelectedIndex

            If myIndex >= 0 And myIndex < clbTestRecord.Items.Count Then
                'remove
                EditTestRecord(cmbSection.SelectedIndex).TPList.RemoveAt(myIndex)
                clbTestRecord.Items.RemoveAt(myIndex)
                'get new selected index
                If myIndex >= clbTestRecord.Items.Count Then
                    myIndex = clbTestRecord.Items.Count - 1
                End If
                'select
                If myIndex >= 0 Then
                    clbTestRecord.SelectedIndex = myIndex
                End If
            End If
        End If
    End Sub

    'pulls data on clicked TP to TP panel
    Private Sub btnPullTPData_Click(sender As Object, e As EventArgs) Handles btnPullTPData.Click
        Dim myIndex As Integer = clbTestRecord.SelectedIndex
        If myIndex >= 0 Then
            Dim myTP As TestPoint = EditTestRecord(cmbSection.SelectedIndex).TPList(myIndex)
            txtTPName.Text = myTP.myName
            chkExcLast.Checked = myTP.execLast
            clbTP.Items.Clear()
            EditTPList.Clear()
            For Each sf As StdFunc In myTP.listStdFunc
                EditTPList.Add(sf)
                Dim tpname As String = " :"
                ' An empty stored unit is the "no unit" entry, so the text matches what the add
                ' handlers built from unit index 0.
                If sf.primaryUnit <> "" Then
                    tpname = tpname + " " + sf.primaryVal.ToString + " " + sf.primaryUnit
                End If
                If sf.secondaryUnit <> "" Then
                    tpname = tpname + ", " + sf.secondaryVal.ToString + " " + sf.secondaryUnit
                End If
                If sf.altCommand <> "" Then
                    tpname = tpname + ", " + sf.altCommand
                End If
                clbTP.Items.Add(sf.myName + tpname)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Refills the quick command list for the chosen entry and clears txtAlt; entries with an empty
    ''' Case branch get no quick commands.
    ''' </summary>
    Private Sub cmbStdsFuncs_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbStdsFuncs.SelectedIndexChanged
        cmbCommonCmds.Items.Clear()
        txtAlt.Text = ""
        Select Case cmbStdsFuncs.SelectedItem.ToString
            Case "Fluke 5500"
                cmbCommonCmds.Items.Add("Operate")
                cmbCommonCmds.Items.Add("Standby")
                cmbCommonCmds.Items.Add("Reset")
                cmbCommonCmds.Items.Add("Rangelock")
                cmbCommonCmds.Items.Add("2-Wire Comp")
                cmbCommonCmds.Items.Add("4-Wire Comp")
                cmbCommonCmds.Items.Add("Frequency")
                cmbCommonCmds.Items.Add("Phase")
                cmbCommonCmds.Items.Add("Sinewave")
                cmbCommonCmds.Items.Add("Double Sinewave")
                cmbCommonCmds.Items.Add("Squarewave")
                cmbCommonCmds.Items.Add("Double Squarewave")
            Case "Fluke 5520"
                cmbCommonCmds.Items.Add("Operate")
                cmbCommonCmds.Items.Add("Standby")
                cmbCommonCmds.Items.Add("Reset")
                cmbCommonCmds.Items.Add("Rangelock")
                cmbCommonCmds.Items.Add("2-Wire Comp")
                cmbCommonCmds.Items.Add("4-Wire Comp")
                cmbCommonCmds.Items.Add("Frequency")
                cmbCommonCmds.Items.Add("Phase")
                cmbCommonCmds.Items.Add("Sinewave")
                cmbCommonCmds.Items.Add("Double Sinewave")
                cmbCommonCmds.Items.Add("Squarewave")
                cmbCommonCmds.Items.Add("Double Squarewave")
                cmbCommonCmds.Items.Add("Current Post 20A")
            Case "Fluke 5730"
                cmbCommonCmds.Items.Add("Operate")
                cmbCommonCmds.Items.Add("Standby")
                cmbCommonCmds.Items.Add("Reset")
                cmbCommonCmds.Items.Add("Rangelock")
                cmbCommonCmds.Items.Add("2-Wire R_Comp")
                cmbCommonCmds.Items.Add("Ext Sense")
                cmbCommonCmds.Items.Add("Ext Guard")
                cmbCommonCmds.Items.Add("52120 LComp")
                cmbCommonCmds.Items.Add("52120 Post")
                cmbCommonCmds.Items.Add("Boost")
            Case "Fluke 5790"
            Case "Fluke 8508"
                cmbCommonCmds.Items.Add("Reset")
                cmbCommonCmds.Items.Add("Digits")
                cmbCommonCmds.Items.Add("Fast")
                cmbCommonCmds.Items.Add("Normal Ohms")
                cmbCommonCmds.Items.Add("2-Wire Mode")
                cmbCommonCmds.Items.Add("4-Wire Mode")
                cmbCommonCmds.Items.Add("LoI")
                cmbCommonCmds.Items.Add("Filter")
                cmbCommonCmds.Items.Add("Low Frequency AC")
                cmbCommonCmds.Items.Add("Normal Frequency AC")
                cmbCommonCmds.Items.Add("Transfer")
                cmbCommonCmds.Items.Add("Zero Range")
                cmbCommonCmds.Items.Add("Zero Function")
                cmbCommonCmds.Items.Add("External Trigger")
            Case "HP 3458"
            Case "Yokogawa WT3000E"
                cmbCommonCmds.Items.Add("Reset")
                cmbCommonCmds.Items.Add("Element")
                cmbCommonCmds.Items.Add("Frequency")
                cmbCommonCmds.Items.Add("External Sensor")
                cmbCommonCmds.Items.Add("Number of Elements")
            Case "Yokogawa WT1900"
                cmbCommonCmds.Items.Add("Reset")
                cmbCommonCmds.Items.Add("Element")
                cmbCommonCmds.Items.Add("Frequency")
                cmbCommonCmds.Items.Add("External Sensor")
                cmbCommonCmds.Items.Add("Number of Elements")
            Case "Yokogawa WT1600"
                cmbCommonCmds.Items.Add("Reset")
                cmbCommonCmds.Items.Add("Element")
                cmbCommonCmds.Items.Add("Frequency")
                cmbCommonCmds.Items.Add("External Sensor")
                cmbCommonCmds.Items.Add("Number of Elements")
            Case "Yokogawa WT500"
                cmbCommonCmds.Items.Add("Reset")
                cmbCommonCmds.Items.Add("Element")
                cmbCommonCmds.Items.Add("Frequency")
                cmbCommonCmds.Items.Add("External Sensor")
                cmbCommonCmds.Items.Add("Number of Elements")
            Case "Monitor"
                cmbCommonCmds.Items.Add("Fluke 5790")
                cmbCommonCmds.Items.Add("Fluke 8508")
                cmbCommonCmds.Items.Add("HP 3458")
                cmbCommonCmds.Items.Add("Yokogawa WT3000E")
                cmbCommonCmds.Items.Add("Yokogawa WT1900")
                cmbCommonCmds.Items.Add("Yokogawa WT1600")
                cmbCommonCmds.Items.Add("Yokogawa WT500")
            Case "Wait"
            Case "Message"
        End Select
    End Sub

    ''' <summary>
    ''' Appends the text mapped from the chosen quick command to txtAlt, so several can be chained;
    ''' e.g. "Operate" then "Rangelock" gives ";OPER;RANGELCK ON".
    ''' </summary>
    Private Sub cmbCommonCmds_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCommonCmds.SelectedIndexChanged
        Dim myCmd As String = ""
        Select Case cmbCommonCmds.SelectedItem
            Case "Digits"
                myCmd = ",RESL8"
            Case "Fast"
                myCmd = ",FAST_OFF"
            Case "Low Frequency AC"
                myCmd = ",FILT10HZ,DCCP"
            Case "Normal Frequency AC"
                myCmd = ",FILT40HZ,ACCP"
            Case "Transfer"
                myCmd = ",TFER_ON"
            Case "Filter"
                myCmd = ",FILT_ON"
            Case "Normal Ohms"
                myCmd = ",NormalOhms"
            Case "2-Wire Mode"
                myCmd = ",TWO_WR"
            Case "4-Wire Mode"
                myCmd = ",FOUR_WR"
            Case "LoI"
                myCmd = ",LOI_ON"
            Case "Zero Range"
                myCmd = "ZERO?"
            Case "Zero Function"
                myCmd = "MZERO?"
            Case "External Trigger"
                myCmd = "TRG_SRCE EXT"
            Case "Operate"
                myCmd = ";OPER"
            Case "Standby"
                myCmd = ";STBY"
            Case "Reset"
                myCmd = "*RST"
            Case "Rangelock"
                myCmd = ";RANGELCK ON"
            Case "2-Wire Comp"
                myCmd = ";ZCOMP WIRE2"
            Case "4-Wire Comp"
                myCmd = ";ZCOMP WIRE4"
            Case "Ext Sense"
                myCmd = ";EXTSENSE ON"
            Case "Frequency"
                myCmd = ", 0 Hz"
            Case "Phase"
                myCmd = ";PHASE 0 DEG"
            Case "Sinewave"
                myCmd = ";WAVE SINE"
            Case "Double Sinewave"
                myCmd = ";WAVE SINE, SINE"
            Case "Squarewave"
                myCmd = ";WAVE SQUARE"
            Case "Double Squarewave"
                myCmd = ";WAVE SQUARE, SQUARE"
            Case "Current Post 20A"
                myCmd = ";CUR_POST A20"
            Case "Element"
                myCmd = ", Elem1"
            Case "Number of Elements"
                myCmd = ", NumElem4"
            Case "External Sensor"
                myCmd = ", Ext. Sensor"
            Case "Fluke 5790"
                ' Monitor entries have the form "name*rate;", which Monitor splits on ";" and
                ' whose number after "*" it reads as the settle rate; "*0" starts every device at
                ' rate 0.
                myCmd = "Fluke 5790*0;"
            Case "Fluke 8508"
                myCmd = "Fluke 8508*0;"
            Case "HP 3458"
                myCmd = "HP 3458*0;"
            Case "Yokogawa WT3000E"
                myCmd = "Yokogawa WT3000E*0;"
            Case "Yokogawa WT1900"
                myCmd = "Yokogawa WT1900*0;"
            Case "Yokogawa WT1600"
                myCmd = "Yokogawa WT1600*0;"
            Case "Yokogawa WT500"
                myCmd = "Yokogawa WT500*0;"
            Case "Ext Guard"
                myCmd = "; EXTGUARD ON"
            Case "52120 LComp"
                myCmd = "; LCOMP_52120 ON"
            Case "52120 Post"
                myCmd = "; POST_52120 LO52120"
            Case "2-Wire R_Comp"
                myCmd = "; RCOMP ON"
            Case "Boost"
                myCmd = "; BOOST ON"
        End Select
        ' An item with no Case adds the empty string, leaving txtAlt unchanged.
        txtAlt.Text += myCmd
    End Sub

    ''' <summary>
    ''' Rebuilds RunTestRecord from the chosen file by looking at the first character of each line:
    ''' "*" opens a section, "&amp;" adds a test point to the last section, and "^" adds a step to
    ''' the last test point. Lines that are empty or start with any other character are skipped. Any
    ''' parse or order error ends the read with a message and leaves the sections read so far in
    ''' place.
    ''' </summary>
    Private Sub LoadRunData()
        Dim sr As System.IO.StreamReader = Nothing
        Try
            RunTestRecord.Clear()
            sr = New System.IO.StreamReader(OpenFileDialog1.OpenFile())
            If sr IsNot Nothing Then
                While Not sr.EndOfStream
                    Dim curLine As String = sr.ReadLine

                    If curLine.Length > 0 Then
                        'get name from cmp file
                        If curLine(0) = "*" Then
                            ' For "*Rec,,,Sect" the ",,," is at 4, so the record name is the 3
                            ' characters from 1 ("Rec") and the section name starts at 7 ("Sect");
                            ' without ",,," the index is -1 and Substring throws.
                            Dim nameIndex As Integer = curLine.IndexOf(",,,")
                            Dim recordName As String = curLine.Substring(1, nameIndex - 1)
                            nameIndex += 3
                            Dim sectionName As String = curLine.Substring(nameIndex, curLine.Length - nameIndex)
                            Dim newSection As New Section(sectionName, New List(Of TestPoint), recordName)
                            RunTestRecord.Add(newSection)
                        ElseIf curLine(0) = "&" Then
                            Dim newName As String = curLine.Substring(1, curLine.Length - 1)
                            ' The two lines after a "&" line must hold "True" or "False", as
                            ' Boolean.ToString writes them in Save.
                            Dim newExec As Boolean = Boolean.Parse(sr.ReadLine)
                            Dim newAct As Boolean = Boolean.Parse(sr.ReadLine)
                            Dim newTP As New TestPoint(newName, newExec, newAct, New List(Of StdFunc))
                            ' A "&" line before any "*" line makes Last throw on the empty list,
                            ' which lands in the Catch.
                            RunTestRecord.Last.TPList.Add(newTP)

                        ElseIf curLine(0) = "^" Then
                            Dim newName As String = curLine.Substring(1, curLine.Length - 1)
                            ' Decimal.Parse and the Save side's ToString both use the current
                            ' culture, so the decimal separator must match the one the file was
                            ' written with.
                            Dim newPVal As Decimal = Decimal.Parse(sr.ReadLine)
                            Dim newPUnit As String = sr.ReadLine
                            Dim newSVal As Decimal = Decimal.Parse(sr.ReadLine)
                            Dim newSUnit As String = sr.ReadLine
                            Dim newAlt As String = sr.ReadLine
                            Dim newTime As Integer = Integer.Parse(sr.ReadLine)
                            ' The constructor takes the units and alt command before the values
                            ' and time, which is a different order from the file's lines.
                            Dim newSF As New StdFunc(newName, newPUnit, newSUnit, newAlt, newPVal, newSVal, newTime)
                            RunTestRecord.Last.TPList.Last.listStdFunc.Add(newSF)

                        End If
                    End If
                End While
            End If
        Catch ex As Exception
            MessageBox.Show("Cannot read file.." + Chr(13) + ex.Message)
        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Reads the same layout as LoadRunData but into the editor, adding each section name to
    ''' cmbSection as well. editPath is set before reading, so it points to this file even if the
    ''' read fails. Do...Loop Until reads a line before checking for the end, so an empty file gives
    ''' ReadLine Nothing and .Length throws into the Catch.
    ''' </summary>
    Private Sub LoadEditData()
        editPath = OpenFileDialog1.FileName
        Dim sr As System.IO.StreamReader = Nothing
        Try
            sr = New System.IO.StreamReader(OpenFileDialog1.OpenFile())
            If sr IsNot Nothing Then
                ' Empties the record and every edit control before refilling, so sections from the
                ' previous file cannot remain.
                ClearEditData()
                txtTestRecord.Text = ""
                Do
                    Dim curLine As String = sr.ReadLine

                    If curLine.Length > 0 Then
                        'get name from cmp file
                        If curLine(0) = "*" Then
                            Dim nameIndex As Integer = curLine.IndexOf(",,,")
                            Dim recordName As String = curLine.Substring(1, nameIndex - 1)
                            nameIndex += 3
                            Dim sectionName As String = curLine.Substring(nameIndex, curLine.Length - nameIndex)
                            Dim newSection As New Section(sectionName, New List(Of TestPoint), recordName)
                            EditTestRecord.Add(newSection)
                            cmbSection.Items.Add(newSection.myName)
                        ElseIf curLine(0) = "&" Then
                            Dim newName As String = curLine.Substring(1, curLine.Length - 1)
                            Dim newExec As Boolean = Boolean.Parse(sr.ReadLine)
                            Dim newAct As Boolean = Boolean.Parse(sr.ReadLine)
                            Dim newTP As New TestPoint(newName, newExec, newAct, New List(Of StdFunc))
                            EditTestRecord.Last.TPList.Add(newTP)
                        ElseIf curLine(0) = "^" Then
                            Dim newName As String = curLine.Substring(1, curLine.Length - 1)
                            Dim newPVal As Decimal = Decimal.Parse(sr.ReadLine)
                            Dim newPUnit As String = sr.ReadLine
                            Dim newSVal As Decimal = Decimal.Parse(sr.ReadLine)
                            Dim newSUnit As String = sr.ReadLine
                            Dim newAlt As String = sr.ReadLine
                            Dim newTime As Integer = Integer.Parse(sr.ReadLine)
                            Dim newSF As New StdFunc(newName, newPUnit, newSUnit, newAlt, newPVal, newSVal, newTime)
                            EditTestRecord.Last.TPList.Last.listStdFunc.Add(newSF)
                        End If
                    End If
                Loop Until sr.EndOfStream

                ' Shows the first section; a file with no "*" line makes the index 0 lookup throw
                ' into the Catch.
                LoadEditSection(0)
            End If
        Catch ex As Exception
            MessageBox.Show("Cannot read file.." + Chr(13) + ex.Message)
        Finally
            If sr IsNot Nothing Then
                sr.Close()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' The order of entries here is the order in the combo; selecting index 0 fires
    ''' cmbStdsFuncs_SelectedIndexChanged.
    ''' </summary>
    Private Sub PopulateStdsFuncs()
        cmbStdsFuncs.Items.Clear()
        cmbStdsFuncs.Items.Add("Fluke 8508")
        cmbStdsFuncs.Items.Add("Fluke 5730")
        cmbStdsFuncs.Items.Add("Fluke 5790")
        cmbStdsFuncs.Items.Add("Fluke 5520")
        cmbStdsFuncs.Items.Add("Fluke 5500")
        cmbStdsFuncs.Items.Add("HP 3458")
        cmbStdsFuncs.Items.Add("Yokogawa WT3000E")
        cmbStdsFuncs.Items.Add("Yokogawa WT1900")
        cmbStdsFuncs.Items.Add("Yokogawa WT1600")
        cmbStdsFuncs.Items.Add("Yokogawa WT500")
        cmbStdsFuncs.Items.Add("Wait")
        cmbStdsFuncs.Items.Add("Monitor")
        cmbStdsFuncs.Items.Add("Message")
        cmbStdsFuncs.Items.Add("Add Blank Data")
        cmbStdsFuncs.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Both unit combos get the same list, with the empty unit at index 0, which the add handlers
    ''' and the display text treat as "no unit".
    ''' </summary>
    Private Sub PopulateUnits()
        cmbPrimary.Items.Clear()
        cmbSecondary.Items.Clear()
        AddUnit("")
        AddUnit("uV")
        AddUnit("mV")
        AddUnit("V")
        AddUnit("kV")
        AddUnit("uA")
        AddUnit("mA")
        AddUnit("A")
        AddUnit("kA")
        AddUnit("mW")
        AddUnit("W")
        AddUnit("kW")
        AddUnit("mHz")
        AddUnit("Hz")
        AddUnit("kHz")
        AddUnit("MHz")
        AddUnit("GHz")
        AddUnit("uOhm")
        AddUnit("mOhm")
        AddUnit("Ohm")
        AddUnit("kOhm")
        AddUnit("MOhm")
        AddUnit("GOhm")
        AddUnit("TOhm")
        AddUnit("deg")
        AddUnit("Cel")
        AddUnit("Far")
        AddUnit("pF")
        AddUnit("nF")
        AddUnit("uF")
        AddUnit("mF")
        AddUnit("F")
        cmbPrimary.SelectedIndex = 0
        cmbSecondary.SelectedIndex = 0
    End Sub

    Private Sub AddUnit(ByVal unit As String)
        cmbPrimary.Items.Add(unit)
        cmbSecondary.Items.Add(unit)
    End Sub

    'clear everything
    Private Sub ClearEditData()
        EditTestRecord.Clear()
        cmbStdsFuncs.SelectedIndex = 0
        nudPrimary.Value = 0
        nudSecondary.Value = 0
        cmbPrimary.SelectedIndex = 0
        cmbSecondary.SelectedIndex = 0
        txtAlt.Text = ""
        nudMaxTime.Value = 0
        txtTPName.Text = ""
        chkExcLast.Checked = False
        clbTP.Items.Clear()
        cmbSection.Items.Clear()
        clbTestRecord.Items.Clear()

    End Sub

    ''' <summary>
    ''' Fills the checked list from one section, checking each item by the test point's isActive;
    ''' index must be a valid position in EditTestRecord.
    ''' </summary>
    Private Sub LoadEditSection(ByVal index As Integer)
        clbTestRecord.Items.Clear()
        Dim curSect As Section = EditTestRecord(index)
        txtTestRecord.Text = curSect.testName
        For Each tp As TestPoint In curSect.TPList
            clbTestRecord.Items.Add(tp.myName)
            clbTestRecord.SetItemChecked(clbTestRecord.Items.Count - 1, tp.isActive)
        Next
        ' Setting the same index again raises no SelectedIndexChanged, so calling this from
        ' cmbSection's handler does not loop.
        cmbSection.SelectedIndex = index
    End Sub

    ''' <summary>
    ''' Public entry for adding a section by name; the text "CANCELLED" means nothing is added. The
    ''' new section's test name stays empty until a Save writes txtTestRecord into it, and selecting
    ''' it fires cmbSection's handler, which shows its empty list.
    ''' </summary>
    Public Sub AddSection(ByVal name As String)
        If name <> "CANCELLED" Then
            EditTestRecord.Add(New Section(name, New List(Of TestPoint), ""))
            cmbSection.Items.Add(name)
            cmbSection.SelectedIndex = cmbSection.Items.Count - 1
        End If
    End Sub

    ''' <summary>
    ''' One named group of test points; testName is the record name written before ",,," on the
    ''' section's line.
    ''' </summary>
    Public Class Section
        Public testName As String
        Public myName As String
        Public TPList As List(Of TestPoint)
        Public Sub New(ByVal inputName As String, ByVal inputList As List(Of TestPoint), ByVal testRecordName As String)
            testName = testRecordName
            myName = inputName
            TPList = inputList
        End Sub
    End Class

    ''' <summary>
    ''' One test point; isActive decides whether DoWork runs it and matches the item's check in
    ''' clbTestRecord when loaded.
    ''' </summary>
    Public Class TestPoint
        Public myName As String
        Public execLast As Boolean
        Public isActive As Boolean
        Public listStdFunc As List(Of StdFunc)
        Public Sub New(ByVal inputName As String, ByVal excLast As Boolean, ByVal active As Boolean, ByVal inputList As List(Of StdFunc))
            myName = inputName
            execLast = excLast
            isActive = active
            listStdFunc = inputList
        End Sub
    End Class

    ''' <summary>
    ''' One step: myName picks the branch in ExecuteThreadCommand and is the name claimed in
    ''' registeredStandards. For "Wait" maxTime is seconds, for "Monitor" altCommand is the device
    ''' list and maxTime the time limit, and for "Add Blank Data" altCommand is a count.
    ''' </summary>
    Public Class StdFunc
        Public myName As String
        Public primaryUnit As String
        Public secondaryUnit As String
        Public altCommand As String
        Public primaryVal As Decimal
        Public secondaryVal As Decimal
        Public maxTime As Integer
        Public Sub New(ByVal inputName As String, ByVal prmUnit As String, ByVal secUnit As String, ByVal altCmd As String, ByVal prmVal As Decimal, ByVal secVal As Decimal, ByVal maxT As Integer)
            myName = inputName
            primaryUnit = prmUnit
            secondaryUnit = secUnit
            altCommand = altCmd
            primaryVal = prmVal
            secondaryVal = secVal
            maxTime = maxT
        End Sub
    End Class

    ''' <summary>
    ''' Ties one worker to its tab and to the instrument names it currently holds; GetNextSection
    ''' clears and refills myRegisteredStds each time it picks a section.
    ''' </summary>
    Public Class ThreadData
        Public myThread As BackgroundWorker
        Public myTab As TabView
        Public myRegisteredStds As List(Of String)
        Public myName As String
        Public Sub New(ByVal thread As BackgroundWorker, ByVal name As String)
            myThread = thread
            myName = name
            myTab = New TabView(myName, myThread)
            myRegisteredStds = New List(Of String)
        End Sub

        ''' <summary>
        ''' Tab page with a Cancel button that only asks the worker to stop; DoWork and Monitor
        ''' check CancellationPending between steps and readings, so a step already running finishes
        ''' first.
        ''' </summary>
        Public Class TabView
            Public myTab As TabPage
            Private myWorker As BackgroundWorker
            Public Sub New(ByVal name As String, ByVal bkgworker As BackgroundWorker)
                myTab = New TabPage(name)
                myWorker = bkgworker
                Dim myCancel As Button = New Button With {
                    .Text = "Cancel",
                    .AutoSize = True,
                    .Parent = myTab
                }
                AddHandler myCancel.Click, AddressOf btnCancel_Click
            End Sub
            Public Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
                myWorker.CancelAsync()
            End Sub
        End Class


    End Class

    ''' <summary>
    ''' Starts one run of the loaded RunTestRecord on a new worker with progress and cancel enabled,
    ''' naming its tab after the first section's test name. Instruments for the first free section
    ''' are claimed before the worker starts. A -1 result still starts the worker, which waits and
    ''' lets RunWorkerCompleted try again, while -2 undoes the tab and entry.
    ''' </summary>
    Public Sub RunNewThread()
        Dim bkgwrkr As New System.ComponentModel.BackgroundWorker
        bkgwrkr.WorkerReportsProgress = True
        bkgwrkr.WorkerSupportsCancellation = True
        AddHandler bkgwrkr.DoWork, AddressOf bkgwrkr_DoWork
        AddHandler bkgwrkr.ProgressChanged, AddressOf bkgwrkr_ProgressChanged
        AddHandler bkgwrkr.RunWorkerCompleted, AddressOf bkgwrkr_RunWorkerCompleted
        myThreads.Add(New ThreadData(bkgwrkr, RunTestRecord(0).testName))

        ' The run gets its own list of sections and finished flags.
        Dim myData As New bkgData(RunTestRecord)
        tcbCalibrations.TabPages.Add(myThreads.Last.myTab.myTab)

        'If not all of the stds are registered and not all sections are finished find the next section.
        myData.currentSection = GetNextSection(myData, myThreads.Last)

        If myData.currentSection > -2 Then
            If myData.currentSection > -1 Then
                lstLog.Items.Add("Begin: " + myThreads.Last.myName + " at " + Date.Now.ToString + " -> Section: " + myData.mySections(myData.currentSection).myName)
            Else
                lstLog.Items.Add("Waiting for Stds: " + myThreads.Last.myName + " at " + Date.Now.ToString)
            End If
            ' myData arrives in DoWork as e.Argument.
            myThreads.Last.myThread.RunWorkerAsync(myData)
        Else 'remove the tab

            ' The entry and tab being undone are the ones just added, so both are the last in
            ' their lists.
            myThreads.RemoveAt(myThreads.Count - 1)
            tcbCalibrations.TabPages.RemoveAt(tcbCalibrations.TabPages.Count - 1)
        End If

    End Sub

    ''' <summary>
    ''' Runs on the worker thread. It runs each active test point of the current section in order,
    ''' calling ExecuteThreadCommand for each step. After each test point it reports myCollected, so
    ''' ProgressChanged appends the new rows to the CSV. With no section free it only waits, so
    ''' RunWorkerCompleted can retry GetNextSection.
    ''' </summary>
    Private Sub bkgwrkr_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Dim worker As BackgroundWorker = sender
        Dim myData As bkgData = CType(e.Argument, bkgData)
        Dim myCollected As New collectedData
        If myData.currentSection > -1 Then
            ' Every pass of a run builds the same path from startDate and the first section's test
            ' name, so all its sections append to one CSV file.
            myCollected.savePath = My.Computer.FileSystem.CurrentDirectory + "\" + myData.startDate + "_" + myData.mySections(0).testName + ".csv"
            For Each tp As TestPoint In myData.mySections(myData.currentSection).TPList
                If worker.CancellationPending Then
                    e.Cancel = True
                    Exit For
                Else
                    If tp.isActive Then
                        For Each sf As StdFunc In tp.listStdFunc
                            If worker.CancellationPending Then
                                e.Cancel = True
                                ' Exit For leaves only the step loop; the test point loop checks
                                ' CancellationPending again before its next item and stops there.
                                Exit For
                            End If
                            ExecuteThreadCommand(sf, myCollected, myData.mySections(myData.currentSection).myName + ":" + tp.myName, worker)
                        Next
                        worker.ReportProgress(0, myCollected)
                        ' ReportProgress returns at once while the handler reads saveIndex from
                        ' this same object, so the pause comes before saveIndex is moved past the
                        ' rows just reported.
                        System.Threading.Thread.Sleep(200)
                        myCollected.saveIndex = myCollected.myVals.Count
                    End If
                End If
            Next
        Else
            ' A 10 s wait before RunWorkerCompleted asks GetNextSection again for a free section.
            System.Threading.Thread.Sleep(10000)
        End If
        ' A cancel that came during the section's last function or the 10 s wait.
        If worker.CancellationPending Then
            e.Cancel = True
        End If

        ' Returned so RunWorkerCompleted can mark the section done and continue the same run.
        e.Result = myData
    End Sub

    ''' <summary>
    ''' Picks the action by the step's name. Each instrument entry builds a new driver object with a
    ''' fixed constructor argument and hands it the step. "Wait" sleeps maxTime seconds, e.g. 5
    ''' gives 5000 ms. "Add Blank Data" appends altCommand rows of NaN with empty name and time.
    ''' Names with no Case do nothing.
    ''' </summary>
    Private Sub ExecuteThreadCommand(ByVal sf As StdFunc, ByRef myData As collectedData, ByVal tpName As String, ByRef bkgWorker As BackgroundWorker)
        Select Case sf.myName
            Case "Fluke 5500"
                Dim f5500 As New Fluke5500(4)
                f5500.ExecuteSFCommand(sf)
            Case "Fluke 5520"
                Dim f5520 As New Fluke5520(4)
                f5520.ExecuteSFCommand(sf)
            Case "Fluke 5730"
                Dim f5730 As New Fluke5730(4)
                f5730.ExecuteSFCommand(sf)
            Case "Fluke 8508"
                Dim f8508 As New Fluke8508(1)
                f8508.ExecuteSFCommand(sf)
            Case "HP 3458"
                Dim hp3458 As New HP3458(22)
                hp3458.ExecuteSFCommand(sf)
            Case "Yokogawa WT3000E"
                Dim wt3000e As New YokogawaWT3000E(6)
                wt3000e.ExecuteSFCommand(sf)
            Case "Yokogawa WT1600"
                Dim wt1600 As New YokogawaWT1600(2)
                ' Kept in uutData because the Monitor reader of this same kind takes it as its
                ' argument.
                uutData = wt1600.ExecuteSFCommand(sf)
            Case "Yokogawa WT1900"
                Dim wt1900 As New YokogawaWT1900E(6)
                wt1900.ExecuteSFCommand(sf)
            Case "Yokogawa WT500"
                Dim wt500 As New YokogawaWT500("6")
                wt500.ExecuteSFCommand(sf)
            Case "Wait"
                System.Threading.Thread.Sleep(sf.maxTime * 1000)
            Case "Message"
                ' Timer1 runs only while the box is open, so Timer1_Tick keeps beeping until it is
                ' dismissed.
                Timer1.Enabled = True
                Timer1.Start()
                MessageBox.Show(sf.altCommand)
                Timer1.Stop()
                Timer1.Enabled = False
            Case "Monitor"
                Monitor(sf.altCommand, sf.maxTime, myData, tpName, bkgWorker)
            Case "Add Blank Data"
                ' altCommand must be a whole number, e.g. "3" adds three rows; any other text
                ' throws, which ends the pass through e.Error.
                For i As Integer = 1 To Integer.Parse(sf.altCommand)
                    myData.myVals.Add(Double.NaN)
                    myData.timeInMil.Add(0)
                    myData.timeStamps.Add("")
                    myData.valNames.Add("")
                Next
        End Select
    End Sub

    ''' <summary>
    ''' Splits listOfDevices on ";" into entries such as "A*0;B*2;" giving "A*0" and "B*2"; text
    ''' after the last ";" is dropped, and a ";" at position 0 ends the split. A negative maxTime
    ''' reads until cancelled. Otherwise it reads until maxTime seconds pass, every device has
    ''' settled, or the run is cancelled.
    ''' </summary>
    Private Sub Monitor(ByVal listOfDevices As String, ByVal maxTime As Integer, ByRef myData As collectedData, ByVal tpName As String, ByRef bkgWorker As BackgroundWorker)
        Dim devList As New List(Of String)
        Dim myIndex As Integer = listOfDevices.IndexOf(";")
        While myIndex > 0
            devList.Add(listOfDevices.Substring(0, myIndex))
            myIndex += 1
            listOfDevices = listOfDevices.Substring(myIndex, listOfDevices.Length - myIndex)
            myIndex = listOfDevices.IndexOf(";")
        End While
        If maxTime < 0 Then
            Dim tapStart As Date = Date.Now
            Dim deltaT As Long = 0
            ' Open-ended mode: each pass reads each device once and reports after each reading, so
            ' rows reach the CSV while the step runs.
            Do While Not bkgWorker.CancellationPending
                For Each dev As String In devList
                    If Not dev.Contains("Fluke 5790") Then
                        If dev.Contains("Fluke 8508") Then
                            Dim reader As New Fluke8508(1)
                            myData.myVals.Add(Double.Parse(reader.Monitor, Globalization.CultureInfo.InvariantCulture))
                        ElseIf dev.Contains("HP 3458") Then
                        ElseIf dev.Contains("Yokogawa WT3000E") Then
                            Dim reader As New YokogawaWT3000E(6)
                            myData.myVals.Add(Double.Parse(reader.Monitor, Globalization.CultureInfo.InvariantCulture))
                        End If
                    End If
                    myData.valNames.Add(tpName + ":" + dev)
                    myData.timeStamps.Add(Date.Now.ToString)
                    myData.timeInMil.Add(deltaT)
                    bkgWorker.ReportProgress(0, myData)
                    System.Threading.Thread.Sleep(200)
                    myData.saveIndex = myData.myVals.Count
                Next
                ' Milliseconds since this step started; the first pass records 0.
                deltaT = (Date.Now - tapStart).TotalMilliseconds
            Loop
        Else
            Dim tapStart As Date = Date.Now
            ' Seconds to milliseconds, e.g. 30 becomes 30000, to compare with deltaT.
            maxTime = maxTime * 1000
            Dim deltaT As Long = 0
            Dim stable As Boolean = False
            While deltaT <= maxTime And Not stable And Not bkgWorker.CancellationPending 'If the time is exceeded or the settle time is met, exit the timer.
                ' Set to False by any device that has not settled, so the loop ends on stability
                ' only when every device settled in the same pass.
                stable = True
                For Each dev As String In devList
                    ' The settle rate is the text after "*", e.g. "X*0.5" gives 0.5; an entry
                    ' without "*" gives index 0, so the whole entry is parsed and Decimal.Parse
                    ' throws.
                    myIndex = dev.IndexOf("*") + 1
                    Dim settleTime As Decimal = Decimal.Parse(dev.Substring(myIndex, dev.Length - myIndex))
                    If Not dev.Contains("Fluke 5790") Then
                        If dev.Contains("Fluke 8508") Then
                        ElseIf dev.Contains("HP 3458") Then
                        ElseIf dev.Contains("Yokogawa WT3000E") Then
                            Dim reader As New YokogawaWT3000E(6)
                            Dim val As Double = 0
                            ' TryParse leaves val at 0 when the reply cannot be parsed; a
                            ' magnitude of 725 or more is divided by 1000, e.g. 1450 becomes 1.45.
                            Double.TryParse(reader.Monitor, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, val)
                            If Math.Abs(val) >= 725 Then
                                val = val / 1000
                            End If
                            myData.myVals.Add(val)
                            myData.valNames.Add(tpName + ":" + dev)
                            myData.timeStamps.Add(Date.Now.ToString)
                            myData.timeInMil.Add(deltaT)
                        ElseIf dev.Contains("Yokogawa WT1900") Then
                            Dim reader As New YokogawaWT1900E(6)
                            Dim val As Double = 0
                            Double.TryParse(reader.Monitor, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, val)
                            myData.myVals.Add(val)
                            myData.valNames.Add(tpName + ":" + dev)
                            myData.timeStamps.Add(Date.Now.ToString)
                            myData.timeInMil.Add(deltaT)
                        ElseIf dev.Contains("Yokogawa WT1600") Then
                            Dim reader As New YokogawaWT1600(2)
                            Dim tempName As String = tpName + ":" + dev
                            Dim tempDate As String = Date.Now.ToString
                            Dim tempMil As Long = deltaT
                            ' This reader returns several values, all stored under the same name
                            ' and time of this pass.
                            For Each val As Double In reader.Monitor(uutData)
                                myData.myVals.Add(val)
                                myData.valNames.Add(tempName)
                                myData.timeStamps.Add(tempDate)
                                myData.timeInMil.Add(tempMil)
                            Next
                        ElseIf dev.Contains("Yokogawa WT500") Then
                            Dim reader As New YokogawaWT500("6")
                            Dim val As Double = 0
                            Double.TryParse(reader.Monitor, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, val)
                            If Math.Abs(val) >= 725 Then
                                val = val / 1000
                            End If
                            myData.myVals.Add(val)
                            myData.valNames.Add(tpName + ":" + dev)
                            myData.timeStamps.Add(Date.Now.ToString)
                            myData.timeInMil.Add(deltaT)
                        End If
                    End If
                    ' Readings in this mode are not reported here; they reach the CSV at DoWork's
                    ' report after the test point.
                    If Not HasSettled(myData, tpName + ":" + dev, settleTime) Then stable = False
                Next
                deltaT = (Date.Now - tapStart).TotalMilliseconds
            End While
        End If

    End Sub

    ''' <summary>
    ''' Gathers every reading stored under tpName with its time and returns False until at least 4
    ''' exist. With 4 or more it smooths the readings over a window and takes the slope between the
    ''' last three smoothed values in value per millisecond, returning True when that slope is at
    ''' most settleRate. A rate of 0 counts only an exactly flat end as settled.
    ''' </summary>
    Private Function HasSettled(ByVal myData As collectedData, ByVal tpName As String, ByVal settleRate As Decimal) As Boolean
        Dim currentVals As New List(Of Double)
        Dim currentTimes As New List(Of Long)

        For i As Integer = 0 To (myData.valNames.Count - 1)
            If tpName = myData.valNames(i) Then
                currentVals.Add(myData.myVals(i))
                currentTimes.Add(myData.timeInMil(i))
            End If
        Next

        Dim numData As Integer = currentVals.Count

        If numData >= 4 Then
            ' numData / 2 is a Double and assigning to Integer rounds half to even: 4 readings
            ' give 2 then 1 (window divisor 3), 5 give 2.5 then 2, and 20 or more give 10 then 5
            ' (divisor 11).
            Dim sumBandwidth As Integer = Math.Min(10, numData / 2)
            Dim longSumBandwidth As Integer = sumBandwidth / 2
            Dim longSum As New List(Of Double)
            For i As Integer = 0 To numData - 1
                longSum.Add(0)
            Next
            'configure longterm sum
            For i As Integer = 0 To numData - 1
                Dim futEnd As Integer = numData - 1 - i - longSumBandwidth
                If futEnd > 0 Then
                    futEnd = 0
                End If
                For j As Integer = i - longSumBandwidth - futEnd To i - 1
                    If j >= 0 Then
                        longSum(i) += (currentVals(j) / (longSumBandwidth * 2 + 1))
                    Else
                        j = -1
                    End If
                Next
                futEnd = longSumBandwidth - i
                If futEnd < 0 Then
                    futEnd = 0
                End If
                For j As Integer = i To i + longSumBandwidth + futEnd
                    If j < numData Then
                        longSum(i) += (currentVals(j) / (longSumBandwidth * 2 + 1))
                    Else
                        i += longSumBandwidth
                    End If

                Next
            Next
            ' Average of the last two gaps' rates of change; e.g. smoothed 1.0, 1.2, 1.3 at 0,
            ' 200, 400 ms gives 0.2/200/2 + 0.1/200/2 = 0.00075 per ms.
            Dim slope As Double = (((Math.Abs(longSum(numData - 1) - longSum(numData - 2)) / (currentTimes(numData - 1) - currentTimes(numData - 2))) / 2) + ((Math.Abs(longSum(numData - 2) - longSum(numData - 3)) / (currentTimes(numData - 2) - currentTimes(numData - 3))) / 2))
            If slope <= settleRate Then
                Return True
            Else
                Return False
            End If
        End If


        Return False
    End Function

    ''' <summary>
    ''' Runs on the form's thread for each report. It opens the run's CSV in append mode and writes
    ''' one "name,value,timestamp" line for each reading from saveIndex to the end, so each row is
    ''' written once. timeInMil is not written.
    ''' </summary>
    Private Sub bkgwrkr_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs)
        Dim myCollected As collectedData = e.UserState
        Dim sw As New System.IO.StreamWriter(myCollected.savePath, True)
        If sw IsNot Nothing Then
            For i As Integer = myCollected.saveIndex To (myCollected.myVals.Count - 1)
                sw.WriteLine(myCollected.valNames(i) + "," + myCollected.myVals(i).ToString + "," + myCollected.timeStamps(i))
            Next
            sw.Close()
        End If
    End Sub

    ''' <summary>
    ''' Finds the finished worker's index in myThreads, which is also its tab's index. Cancel or
    ''' error removes the tab and entry and releases every instrument the run holds. Otherwise it
    ''' marks the section done, releases that section's instruments, and restarts the same worker on
    ''' the next section or closes the run when none remain.
    ''' </summary>
    Private Sub bkgwrkr_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Dim worker As BackgroundWorker = sender
        Dim myIndex As Integer = 0
        For i As Integer = 0 To myThreads.Count - 1
            If myThreads(i).myThread.Equals(worker) Then
                myIndex = i
                Exit For
            End If
        Next

        If e.Cancelled Then
            tcbCalibrations.TabPages.RemoveAt(myIndex)
            lstLog.Items.Add(myThreads(myIndex).myName + " was cancelled at " + Date.Now.ToString)
            DeRegisterStandards(myThreads(myIndex))
            myThreads.RemoveAt(myIndex)
        ElseIf e.Error IsNot Nothing Then
            tcbCalibrations.TabPages.RemoveAt(myIndex)
            lstLog.Items.Add("Error: " + myThreads(myIndex).myName + " at " + Date.Now.ToString + " -> " + e.Error.ToString)
            DeRegisterStandards(myThreads(myIndex))
            myThreads.RemoveAt(myIndex)
        Else
            Dim myData As bkgData = CType(e.Result, bkgData)
            If myData.currentSection > -1 Then
                myData.finishedSections(myData.currentSection) = True
                ' This overload reads currentSection, so the release has to come before
                ' currentSection is overwritten; releasing first also lets this run claim the same
                ' instruments again.
                DeRegisterStandards(myData, myThreads(myIndex))
            End If
            myData.currentSection = GetNextSection(myData, myThreads(myIndex))
            If myData.currentSection > -2 Then

                If myData.currentSection > -1 Then
                    lstLog.Items.Add("Continuing: " + myData.mySections(0).testName + " at " + Date.Now.ToString + " -> Section: " + myData.mySections(myData.currentSection).myName)
                Else
                    lstLog.Items.Add("Waiting for Stds: " + myData.mySections(0).testName + " at " + Date.Now.ToString)
                End If

                ' The same worker and bkgData are reused, so the run keeps its tab, its entry in
                ' myThreads and its CSV file.
                worker.RunWorkerAsync(myData)
            Else 'remove the tab

                tcbCalibrations.TabPages.RemoveAt(myIndex)
                lstLog.Items.Add("Finished: " + myData.mySections(0).testName + " at " + Date.Now.ToString)
                myThreads.RemoveAt(myIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the first unfinished section whose step names are all free and claims them for
    ''' threadData, returning its index. It returns -1 when unfinished sections exist but each uses
    ''' a claimed name, and -2 when every section is finished. E.g. with section 0 done, section 1
    ''' needing a name another run holds and section 2 free, it returns 2. Only step names are
    ''' checked, so devices listed inside a Monitor step's text are not claimed.
    ''' </summary>
    Private Function GetNextSection(ByVal data As bkgData, ByVal threadData As ThreadData) As Integer
        threadData.myRegisteredStds.Clear()
        Dim myOutput As Integer
        Dim finishedSections = data.finishedSections
        Dim sectionsRemaining As Integer = 0
        For i As Integer = 0 To finishedSections.Count - 1
            If finishedSections(i) = False Then
                sectionsRemaining += 1
                Dim listOfStds As New List(Of String)
                For Each tp As TestPoint In data.mySections(i).TPList
                    For Each sf As StdFunc In tp.listStdFunc
                        If Not listOfStds.Contains(sf.myName) Then
                            listOfStds.Add(sf.myName)
                        End If
                    Next
                Next
                Dim availableStds As Boolean = True
                For Each newStd As String In listOfStds
                    If registeredStandards.Contains(newStd) Then
                        availableStds = False
                        Exit For
                    End If
                Next
                If availableStds Then
                    'Add these standards to the registry.
                    For Each newStd As String In listOfStds
                        RegisterStandard(newStd, threadData)
                    Next
                    'Return the section number.
                    myOutput = i
                    Return myOutput
                End If
            End If
        Next
        If sectionsRemaining > 0 Then
            myOutput = -1
        Else
            myOutput = -2
        End If
        Return myOutput
    End Function

    ''' <summary>
    ''' "Wait", "Monitor" and "Message" are never claimed, so they never block another run; any
    ''' other name is claimed both globally and for this thread.
    ''' </summary>
    Private Sub RegisterStandard(ByVal std As String, ByVal threadData As ThreadData)
        Select Case std
            Case "Wait"
            Case "Monitor"
            Case "Message"
            Case Else
                registeredStandards.Add(std)
                threadData.myRegisteredStds.Add(std)
        End Select
    End Sub
    ''' <summary>
    ''' Releases every step name used by the current section; List.Remove drops only the first
    ''' match, one per step found.
    ''' </summary>
    Private Sub DeRegisterStandards(ByVal data As bkgData, ByVal threadData As ThreadData)
        Dim i As Integer = data.currentSection
        For Each tp As TestPoint In data.mySections(i).TPList

            For Each sf As StdFunc In tp.listStdFunc
                If registeredStandards.Contains(sf.myName) Then
                    registeredStandards.Remove(sf.myName)
                    threadData.myRegisteredStds.Remove(sf.myName)
                End If
            Next

        Next

    End Sub
    ''' <summary>
    ''' Releases everything this thread holds, used when a run is cancelled or fails mid-section,
    ''' then empties its list.
    ''' </summary>
    Private Sub DeRegisterStandards(ByVal threadData As ThreadData)
        For Each std As String In threadData.myRegisteredStds
            If registeredStandards.Contains(std) Then
                registeredStandards.Remove(std)
            End If
        Next
        threadData.myRegisteredStds.Clear()
    End Sub

    Private Sub clbTP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clbTP.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Selecting a test point loads it into the editor the same way btnPullTPData_Click does,
    ''' replacing EditTPList and the step list.
    ''' </summary>
    Private Sub clbTestRecord_SelectedIndexChanged(sender As Object, e As EventArgs) Handles clbTestRecord.SelectedIndexChanged
        Dim myIndex As Integer = clbTestRecord.SelectedIndex
        If myIndex >= 0 Then
            Dim myTP As TestPoint = EditTestRecord(cmbSection.SelectedIndex).TPList(myIndex)
            txtTPName.Text = myTP.myName
            chkExcLast.Checked = myTP.execLast
            clbTP.Items.Clear()
            EditTPList.Clear()
            For Each sf As StdFunc In myTP.listStdFunc
                EditTPList.Add(sf)
                Dim tpname As String = " :"
                If sf.primaryUnit <> "" Then
                    tpname = tpname + " " + sf.primaryVal.ToString + " " + sf.primaryUnit
                End If
                If sf.secondaryUnit <> "" Then
                    tpname = tpname + ", " + sf.secondaryVal.ToString + " " + sf.secondaryUnit
                End If
                If sf.altCommand <> "" Then
                    tpname = tpname + ", " + sf.altCommand
                End If
                clbTP.Items.Add(sf.myName + tpname)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Two beeps 200 ms apart on each tick while a message step's box is open.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Beep()
        System.Threading.Thread.Sleep(200)
        Beep()
    End Sub
End Class
