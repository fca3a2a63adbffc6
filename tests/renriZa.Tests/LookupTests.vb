Imports System.IO
Imports MySql.Data.MySqlClient

' The code lookup and the database library module forms call, on the seed data; changes are put back.
<Collection("window")>
Public Class LookupTests
    Private ReadOnly db As New talderexDatabaseTools
    Private ReadOnly gv As New renriZaVariables

    ''' <summary>
    ''' Opens a new connection for each call and returns the first column of the first row as a
    ''' string, so seed rows can be changed and put back without going through the code under test.
    ''' </summary>
    Private Function sql(text As String) As String
        Using conn = gv.talderexDbsConnection(False)
            conn.Open()
            Return Convert.ToString(New MySqlCommand(text, conn).ExecuteScalar)
        End Using
    End Function

    ' showList as the code editor does, then the list's load
    Private Function lookup(list As lstMasterCodeList, target As Object, tblType$, listType$, Optional idType$ = "MID", Optional whereStr$ = "") As Object
        ' Calls masterDetails with the show flag set. The tests expect Nothing when the text is
        ' not a known code, because the list opens instead. The wait follows so that assertions
        ' see the list after it has loaded.
        lookup = db.masterDetails(target, True, tblType, whereStr, False, listType, False, idType)
        waitLoaded(list)
    End Function

    Private Sub waitLoaded(list As lstMasterCodeList)
        ' Reads the list's private "bw" worker and pumps messages until it is idle and
        ' procWaitFlag is no longer "True". The loop gives up after 15 seconds, so a stuck load
        ' fails the assertions instead of hanging the run.
        Dim worker As ComponentModel.BackgroundWorker = field(list, "bw"), limit = Now.AddSeconds(15)
        Do
            pump(3)
        Loop While (worker.IsBusy OrElse renriZaVariables.galreniaDictionary("procWaitFlag") = "True") AndAlso Now < limit
    End Sub

    Private Function cells(grid As DataGridView, column As Object) As String
        ' Joins one column across all rows with "|", so a whole column compares as one string,
        ' e.g. "0101-000002|0101-000003".
        Return String.Join("|", grid.Rows.Cast(Of DataGridViewRow).Select(Function(r) Convert.ToString(r.Cells(column).Value)))
    End Function

    Private Function newBox(window As Form, text$) As TextBox
        newBox = New TextBox With {.Text = text}
        window.Controls.Add(newBox)
    End Function

    Private Sub key(list As lstMasterCodeList, pressed As Keys)
        ' Calls the private searchText_KeyDown handler directly, so keys are tested without real
        ' keyboard focus.
        invoke(list, "searchText_KeyDown", list.searchText, New KeyEventArgs(pressed))
    End Sub

    Private Function mouse(button As MouseButtons) As Object
        ' Cell mouse arguments for row 0, column 0 with one click of the given button, for the
        ' grid's cell handlers.
        Return New DataGridViewCellMouseEventArgs(0, 0, 0, 0, New MouseEventArgs(button, 1, 0, 0, 0))
    End Function

    <Fact>
    Public Sub knownCodeGivesItsNameOrRecordAndTagsTheBox()
        Using window = loggedInWindow()
            Dim box = newBox(window, "0101-000002")
            ' With the show flag set, a known code returns its name and also stores that name in
            ' the box's Tag.
            Assert.Equal("Blue Sky Stores", db.masterDetails(box, True, "01"))
            Assert.Equal("Blue Sky Stores", box.Tag)
            ' With the table flag the result is a DataTable, and fldclbal holds the record's
            ' balance.
            Assert.Equal(830.5D, CDec(db.masterDetails(box, False, "01", "", True).Rows(0)("fldclbal")))
            ' A plain string can be passed as the code instead of a control.
            Assert.Equal("Cash in Hand", db.masterDetails("0401-000001", False, "04"))
            ' With idType "UID" the product is found by its unit id.
            Assert.Equal("Mineral Water 500ml", db.masterDetails("UNT-0002", False, "05", "", False, "CodeListProduct", False, "UID"))
            ' With "BNO" the lookup is by barcode, and the row carries the unit that barcode
            ' belongs to.
            Assert.Equal("CTN", db.masterDetails("6291000000028", False, "05", "", True, "CodeListProduct", True, "BNO").Rows(0)("fldunitproductunit"))
            ' a found code without "-" or "." stays in the box
            box.Text = "6291000000028"
            Assert.NotNull(db.masterDetails(box, True, "05", "", False, "CodeListProduct", False, "BNO"))
            Assert.Equal("6291000000028", box.Text)
            ' counter.number is expanded with the number format and the box gets the full id
            box.Text = "01.3"
            ' "01.3" is counter 01 and number 3, padded to the full id 0101-000003.
            Assert.Equal("Cedar Supplies", db.masterDetails(box, True, "Ledger01"))
            Assert.Equal("0101-000003", box.Text)
            ' A resolved code never opens the list.
            Assert.False(window.lstMasterCodeList1.Visible)
            box.Text = "0101-000009"
            ' An unknown id returns Nothing and clears the Tag that the earlier lookup set.
            Assert.Null(db.masterDetails(box, False, "01"))
            Assert.Null(box.Tag)
        End Using
    End Sub

    <Fact>
    Public Sub unknownCodeOpensThePlacedListWhereTypingSelectsAndEnterReturns()
        Using window = loggedInWindow()
            Dim list = window.lstMasterCodeList1, box = newBox(window, "s"), placed As New Control
            ' "s" is not a code, so the list opens, filtered by the typed text.
            Assert.Null(lookup(list, box, "01", "CodeList"))
            ' talderexControlCoordinates gives the bounds stored for "CodeList", and the opened
            ' list must sit exactly there.
            gv.talderexControlCoordinates(placed, "CodeList")
            Assert.True(list.Visible)
            Assert.Equal(placed.Bounds, list.Bounds)
            Assert.Equal("0101-000002|0101-000003", cells(list.codeListGrid, 0))
            ' For table "01" the toggle is disabled, unlike "Ledger01", where F2 switches the
            ' list.
            Assert.False(list.ToolStripButtonToggle.Enabled)
            ' Typing alone moves the selection to the first matching row.
            list.searchText.Text = "Ced"
            Assert.Equal("0101-000003", list.codeListGrid.SelectedRows(0).Cells(0).Value)
            ' Enter copies the selected id into the target box and hides the list.
            key(list, Keys.Enter)
            Assert.Equal("0101-000003", box.Text)
            Assert.False(list.Visible)
        End Using
    End Sub

    <Theory>
    <InlineData("PID", "oil", "0501-000002")>
    <InlineData("UID", "UNT-000", "UNT-0005|UNT-0001|UNT-0003")>
    <InlineData("PNO", "PN-R", "PN-RCE-5000")>
    <InlineData("BNO", "629100000004", "6291000000042")>
    Public Sub productListsSearchByEachIdType(idType$, typed$, ids$)
        Using window = loggedInWindow()
            Assert.Null(lookup(window.lstMasterCodeList1, newBox(window, typed), "05", "CodeListProduct", idType))
            Assert.Equal(ids, cells(window.lstMasterCodeList1.codeListGrid, 0))
        End Using
    End Sub

    <Fact>
    Public Sub storeListRightClickShowsStockPendingAndBalancePerStore()
        Using window = loggedInWindow()
            Dim list = window.lstMasterCodeList1
            ' whereStr limits the list to one store, and fldclbal in row 0 is that store's stock.
            lookup(list, newBox(window, "water"), "05", "CodeListProductStore", "PID", "fldstorid = '0801-000001'")
            Assert.Equal(80D, CDec(list.codeListGrid.Rows(0).Cells("fldclbal").Value))
            ' A right-click on a row opens the per-store stock grid.
            invoke(list, "codeListGrid_CellMouseDown", list.codeListGrid, mouse(MouseButtons.Right))
            Assert.True(list.stockGrid.Visible)
            ' Main Store: 2 CTN of 24 in, 10 PCS out; warehouse: 1 CTN in
            Assert.Equal("80.00|40.00", cells(list.stockGrid, "storeStock"))
            ' Pending follows the comment above: Main Store 2 × 24 − 10 = 38, and the warehouse 1
            ' × 24 = 24.
            Assert.Equal("38.00|24.00", cells(list.stockGrid, "storePending"))
            ' Balance is stock plus pending: 80 + 38 = 118 and 40 + 24 = 64.
            Assert.Equal("118.00|64.00", cells(list.stockGrid, "storeBal"))
        End Using
    End Sub

    <Fact>
    Public Sub ledgerListShowsBalancesAndF7CyclesTheLocateFields()
        Using window = loggedInWindow()
            Dim list = window.lstMasterCodeList1, box = newBox(window, "sky"), shown As New List(Of String)
            lookup(list, box, "Ledger01", "CodeListLedger")
            ' Column 2 of the ledger list carries the balance.
            Assert.Equal(830.5D, CDec(list.codeListGrid.Rows(0).Cells(2).Value))
            ' Each F7 moves tscbLocate to the next locate field and reloads, with column 0 showing
            ' that field. The fourth press returns to None, where the Id column is shown.
            For i = 1 To 4
                key(list, Keys.F7)
                waitLoaded(list)
                shown.Add(list.tscbLocate.SelectedItem & ":" & list.codeListGrid.Columns(0).HeaderText & "=" & list.codeListGrid.Rows(0).Cells(0).Value)
            Next
            Assert.Equal({"Telephone:Telephone=+971 4 111 1002", "Mobile:Mobile=+971 50 111 1002", "Alias:Alias=Blue Sky", "None:Id=0101-000002"}, shown)
            ' a search key in the settings opens it as a Locate list, where Enter gives the id
            gv.talderexListObject(renriZaVariables.mlistCustom, "+", "Value;Mobile", "01", "CodeListSearchKey")
            ' Escape closes the open list first, so the next lookup opens it again.
            key(list, Keys.Escape)
            lookup(list, box, "Ledger01", "CodeListLedger")
            Assert.Equal("+971 50 111 1002", list.codeListGrid.Rows(0).Cells(0).Value)
            ' Enter returns the record's id, not the locate value shown in the row.
            key(list, Keys.Enter)
            Assert.Equal("0101-000002", box.Text)
            box.Text = "sky"
            lookup(list, box, "Ledger01", "CodeListLedger")
            ' A left double-click on the row returns the id as well.
            invoke(list, "codeListGrid_CellMouseDoubleClick", list.codeListGrid, mouse(MouseButtons.Left))
            Assert.Equal("0101-000002", box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub listTogglesRerunsListsIntoGridCellsClosesAndDrags()
        Using window = loggedInWindow()
            ' The target is a grid cell rather than a box; with no new-row line, row 0 is the only
            ' row.
            Dim list = window.lstMasterCodeList1, grid As New DataGridView With {.ColumnCount = 1, .AllowUserToAddRows = False}, raised = 0
            window.Controls.Add(grid)
            grid.Rows.Add("s")
            lookup(list, grid.Rows(0).Cells(0), "Ledger01", "CodeList")
            ' F2 toggles this "Ledger01" list over to the supplier codes.
            key(list, Keys.F2)
            Assert.Equal("Suppliers", list.ToolStripButtonToggle.Text)
            Assert.Equal("0201-000002|0201-000001|0201-000003", cells(list.codeListGrid, 0))
            list.searchText.Text = "harb"
            ' Insert reruns the list with the search text, and only one code matches.
            key(list, Keys.Insert)
            Assert.Equal("0201-000003", cells(list.codeListGrid, 0))
            AddHandler list.listMasterkeyPressed, Sub() raised += 1
            ' With combo index 1, Enter raises listMasterkeyPressed and leaves the list open
            ' instead of returning an id. Index 0 restores the normal return.
            list.ToolStripComboBox1.SelectedIndex = 1
            key(list, Keys.Enter)
            Assert.Equal(1, raised)
            Assert.True(list.Visible)
            list.ToolStripComboBox1.SelectedIndex = 0
            invoke(list, "codeListGrid_CellMouseDoubleClick", list.codeListGrid, mouse(MouseButtons.Left))
            ' The chosen id is written into the target cell.
            Assert.Equal("0201-000003", grid.Rows(0).Cells(0).Value)
            Assert.False(list.Visible)
            lookup(list, newBox(window, "x"), "02", "CodeList")
            Dim start = list.Location
            ' Dragging from (10, 5) to (30, 20) moves the list by (20, 15). After mouse up, a move
            ' with no button pressed leaves it where it is.
            invoke(list, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 5, 0))
            invoke(list, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 30, 20, 0))
            invoke(list, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 30, 20, 0))
            invoke(list, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 90, 90, 0))
            Assert.Equal(start + New Size(20, 15), list.Location)
            key(list, Keys.Escape)
            Assert.False(list.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub autoNumbersFollowTheCounterOrTheAutoNumberTable()
        ' Starts from fresh settings so the counters match the seed.
        freshSettings()
        ' By default the number after the last one is given; "Last" gives the last number used.
        Assert.Equal("2001-000003", db.talderexAutoNumber("20", "mtno", "01"))
        Assert.Equal("2001-000002", db.talderexAutoNumber("20", "mtno", "01", "Last"))
        Assert.Equal("2001-000002", db.transactionNo("2026-02-10", "mdate", "mtno", "20"))
        ' Counter "02" gets an autonumber row, and the next number is one past its stored value:
        ' 000040 gives 000041.
        renriZaVariables.galreniaDictionary("counterNo") = "02"
        sql("INSERT INTO talderex.talderex_0019_autonumber (fldid, fldtype, fldvalue) VALUES ('20', '02', '2002-000040')")
        Try
            Assert.Equal("2002-000041", db.talderexAutoNumber("20", "mtno", "02"))
        Finally
            ' The row is removed again, because the reader test counts the rows of this table.
            sql("DELETE FROM talderex.talderex_0019_autonumber WHERE fldid = '20' AND fldtype = '02'")
        End Try
    End Sub

    <Fact>
    Public Sub executeRunsStatementsScriptsAndProceduresUnlessHeldInternally()
        Dim script = Path.GetTempFileName(), values = renriZaVariables.galreniaDictionary
        ' Builds a spParam from a name, a value and a direction ("IN", "INOUT" or "OUT").
        Dim arg = Function(name, value, way) New renriZaVariables.spParam With {.paramName = name, .paramValue = value, .paramDirection = way}
        Const change = "UPDATE talderex_curr.mst_06_group SET fldaccgroupnature = 'Costs' WHERE fldaccgroupid = '0601-000004'"
        Using window = loggedInWindow()
            Try
                ' The script holds two statements split by ";". The procedure returns the text of
                ' b + a as a result and writes the sum into c and b.
                File.WriteAllText(script, "DROP PROCEDURE IF EXISTS lookupTestSP;" & vbLf & "CREATE PROCEDURE lookupTestSP(IN a INT, INOUT b INT, OUT c VARCHAR(20)) SELECT CONCAT('sum ', b + a), b + a INTO c, b;")
                ' A script run returns 0, and the script file is deleted once it has run.
                Assert.Equal(0, db.talderexExecuteSQLScript(script, False, ";"))
                Assert.False(File.Exists(script))
                ' The first result column comes back: 5 + 2 gives "sum 7".
                Assert.Equal("sum 7", db.talderexExecuteSP("lookupTestSP", {arg("@a", 2, "IN"), arg("@b", 5, "INOUT"), arg("@c", "", "OUT")}))
                ' While InternalFlag is "True", statements are held: "0006" returns 0 without a
                ' message, and "0008" returns 0 and shows the recovery message.
                values("InternalFlag") = "True"
                values("InternalValue") = "0006"
                Assert.Equal(0, db.talderexExecuteSQL(change))
                values("InternalValue") = "0008"
                Assert.Equal({"Wait on the Database Engine recovery handle failed"}, answering(Sub() Assert.Equal(0, db.talderexExecuteSQL(change))))
                values("InternalFlag") = "False"
                ' With the flag off the update runs and affects one row, and the next statement
                ' sets the nature to "Expense".
                Assert.Equal(1, db.talderexExecuteSQL(change))
                Assert.Equal(1, db.talderexExecuteSQL(change.Replace("Costs", "Expense")))
                ' A failing statement returns 0, and its error text goes to the window's status
                ' strip.
                Assert.Equal(0, db.talderexExecuteSQL("UPDATE talderex_curr.no_table SET x = 1"))
                Assert.Contains("no_table", window.tsbStatus.Text)
            Finally
                ' Runs even when an assertion fails, so the procedure and the temp file never
                ' outlive the test.
                sql("DROP PROCEDURE IF EXISTS talderex.lookupTestSP")
                File.Delete(script)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub readersGiveValuesTablesAndPages()
        freshSettings()
        Assert.Equal("Income", db.talderexScalarDataValue("fldaccgroupname", "mst_06_group", "fldaccgroupid = '0601-000003'"))
        ' Eight is the seed row count, which holds only because the autonumber test removes the
        ' row it adds.
        Assert.Equal(8L, CLng(db.talderexScalarDataValue("COUNT(*)", "talderex.talderex_0019_autonumber")))
        Assert.Equal(2L, CLng(db.talderexScalarQueryValue("SELECT COUNT(*) FROM talderex_curr.prd_08_stores")))
        ' The arguments are fields, table, where, group by, having and order by; only two products
        ' have more than one unit.
        Dim grouped = db.talderexReaderDataTable("fldunitproductid, COUNT(*) n", "prd_05_product_unit", "", "fldunitproductid", "COUNT(*) > 1", "fldunitproductid")
        Assert.Equal("0501-000001,0501-000002", String.Join(",", grouped.Rows.Cast(Of DataRow).Select(Function(r) r(0))))
        ' The trailing 2 and True limit the result to two rows.
        Assert.Equal(2, db.talderexReaderDataTable("fldunitproductunit", "prd_05_product_unit", "", "", "", "", 2, True).Rows.Count)
        Const units = "SELECT fldunitcode FROM talderex_curr.prd_05_product_unit ORDER BY fldunitcode"
        ' Together the two readers return 10 rows for the same unit query.
        Assert.Equal(10, db.GetListTableJoin(units).Rows.Count + db.GetListTableAutono(units).Rows.Count)
        Dim all = db.GetListTable(units)
        ' Pairs each row's listSno with its code from the eighth character on, e.g. serial 1 with
        ' a code ending in 1 gives "11".
        Dim codes = Function(t As DataTable) String.Join(",", t.Rows.Cast(Of DataRow).Select(Function(r) r("listSno") & r("fldunitcode").ToString.Substring(7)))
        ' Pages follow listSno. With a page size of 2, the first page is 1–2, next from 1–2 is
        ' 3–4, previous from 3–4 is 1–2, and last holds the lone fifth row.
        Assert.Equal("11,22", codes(db.GetPageData(all, "first", 2)))
        Assert.Equal("33,44", codes(db.GetPageData(all, "next", 2, 1, 2)))
        Assert.Equal("11,22", codes(db.GetPageData(all, "previous", 2, 3, 4)))
        Assert.Equal("55", codes(db.GetPageData(all, "last", 2)))
        ' Gives serials 2 to 4, both ends included.
        Assert.Equal("22,33,44", codes(db.GetPageDataList(all, 2, 4)))
    End Sub

    <Fact>
    Public Sub entryChecksMarkTheCaptionOrCellAndErrorsCanBeCleared()
        Using window = loggedInWindow()
            Dim caption As New Label With {.Text = "Customer"}, box = newBox(window, ""), ep = window.ep1
            Dim grid As New DataGridView With {.ColumnCount = 2, .AllowUserToAddRows = False}
            window.Controls.AddRange({caption, grid})
            ' An empty box fails "Empty", and the error goes on the caption as "<caption> Cannot
            ' be Empty!".
            Assert.False(db.talderexEntryValidate(caption, box, "Empty"))
            Assert.Equal("Customer Cannot be Empty!", ep.GetError(caption))
            Assert.True(db.talderexErrorExists(window, ep, False))
            box.Text = "0101-000009"
            ' "validid" checks the id against table "01". An unknown id sets "Invalid <caption>!",
            ' and a known one clears the error.
            Assert.False(db.talderexEntryValidate(caption, box, "validid", "01"))
            Assert.Equal("Invalid Customer!", ep.GetError(caption))
            box.Text = "0101-000001"
            Assert.True(db.talderexEntryValidate(caption, box, "validid", "01"))
            Assert.Equal("", ep.GetError(caption))
            box.Text = "0401-000002"
            ' The caption may be plain text; this id fails the filtered check for "04".
            Assert.False(db.talderexEntryValidate("Cash", box, "valididfilter", "04", False))
            ' The feature's value is split by ",": "disable" fails the check, and the third part
            ' becomes the error text.
            Dim features As New List(Of talderexRAFiles) From {New talderexRAFiles With {.fldDescription = "Discount", .fldValue = "D1,disable,No discounts"}}
            Assert.False(db.talderexEntryValidate(caption, features, "feature", "Discount"))
            Assert.Equal("No discounts", ep.GetError(caption))
            grid.Rows.Add("Qty", Nothing)
            ' For grid cells an empty value fails, and the error goes to the caption cell's
            ' ErrorText.
            Assert.False(db.talderexEntryValidate(grid.Rows(0).Cells(0), grid.Rows(0).Cells(1), "captionvalue"))
            Assert.Equal("Invalid Qty!", grid.Rows(0).Cells(0).ErrorText)
            ' With True the errors are cleared and False is returned, and the next check without
            ' clearing finds none.
            Assert.False(db.talderexErrorExists(window, ep, True))
            Assert.False(db.talderexErrorExists(window, ep, False))
        End Using
    End Sub

    <Fact>
    Public Sub dataAdapterFetchesEachWayAndWritesRowsBack()
        freshSettings()
        Dim da As New talderexDataAdapter, adapter = da.talderexDA("mst_06_group"), groups As New DataTable
        Dim fetch = Function(cmd As MySqlCommand)
                        Dim table As New DataTable
                        Call New MySqlDataAdapter(cmd).Fill(table)
                        Return String.Join(",", table.Rows.Cast(Of DataRow).Select(Function(r) r(0)))
                    End Function
        ' Each mode is fetched around 2001-000002, or around 2001-000001 for ">". "<<" gives the
        ' first, ">>" the last, "<" and ">" the neighbours, "=" the same, "C=" all, and "Cx"
        ' nothing.
        Dim ways = {"<<", ">>", "<", ">", "=", "C=", "Cx"}.Select(Function(w) w & fetch(da.talderexDASelect(If(w = ">", "2001-000001", "2001-000002"), "trn_20_salesinvoice", w)))
        Assert.Equal("<<2001-000001 >>2001-000002 <2001-000001 >2001-000002 =2001-000002 C=2001-000001,2001-000002 Cx", String.Join(" ", ways))
        Assert.Equal("0601-000003", fetch(da.talderexDASelectCriteria("fldaccgroupid", "mst_06_group", "fldaccgroupnature = 'Income'", "", "fldaccgroupid")))
        ' Ordered by id, so the four seed groups come first and the added row is at index 4.
        adapter.SelectCommand = da.talderexDASelectCriteria("*", "mst_06_group", "", "", "fldaccgroupid")
        adapter.Fill(groups)
        Dim name = Function() sql("SELECT MAX(fldaccgroupname) FROM talderex_curr.mst_06_group WHERE fldaccgroupid = '0601-000009'")
        Try
            groups.Rows.Add("0601-000009", "Suspense", "Assets")
            ' The adapter inserts, then updates, then deletes the row. name reads MAX, so it gives
            ' "" once the row is gone.
            adapter.Update(groups)
            Assert.Equal("Suspense", name())
            groups.Rows(4)("fldaccgroupname") = "Suspense Account"
            adapter.Update(groups)
            Assert.Equal("Suspense Account", name())
            groups.Rows(4).Delete()
            adapter.Update(groups)
            Assert.Equal("", name())
        Finally
            ' Removes the row directly in case one of the updates failed part way.
            With da.talderexDADelete("mst_06_group", "fldaccgroupid = '0601-000009'")
                .Connection.Open()
                .ExecuteNonQuery()
            End With
        End Try
    End Sub

    <Fact>
    Public Sub resizeScalesToTheScreenAndStylePaintsItsGradient()
        Dim form As New Form With {.FormBorderStyle = FormBorderStyle.None, .Size = New Size(640, 512)}
        Dim button As New Button With {.Bounds = New Rectangle(10, 10, 100, 20)}, panel As New Panel, inner As New Button With {.Bounds = New Rectangle(5, 5, 20, 10)}
        panel.Controls.Add(inner)
        form.Controls.AddRange({button, panel})
        ' the screen is 1280 x 1024: twice the form each way, for a panel on the form and its children
        Assert.Equal({"Resize"}, answering(Sub() Call New talderexReSize().resize_Form(form)))
        ' Each value doubles: (10, 10, 100, 20) becomes (20, 20, 200, 40).
        Assert.Equal(New Rectangle(20, 20, 200, 40), button.Bounds)
        ' The panel's default 200 × 100 doubles as well, and so do its children.
        Assert.Equal(New Size(400, 200), panel.Size)
        Assert.Equal(New Rectangle(10, 10, 40, 20), inner.Bounds)
        Dim style As New galreniaInterfaceStyle With {.gradientColor1 = Color.Red, .gradientColor2 = Color.Blue}
        Using picture As New Bitmap(100, 100), g = Graphics.FromImage(picture)
            ' The gradient runs from gradientColor1 at the top left to gradientColor2 at the
            ' bottom right, so the corners are checked for red and blue.
            style.control_paint(New Panel With {.Size = picture.Size}, New PaintEventArgs(g, New Rectangle(Point.Empty, picture.Size)))
            Assert.True(picture.GetPixel(1, 1).R > 200 AndAlso picture.GetPixel(98, 98).B > 200)
        End Using
    End Sub
End Class
