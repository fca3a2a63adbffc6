Imports System.IO

<Collection("window")>
Public Class SettingsEditorTests
    ''' <summary>
    ''' The main window holds one optionlist editor, read here by reflection; each clickMenu loads
    ''' its group into this same control, so a list taken earlier still works after another menu is
    ''' clicked.
    ''' </summary>
    Private Function editor(ByVal window As talderexMdiParent) As optionlist
        Return CType(field(window, "optionlist1"), optionlist)
    End Function

    ''' <summary>
    ''' Every options row whose fldValue matches is selected and the last one is made current, then
    ''' the click fires as it would for a user; with no match the click still runs on the current
    ''' cell.
    ''' </summary>
    Private Sub choose(ByVal list As optionlist, ByVal optionValue As String)
        For Each row As DataGridViewRow In list.dgvOptions.Rows
            If CStr(row.Cells("fldValue").Value) = optionValue Then row.Selected = True : list.dgvOptions.CurrentCell = row.Cells("fldValue")
        Next
        invoke(list, "dgvOptions_Click", list.dgvOptions, EventArgs.Empty)
    End Sub

    <Fact>
    Public Sub financialYearSwitchesTheYearDatabase()
        Dim window = loggedInWindow()
        Try
            clickMenu(window, "0011")
            Dim list = editor(window)
            Assert.True(list.Visible)
            ' Form code 0011 opens the financial year setting, whose first row shows "Current
            ' Year".
            Assert.Equal("Current Year", list.dgvCurrent.Rows(0).Cells("fldValue").Value)
            invoke(list, "dgvCurrent_Click", list.dgvCurrent, EventArgs.Empty)
            Assert.True(list.dgvOptions.Rows.Count >= 2)
            ' Choosing "Previous 2025" and exiting sets databaseYear to "pre_2025" and puts the
            ' year's name in the window title.
            choose(list, "Previous 2025")
            list.tsbExit.PerformClick()
            Assert.Equal("pre_2025", renriZaVariables.galreniaDictionary("databaseYear"))
            Assert.Contains("Previous 2025", window.Text)
            Assert.False(list.Visible)
        Finally
            window.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The first row with that description is found, and First throws if there is none. Its value
    ''' cell becomes current and it is left as the only selected row, so handlers that read either
    ''' one see the same row.
    ''' </summary>
    Private Function selectRow(ByVal list As optionlist, ByVal description As String) As DataGridViewRow
        Dim row = list.dgvCurrent.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("fldDescription").Value) = description)
        list.dgvCurrent.CurrentCell = row.Cells("fldValue")
        list.dgvCurrent.ClearSelection()
        row.Selected = True
        Return row
    End Function

    <Fact>
    Public Sub companyChoiceIsSavedAndRenamesTheWindowAndListsItsYears()
        Dim window = loggedInWindow()
        Try
            ' C002 comes first, then C001, so every check runs for both companies and the window
            ' ends on C001.
            For Each company In {"C002", "C001"}
                clickMenu(window, "0010")
                Dim list = editor(window)
                Assert.Equal("", window.tsbStatus.Text)
                invoke(list, "dgvCurrent_Click", list.dgvCurrent, EventArgs.Empty)
                Dim companies = list.dgvOptions.Rows.Cast(Of DataGridViewRow)
                Assert.Equal(2, companies.Count)
                ' The option is picked by its fldId, and its displayed fldValue is passed to
                ' choose.
                choose(list, CStr(companies.First(Function(r) CStr(r.Cells("fldId").Value) = company).Cells("fldValue").Value))
                Assert.Equal("Yes", list.tscbRetain.Text)
                list.tsbExit.PerformClick()
                Assert.Equal(company, renriZaVariables.galreniaDictionary("companyId"))
                Assert.Equal("TR", renriZaVariables.galreniaDictionary("versionName"))
                ' The choice is saved in the terminal table of the talderex database, which
                ' loadSchema restores at the end.
                Assert.Equal(company, sql("SELECT flddescription FROM talderex.talderex_0010_terminal WHERE fldgroup = '01'"))
                Assert.Contains(renriZaVariables.galreniaDictionary("companyName"), window.Text)
                clickMenu(window, "0011")
                invoke(list, "dgvCurrent_Click", list.dgvCurrent, EventArgs.Empty)
                Dim years = list.dgvOptions.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("fldType").Value)).ToList
                ' The year list follows the company: 2 years for C001 and 1 for C002, each
                ' carrying the company in fldType.
                Assert.Equal(If(company = "C001", 2, 1), years.Count)
                Assert.All(years, Sub(y) Assert.Equal(company, y))
                list.tsbExit.PerformClick()
                clickMenu(window, "0012")
                invoke(list, "dgvOptions_LostFocus", list.dgvOptions, EventArgs.Empty) ' as Mono raises it, once the options are rebound
                Assert.Equal("", window.tsbStatus.Text)
                list.tsbExit.PerformClick()
            Next
        Finally
            window.Close()
            loadSchema()
        End Try
    End Sub

    <Fact>
    Public Sub booleanDefaultTogglesOnEnterAndIsSavedToTheTable()
        Dim window = loggedInWindow()
        Try
            clickMenu(window, "0034")
            Dim list = editor(window)
            Dim row = selectRow(list, "Accounts Bulk Post SP")
            ' Enter on a boolean row toggles its value; starting from the seed it becomes ENABLE.
            invoke(list, "dgvCurrent_KeyDown", list.dgvCurrent, New KeyEventArgs(Keys.Enter))
            Assert.Equal("ENABLE", row.Cells("fldValue").Value)
            ' Set writes the value both to the defaults table and to the in-memory defaultTbl.
            list.tsbSet.PerformClick()
            Assert.Equal("ENABLE", sql("SELECT fldvalue FROM talderex_curr.def_0034_defaults WHERE flddescription = 'Accounts Bulk Post SP'"))
            Assert.Equal("ENABLE", renriZaVariables.defaultTbl.Select("flddescription = 'Accounts Bulk Post SP'")(0)("fldvalue"))
            clickMenu(window, "9603")
            Assert.Equal("", window.tsbStatus.Text)
        Finally
            window.Close()
            loadSchema()
        End Try
    End Sub

    <Fact>
    Public Sub terminalTextIsSavedToTheSettingsFileAndReloaded()
        Dim window = loggedInWindow()
        Try
            clickMenu(window, "9602")
            Dim list = editor(window)
            ' The BackupPath row is found by its fldId and then selected through its description.
            selectRow(list, list.dgvCurrent.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells("fldId").Value) = "BackupPath").Cells("fldDescription").Value)
            invoke(list, "dgvCurrent_Click", list.dgvCurrent, EventArgs.Empty)
            Assert.True(list.pnlText.Visible)
            list.mText.Text = "/tmp/elsewhere"
            invoke(list, "mText_KeyDown", list.mText, New KeyEventArgs(Keys.Enter))
            list.tsbSet.PerformClick()
            ' Set saves the value to the loaded initialize list and to initialize.txt in this
            ' test's own settings folder, so the schema needs no reload.
            Assert.Equal("/tmp/elsewhere", New renriZaVariables().talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "BackupPath"))
            Assert.Contains("/tmp/elsewhere", IO.File.ReadAllText(IO.Path.Combine(renriZaVariables.settingsPath, "initialize.txt")))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub periodMonthsFollowTheFiveLeadingChoices()
        Dim window = loggedInWindow()
        Try
            ' The editor is set up by hand with one Period row of group 0013 instead of through a
            ' menu, so only the month handling is exercised.
            Dim list = editor(window)
            list.talderexGroupString = "0013"
            list.Visible = True
            list.dgvCurrent.DataSource = New List(Of talderexRAFiles) From {New talderexRAFiles With {.fldGroup = "0013", .fldId = "Period", .fldType = "Period", .fldDescription = "Period", .fldValue = ""}}
            list.dgvCurrent.Rows(0).Selected = True
            list.fromDate.CustomFormat = "dd/MM/yyyy"
            list.cmbPeriod.SelectedItem = "January"
            ' Today.Month is never below 1, so the expected year is always the current one, giving
            ' 01/01/Y TO 31/01/Y for January.
            Dim year = If(Today.Month < 1, Today.Year - 1, Today.Year)
            Assert.Equal("01/01/" & year & " TO 31/01/" & year, list.dgvCurrent.Rows(0).Cells("fldValue").Value)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub masterCodeEditorNamesTheCodeAndListsAnUnknownOne()
        Dim window = loggedInWindow()
        Try
            clickMenu(window, "0015")
            Dim list = editor(window)
            Dim row = selectRow(list, "Default Customer")
            invoke(list, "dgvCurrent_Click", list.dgvCurrent, EventArgs.Empty)
            Assert.True(list.pnlMasterCode.Visible)
            Assert.Equal("0101-000001", list.mcode.Text)
            Assert.Equal(sql("SELECT flddebtorname FROM talderex_curr.mst_01_customer WHERE flddebtorid = '0101-000001'"), list.mName.Text)
            ' A known code, after Validating and LostFocus, updates both the name and the row's
            ' stored value.
            list.mcode.Text = "0101-000002"
            invoke(list, "mcode_Validating", list.mcode, New System.ComponentModel.CancelEventArgs)
            invoke(list, "mcode_LostFocus", list.mcode, EventArgs.Empty)
            Assert.Equal(sql("SELECT flddebtorname FROM talderex_curr.mst_01_customer WHERE flddebtorid = '0101-000002'"), list.mName.Text)
            Assert.Equal("0101-000002", row.Cells("fldValue").Value)
            ' An unknown code clears the name and opens the main window's lookup list.
            list.mcode.Text = "zz"
            invoke(list, "mcode_Validating", list.mcode, New System.ComponentModel.CancelEventArgs)
            Assert.True(String.IsNullOrEmpty(list.mName.Text))
            Assert.True(window.lstMasterCodeList1.Visible)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub defaultReloadsTheStoredValuesOverUnsavedEdits()
        Dim window = loggedInWindow()
        Try
            clickMenu(window, "0017")
            Dim list = editor(window)
            selectRow(list, "Listing Title").Cells("fldValue").Value = "unsaved"
            ' Default reloads the stored value, "InfoPlus Listing", over the unsaved edit.
            list.tsbdefault.PerformClick()
            Assert.Equal("InfoPlus Listing", selectRow(list, "Listing Title").Cells("fldValue").Value)
            ' a group without entries still opens
            Assert.Equal("True", New renriZaVariables().talderexCustomOptions("custom", "0099", "", 0, Nothing, ""))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub editorDragsByItsBodyAndTheProductCodeIsFoundByItsCodeType()
        Dim window = loggedInWindow()
        Try
            clickMenu(window, "0014")
            Dim list = editor(window)
            selectRow(list, "Default Product")
            invoke(list, "dgvCurrent_Click", list.dgvCurrent, EventArgs.Empty)
            Assert.True(list.cmbCodeType.Visible)
            Assert.Equal("Mineral Water 500ml", list.mName.Text)
            list.bCode.Text = "0501-000002"
            ' A code entered in bCode fills in its product name and copies the code to mcode.
            invoke(list, "bcode_Validating", list.bCode, New System.ComponentModel.CancelEventArgs)
            Assert.Equal("Olive Oil 1L", list.mName.Text)
            Assert.Equal("0501-000002", list.mcode.Text)
            Dim start = list.Location
            invoke(list, "optionlist_MouseDown", list, New MouseEventArgs(MouseButtons.Left, 1, 10, 5, 0))
            invoke(list, "optionlist_MouseMove", list, New MouseEventArgs(MouseButtons.Left, 0, 14, 8, 0))
            ' The editor is pressed at (10,5) and moved with the left button to (14,8), so it
            ' moves by (4,3); after MouseUp, a move to (50,50) with no button changes nothing.
            invoke(list, "optionlist_MouseUp", list, New MouseEventArgs(MouseButtons.Left, 1, 14, 8, 0))
            invoke(list, "optionlist_MouseMove", list, New MouseEventArgs(MouseButtons.None, 0, 50, 50, 0))
            Assert.Equal(New Point(start.X + 4, start.Y + 3), list.Location)
            Dim types = list.cmbCodeType.Items.Count
            list.cmbCodeType.SelectedIndex = types - 1
            invoke(list, "cmbCodeType_KeyDown", list.cmbCodeType, New KeyEventArgs(Keys.F7))
            ' F7 on the last code type wraps back to the first.
            Assert.Equal(0, list.cmbCodeType.SelectedIndex)
        Finally
            window.Close()
        End Try
    End Sub
End Class
