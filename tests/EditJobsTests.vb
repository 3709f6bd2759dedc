''' <summary>Jobs 3, 4 and 5 on the Edit tab, and the editor's rules that they rest on.</summary>
Public Class EditJobsTests
    Private Shared Function Sections(form As Form1) As String()
        ' This reads the private EditTestRecord model through reflection, so the test checks the
        ' saved structure and not just the combo box text.
        Return CType(Field(form, "EditTestRecord"), List(Of Form1.Section)).Select(Function(section) section.myName).ToArray()
    End Function

    Private Shared Function TestPoints(form As Form1) As List(Of Form1.TestPoint)
        ' This indexes the model by cmbSection's selection. With no section selected the index is
        ' -1, and the list indexer throws ArgumentOutOfRangeException.
        Return CType(Field(form, "EditTestRecord"), List(Of Form1.Section))(form.cmbSection.SelectedIndex).TPList
    End Function

    Private Shared Function Texts(items As IEnumerable) As String()
        ' Items become strings through ToString, so the test compares the labels exactly as the
        ' list shows them.
        Return items.Cast(Of Object).Select(Function(item) item.ToString()).ToArray()
    End Function

    ''' <summary>Sets the function editor as a user does; the alt command comes from shortcuts.</summary>
    Private Shared Sub Compose(form As Form1, name As String, primary As Decimal, primaryUnit As String, maxTime As Integer, secondary As Decimal, secondaryUnit As String, ParamArray shortcuts As String())
        form.cmbStdsFuncs.SelectedItem = name
        form.nudPrimary.Value = primary
        form.cmbPrimary.SelectedItem = primaryUnit
        form.nudSecondary.Value = secondary
        form.cmbSecondary.SelectedItem = secondaryUnit
        For Each shortcut As String In shortcuts
            ' Each picked shortcut appends its command to txtAlt, so "Operate" then "Rangelock"
            ' give ";OPER;RANGELCK ON".
            form.cmbCommonCmds.SelectedItem = shortcut
        Next
        form.nudMaxTime.Value = maxTime
    End Sub

    <Fact>
    Public Sub Job3_AddSectionDialogAddsOrCancelsAndRemoveSectionDropsTheSelectedOne()
        OnForm(Sub(form, folder)
                   form.TabControl1.SelectedTab = form.TabPage2
                   form.btnAddSection.PerformClick()
                   ' The dialog is fetched again after each Add Section press rather than kept,
                   ' because every check reads My.Forms' default instance.
                   Dim dialog As SectionDialog = GPIB_Test2.My.MyProject.Forms.SectionDialog
                   Assert.Equal("New Section", dialog.txtName.Text)
                   dialog.txtName.Text = "Ramp"
                   dialog.btnAdd.PerformClick()

                   form.btnAddSection.PerformClick()
                   dialog = GPIB_Test2.My.MyProject.Forms.SectionDialog
                   dialog.txtName.Text = "Soak"
                   ' Pressing Enter in the name box must add the section just as the Add button
                   ' does.
                   Raise(dialog.txtName, "KeyPress", New KeyPressEventArgs(ControlChars.Cr))

                   form.btnAddSection.PerformClick()
                   ' Cancel must add nothing: afterwards, only "Ramp" and "Soak" are in both the
                   ' combo box and the model.
                   GPIB_Test2.My.MyProject.Forms.SectionDialog.btnCancel.PerformClick()
                   Assert.Equal({"Ramp", "Soak"}, Texts(form.cmbSection.Items))
                   Assert.Equal({"Ramp", "Soak"}, Sections(form))
                   ' The newest section is selected, index 1 of two.
                   Assert.Equal(1, form.cmbSection.SelectedIndex)

                   form.cmbSection.SelectedIndex = 0
                   form.btnRemoveSection.PerformClick()
                   Assert.Equal({"Soak"}, Texts(form.cmbSection.Items))
                   Assert.Equal({"Soak"}, Sections(form))
                   ' After removing index 0, "Soak" moves up to index 0 and stays selected.
                   Assert.Equal(0, form.cmbSection.SelectedIndex)
                   form.btnAddTPAfter.PerformClick()
                   ' The last section is removed while it holds a test point, and that must clear
                   ' the test-point list too, not just the section list.
                   form.btnRemoveSection.PerformClick()
                   Assert.Empty(form.cmbSection.Items)
                   Assert.Empty(form.clbTestRecord.Items)
               End Sub)
    End Sub

    <Fact>
    Public Sub Job4_FunctionsAreAddedReplacedRemovedAndPulledBack()
        OnForm(Sub(form, folder)
                   form.TabControl1.SelectedTab = form.TabPage2
                   form.cmbStdsFuncs.SelectedItem = "Fluke 5520"
                   Assert.Contains("Current Post 20A", Texts(form.cmbCommonCmds.Items))
                   Compose(form, "Fluke 5520", 10, "V", 0, 60, "Hz", "Operate", "Rangelock")
                   Assert.Equal(";OPER;RANGELCK ON", form.txtAlt.Text)
                   form.btnAddFuncAfter.PerformClick()
                   Compose(form, "Wait", 0, "", 3, 0, "")
                   form.btnAddFuncAfter.PerformClick()
                   Compose(form, "HP 3458", 5, "V", 0, 0, "")
                   ' Inserting before the selected Wait (index 1) pushes it to index 2 and selects
                   ' the new HP 3458. A label joins the name, " : ", then primary value and unit,
                   ' secondary and alt; an empty Wait shows just "Wait :".
                   form.btnAddFuncBefore.PerformClick()
                   Assert.Equal({"Fluke 5520 : 10 V, 60 Hz, ;OPER;RANGELCK ON", "HP 3458 : 5 V", "Wait :"}, Texts(form.clbTP.Items))
                   Assert.Equal(1, form.clbTP.SelectedIndex)

                   Compose(form, "Message", 0, "", 0, 0, "")
                   form.txtAlt.Text = "Connect the leads"
                   ' Replace overwrites the selected entry, the HP 3458 at index 1, in place.
                   form.btnFuncReplace.PerformClick()
                   form.clbTP.SelectedIndex = 0
                   ' A right-button MouseUp removes the selected function, here the Fluke 5520 at
                   ' index 0.
                   Raise(form.clbTP, "MouseUp", Mouse(MouseButtons.Right))
                   ' The Message has no primary unit, so its label goes straight from " :" to ", "
                   ' and the alt text.
                   Assert.Equal({"Message :, Connect the leads", "Wait :"}, Texts(form.clbTP.Items))
                   Assert.Equal({"Message", "Wait"}, CType(Field(form, "EditTPList"), List(Of Form1.StdFunc)).Select(Function(f) f.myName).ToArray())

                   form.clbTP.SelectedIndex = 1
                   ' Pull copies the selected function back into the editor, including its max
                   ' time of 3.
                   form.btnPullSFData.PerformClick()
                   Assert.Equal("Wait", form.cmbStdsFuncs.SelectedItem)
                   Assert.Equal(3, form.nudMaxTime.Value)
                   form.clbTP.SelectedIndex = 0
                   ' A double click must load the function as Pull does. Max time drops from 3 to
                   ' the Message's 0, which proves every field is replaced.
                   Raise(form.clbTP, "MouseDoubleClick", Mouse(MouseButtons.Left, 2))
                   Assert.Equal("Message", form.cmbStdsFuncs.SelectedItem)
                   Assert.Equal("Connect the leads", form.txtAlt.Text)
                   Assert.Equal(0, form.nudMaxTime.Value)
               End Sub)
    End Sub

    <Fact>
    Public Sub Job5_TestPointsAreAddedReplacedRemovedAndLoadedBack()
        OnForm(Sub(form, folder)
                   ' The file holds one section with one unchecked test point, "Existing", and a
                   ' single HP 3458 function.
                   EditOpen(form, WriteCpm(folder, "edit.cpm",
                       "*Bench,,,Sec", "&Existing", "False", "False",
                       "^HP 3458", "10", "V", "0", "", "", "0"))
                   Compose(form, "Fluke 5520", 1, "V", 0, 0, "")
                   form.btnAddFuncAfter.PerformClick()
                   form.txtTPName.Text = "First"
                   form.chkExcLast.Checked = True
                   ' Nothing is selected, so Before puts "First" at the top. The new point becomes
                   ' selected, so After puts "Second" below it, ahead of "Existing".
                   form.btnAddTPBefore.PerformClick()
                   form.txtTPName.Text = "Second"
                   form.chkExcLast.Checked = False
                   form.btnAddTPAfter.PerformClick()
                   Assert.Equal({"First", "Second", "Existing"}, Texts(form.clbTestRecord.Items))

                   form.clbTestRecord.SelectedIndex = 2
                   ' Selecting a test point shows that point's own functions, not the editor's
                   ' Fluke 5520.
                   Assert.Equal({"HP 3458 : 10 V"}, Texts(form.clbTP.Items))
                   form.txtTPName.Text = "Replaced"
                   form.btnTPReplace.PerformClick()
                   form.clbTestRecord.SelectedIndex = 1
                   ' A right-button MouseUp removes the selected test point, "Second".
                   Raise(form.clbTestRecord, "MouseUp", Mouse(MouseButtons.Right))
                   Assert.Equal({"First", "Replaced"}, Texts(form.clbTestRecord.Items))
                   Assert.Equal({"First", "Replaced"}, TestPoints(form).Select(Function(tp) tp.myName).ToArray())
                   Assert.True(form.clbTestRecord.GetItemChecked(1))

                   form.clbTestRecord.SelectedIndex = 0
                   ' Selecting a test point loads its name, exclusion flag and functions into the
                   ' editor.
                   Assert.Equal("First", form.txtTPName.Text)
                   Assert.True(form.chkExcLast.Checked)
                   Assert.Equal({"Fluke 5520 : 1 V"}, Texts(form.clbTP.Items))
                   form.txtTPName.Text = "Changed"
                   form.chkExcLast.Checked = False
                   ' Pull reloads the stored point and drops the unsaved name and flag edits.
                   form.btnPullTPData.PerformClick()
                   Assert.Equal("First", form.txtTPName.Text)
                   Assert.True(form.chkExcLast.Checked)
               End Sub)
    End Sub

    <Fact>
    Public Sub BeforeAndAfterWithoutASelectionGoToTheTop()
        OnForm(Sub(form, folder)
                   form.TabControl1.SelectedTab = form.TabPage2
                   Compose(form, "Wait", 0, "", 1, 0, "")
                   form.btnAddFuncAfter.PerformClick()
                   Compose(form, "Wait", 0, "", 2, 0, "")
                   form.clbTP.SelectedIndex = -1
                   ' With no selection, both After and Before insert at the top. Max times 1, 2, 3
                   ' therefore end up as 3, 2, 1.
                   form.btnAddFuncAfter.PerformClick()
                   Compose(form, "Wait", 0, "", 3, 0, "")
                   form.clbTP.SelectedIndex = -1
                   form.btnAddFuncBefore.PerformClick()
                   Assert.Equal({3, 2, 1}, CType(Field(form, "EditTPList"), List(Of Form1.StdFunc)).Select(Function(f) f.maxTime).ToArray())
               End Sub)
    End Sub

    <Fact>
    Public Sub FunctionLabelsLeaveOutEmptyUnitsAndTestPointsKeepTheirOwnFunctions()
        OnForm(Sub(form, folder)
                   form.TabControl1.SelectedTab = form.TabPage2
                   ' AddSection is called directly, so no section dialog opens.
                   form.AddSection("Sec")
                   Compose(form, "Fluke 5730", 0, "", 0, 0, "", "Reset")
                   form.btnAddFuncAfter.PerformClick()
                   Compose(form, "Yokogawa WT500", 0, "", 0, 50, "Hz")
                   form.btnAddFuncAfter.PerformClick()
                   Dim labels As String() = Texts(form.clbTP.Items)
                   ' Empty units are left out of the label. The 5730 with the "Reset" shortcut
                   ' shows only its alt, "*RST", and the WT500 shows only "50 Hz".
                   Assert.Equal({"Fluke 5730 :, *RST", "Yokogawa WT500 :, 50 Hz"}, labels)
                   form.txtTPName.Text = "TP"
                   form.btnAddTPAfter.PerformClick()

                   form.clbTP.SelectedIndex = 0
                   Raise(form.clbTP, "MouseUp", Mouse(MouseButtons.Right))
                   ' After the editor's first function is removed, the test point still has both
                   ' functions, so it keeps its own list and does not share the editor's.
                   Assert.Equal(2, TestPoints(form)(0).listStdFunc.Count)
                   form.btnPullTPData.PerformClick()
                   Assert.Equal(labels, Texts(form.clbTP.Items))
               End Sub)
    End Sub
End Class
