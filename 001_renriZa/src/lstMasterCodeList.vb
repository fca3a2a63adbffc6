' Shows a movable pick-list over a master table and hands the chosen code back to whichever
' control, cell or string asked for it. A caller sets the write-only properties and then reads
' initializeMCL. That property lays out the grids from configuration, seeds searchText from
' idControl and starts bw. bw_DoWork runs selectRecords, which builds SQL from listType, idType,
' whereStr and dFieldList into dTable, and bw_RunWorkerCompleted binds dTable to codeListGrid.
' Enter or a left double-click passes the code to assignIdControl, while Insert, the toggle button
' and tscbLocate rebuild the query and can replace dTable, dTableName, dFieldList or listType
' while the list is open.
Imports talderexDatabaseAccess
Public Class lstMasterCodeList
    Inherits System.Windows.Forms.UserControl
    ''' <summary>
    ''' True only between a MouseDown and a MouseUp on the control itself; MouseMove drags the
    ''' control while it is set.
    ''' </summary>
    Public allowCoolMove As Boolean = False
    ''' <summary>
    ''' Offset of the grab point inside the control, so the same spot stays under the pointer during
    ''' a drag.
    ''' </summary>
    Dim myCoolPoint As Point = Nothing
    Private masterfoundRow As DataRow
    ''' <summary>
    ''' Runs the list queries; it is reached from bw's worker thread through selectRecords as well
    ''' as from UI handlers.
    ''' </summary>
    Private WithEvents talderexDbsTool As New talderexDatabaseTools
    Private talderexGV As New renriZaVariables()

    ''' <summary>
    ''' listType picks the layout and the SQL shape. whereStr is a fixed SQL condition ANDed with
    ''' the search. dTableName is split on "." by the toggle and locate handlers, so it needs the
    ''' "database.table" form there.
    ''' </summary>
    Private listType, whereStr, dTableName As String
    ''' <summary>
    ''' Result of the last selectRecords run; it is written on the worker thread, bound to
    ''' codeListGrid only afterwards, and cleared when the list closes.
    ''' </summary>
    Private dTable As DataTable
    ''' <summary>
    ''' The requester, which can be a Control, a DataGridViewCell or a plain String. Its members are
    ''' reached late-bound, so the TypeOf checks below decide which members get called.
    ''' </summary>
    Private idControl As Object
    Private mreturnRecord As Boolean
    ''' <summary>
    ''' Comma-separated field names. Item 0 is the search key and item 1 the sort field, with any
    ''' text after ";" dropped. In locate lists item 0 is the locate field, item 1 the code and item
    ''' 2 the sort field.
    ''' </summary>
    Private dFieldList As String
    ''' <summary>
    ''' In product lists it picks the driving table (PID, UID, PNO or BNO); for the codes listed in
    ''' selectRecords it also makes an empty search skip the query.
    ''' </summary>
    Private idType As String

    ''' <summary>
    ''' Column definitions read from configuration. Each fldValue is a comma list: items 0-4 feed
    ''' talderexGridColumnStyle, item 2 names the column and an item 5 of "False" hides it.
    ''' </summary>
    Private gridCols As New List(Of talderexRAFiles)
    ''' <summary>
    ''' Runs the load started by initializeMCL off the UI thread; loads from Insert and from the
    ''' toggle call selectRecords directly instead.
    ''' </summary>
    Private WithEvents bw As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Raised instead of returning a code when Enter is pressed while ToolStripComboBox1 is at
    ''' index 1.
    ''' </summary>
    Public Event listMasterkeyPressed()

    Public Sub New()
        InitializeComponent()
        ' MouseDown is wired here by hand, while MouseMove and MouseUp use Handles clauses;
        ' together the three make up the drag.
        AddHandler Me.MouseDown, AddressOf lstMasterCodeList_MouseDown
    End Sub

#Region "Properties"
    ''' <summary>
    ''' Set listTypeOf, talderexDFieldList and talderexIdControlName before reading initializeMCL.
    ''' Set talderexWhereString and talderexDataTableName before any query runs, since selectRecords
    ''' reads whereStr.Length and Length cannot be read on Nothing.
    ''' </summary>
    Public WriteOnly Property listTypeOf() As String
        Set(ByVal value As String)
            listType = value
        End Set
    End Property

    Public WriteOnly Property talderexReturnRecord() As Boolean
        Set(ByVal value As Boolean)
            mreturnRecord = value
        End Set
    End Property

    Public WriteOnly Property talderexWhereString() As String
        Set(ByVal value As String)
            whereStr = value
        End Set
    End Property

    ''' <summary>
    ''' The property is untyped and stores into a String field; the value needs the "database.table"
    ''' form for the toggle and locate handlers.
    ''' </summary>
    Public WriteOnly Property talderexDataTableName()
        Set(ByVal value)
            dTableName = value
        End Set
    End Property

    ''' <summary>
    ''' Accepts a requester of any type; only the three kinds tested in the handlers get any
    ''' response.
    ''' </summary>
    Public WriteOnly Property talderexIdControlName()
        Set(ByVal value)
            idControl = value
        End Set
    End Property

    Public WriteOnly Property talderexDFieldList As String
        Set(ByVal value As String)
            dFieldList = value
        End Set
    End Property

    Public WriteOnly Property ipnidType As String
        Set(ByVal value As String)
            idType = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Although exposed as a read-only property, every read does the full setup: layout, grid
    ''' columns, stock popup columns, seed text and the background load. It hides the control and
    ''' yields False when the control was visible. Otherwise it yields True only when codeListGrid
    ''' ends up with no columns, and stays at the default False after the column rebuild branch.
    ''' </summary>
    Public ReadOnly Property initializeMCL() As Boolean
        Get
            Try
                Dim attribs, stockGridAttribs As List(Of String)
                Dim stockGridCols As List(Of talderexRAFiles)
                With Me
                    ' The loading label always sits at (300, 300), whatever the control's size.
                    .lblLoading.Location = New Point(300, 300)
                    .lblLoading.Size = New Point(100, 20)

                    .searchText.Location = New Point(0, 30)
                    .searchText.Size = New Point(Me.Width, 50)
                    ' Centres the 100-pixel exit button: a 600-pixel-wide control puts it at x =
                    ' 300 - 50 = 250, placed 25 pixels above the bottom edge.
                    .btnExit.Location = New Point((Me.Width / 2) - 50, Me.Height - 25)
                    .btnExit.Size = New Point(100, 20)
                    .btnExit.Text = "&Exit"

                    ' Only locate and ledger lists show the locate selector, and ledger lists also
                    ' start it at "None".
                    Select Case listType
                        Case "CodeListLocate"
                            .tslLocate.Visible = True
                            .tscbLocate.Visible = True
                        Case "CodeListLedger"
                            .tslLocate.Visible = True
                            .tscbLocate.Visible = True
                            .tscbLocate.SelectedItem = "None"
                        Case Else
                            .tslLocate.Visible = False
                            .tscbLocate.Visible = False

                    End Select

                    With .codeListGrid

                        ' Column definitions come from the "List" entries for this listType in the
                        ' general configuration file; the rebuild further down reuses the same
                        ' gridCols.
                        gridCols = talderexGV.talderexListObject(talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("General", 2, 2, "", "")), "=", "List", listType, "lstMasterCodeList", "", "", "")

                        .Columns.Clear()
                        .Location = New Point(0, 50)
                        ' The grid fills the space from y = 50 down to 30 pixels above the bottom,
                        ' which leaves room for the exit button.
                        .Size = New Point(Me.Width, Me.Height - 80)
                        .BackColor = Me.BackColor
                        .ForeColor = Color.Black
                        .Font = New Font("Segoe UI", 8, FontStyle.Regular)
                        .BackgroundColor = Color.White
                        .RowsDefaultCellStyle.BackColor = Color.FromArgb(191, 205, 219)
                        .AlternatingRowsDefaultCellStyle.BackColor = Color.White
                        .RowTemplate.Height = 20
                        ' With AutoGenerateColumns off, only the columns added below appear in the
                        ' grid.
                        .AutoGenerateColumns = False
                        .ReadOnly = True
                        For i As Integer = 0 To gridCols.Count() - 1
                            attribs = New List(Of String)(gridCols(i).fldValue.Split(","))
                            ' Except in product, store and ledger lists, the configured column
                            ' name is replaced by the field at the same position in dFieldList.
                            ' dFieldList must then have at least as many items as gridCols.
                            Select Case listType
                                Case "CodeListProduct", "CodeListProductStore", "CodeListLedger"
                                Case Else
                                    attribs(2) = dFieldList.Split(",")(i)
                            End Select
                            .Columns.Add(talderexGV.talderexGridColumnStyle(attribs(0), attribs(1), attribs(2), attribs(3), attribs(4), False))
                            ' Any value other than exactly "False" leaves the column visible.
                            .Columns(attribs(2)).Visible = IIf(attribs(5) = "False", False, True)
                        Next
                        .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                        .AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
                    End With

                    ' Store product lists also prepare stockGrid, the per-store popup that is
                    ' filled on a right click.
                    Select Case listType
                        Case "CodeListProductStore"
                            .ToolStripButtonStock.Visible = True
                            stockGridCols = talderexGV.talderexListObject(talderexRAFiles.talderexStreamRead(talderexGV.talderexFileName("General", 2, 2, "", "")), "=", "List", "", "GridStyleStore", "", "", "20")
                            With .stockGrid
                                .DataSource = Nothing
                                .Rows.Clear()
                                .Columns.Clear()
                                .AutoGenerateColumns = False
                                .ReadOnly = True
                                ' Loads one row per store from the store table found under "08" in
                                ' TableMaster; the columns added below are unbound and are filled
                                ' by codeListGrid_CellMouseDown.
                                .DataSource = talderexDbsTool.talderexReaderDataTable("fldstoreid, fldstorename", talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "08", "", "TableMaster", "", ""), "", "", "", "", 0, False, False)
                                For i As Integer = 0 To stockGridCols.Count() - 1
                                    stockGridAttribs = New List(Of String)(stockGridCols(i).fldValue.Split(","))

                                    .Columns.Add(talderexGV.talderexGridColumnStyle(stockGridAttribs(0), stockGridAttribs(1), stockGridAttribs(2), stockGridAttribs(3), stockGridAttribs(4), False))
                                    .Columns(stockGridAttribs(2)).Visible = IIf(stockGridAttribs(5) = "False", False, True)
                                Next
                                ' codeListGrid_CellMouseDown reads and writes these columns by
                                ' name, so the names here must stay in step with that handler.
                                .Columns.Add(talderexGV.talderexGridColumnStyle(3, "String", "stockUnit", "", 70, True))
                                .Columns("stockUnit").HeaderText = "Unit"
                                .Columns.Add(talderexGV.talderexGridColumnStyle(4, "Decimal", "storeStock", "", 70, True))
                                .Columns("storeStock").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns("storeStock").HeaderText = "Stock"
                                .Columns.Add(talderexGV.talderexGridColumnStyle(5, "Decimal", "storePending", "", 70, True))
                                .Columns("storePending").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns("storePending").HeaderText = "Pending"
                                .Columns.Add(talderexGV.talderexGridColumnStyle(6, "Decimal", "storeBal", "", 70, True))
                                .Columns("storeBal").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns("storeBal").HeaderText = "Balance"
                                ' Unit cost and unit price are copied from the clicked product
                                ' row, so every store shows the same figures.
                                .Columns.Add(talderexGV.talderexGridColumnStyle(6, "Decimal", "fldunitcost", "", 70, True))
                                .Columns("fldunitcost").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns("fldunitcost").HeaderText = "Unit Cost"
                                .Columns.Add(talderexGV.talderexGridColumnStyle(6, "Decimal", "fldunitprice", "", 70, True))
                                .Columns("fldunitprice").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                                .Columns("fldunitprice").HeaderText = "Unit Price"

                            End With
                        Case Else

                    End Select

                    ' Seeds the search with the requester's current value; a DBNull cell leaves
                    ' the search text as it was.
                    If TypeOf idControl Is Control Then
                        searchText.Text = idControl.text
                    ElseIf TypeOf idControl Is DataGridViewCell Then
                        If Not IsDBNull(idControl.value) Then
                            searchText.Text = idControl.value
                        End If
                    ElseIf TypeOf idControl Is String Then
                        searchText.Text = idControl
                    End If

                    ' The query runs on bw using the seeded text. If a load is still running, no
                    ' new one starts and the old result stays, and lblLoading stays shown until
                    ' bw_RunWorkerCompleted.
                    If Not bw.IsBusy Then
                        lblLoading.Visible = True
                        bw.RunWorkerAsync(searchText.Text)

                    End If

                    ' Sorts only the rows already bound at this point; the worker's result is
                    ' bound later, in the order set by its ORDER BY.
                    If .codeListGrid.Rows.Count() > 0 Then
                        .codeListGrid.Sort(.codeListGrid.Columns(dFieldList.Split(",")(1)), System.ComponentModel.ListSortDirection.Ascending)
                    End If


                    ' Reading the property while the control is visible acts as a close: it hides
                    ' the list and yields False.
                    If .Visible = True Then
                        .Visible = False
                        initializeMCL = False
                    Else
                        ' On a hidden control that already has columns, the columns are built a
                        ' second time from gridCols; in locate lists the first header then shows
                        ' the chosen locate item.
                        If .codeListGrid.ColumnCount > 0 Then
                            With .codeListGrid
                                .Columns.Clear()
                                For i As Integer = 0 To gridCols.Count() - 1
                                    attribs = New List(Of String)(gridCols(i).fldValue.Split(","))
                                    Select Case listType
                                        Case "CodeListProduct", "CodeListProductStore", "CodeListLedger"
                                        Case Else
                                            attribs(2) = dFieldList.Split(",")(i)
                                    End Select
                                    .Columns.Add(talderexGV.talderexGridColumnStyle(attribs(0), attribs(1), attribs(2), attribs(3), attribs(4), False))
                                    .Columns(attribs(2)).Visible = IIf(attribs(5) = "False", False, True)
                                Next
                                Select Case listType
                                    Case "CodeListLocate"
                                        .Columns(0).HeaderText = tscbLocate.SelectedItem.ToString
                                End Select
                            End With

                        Else
                            ' Sets the mode selector to its first entry, in which a pick closes
                            ' the list (see assignIdControl).
                            If ToolStripComboBox1.SelectedIndex < 0 Then ToolStripComboBox1.SelectedIndex = 0
                            initializeMCL = True
                        End If

                    End If

                End With

            Catch ex As Exception
                ' Any setup error, such as a missing attribute or field position, goes to
                ' talderexErrorHandler, and the property yields False.
                renriZaVariables.talderexErrorHandler(ex)
                initializeMCL = False
            Finally


            End Try
        End Get
    End Property

    ''' <summary>
    ''' Builds a SELECT from listType and idType, adds the search condition, whereStr and the
    ''' default filter, sorts by sortKey and stores the result in dTable. It returns nothing, so
    ''' callers bind dTable themselves. It runs both on bw's thread and directly on the UI thread.
    ''' </summary>
    Private Sub selectRecords(ByVal searchTextStr As String)
        Dim lWheresearchTextStr As String
        Try
            Dim chkPoint As Boolean = True
            ' For the listed idType codes an empty search skips the query, so dTable keeps its
            ' previous contents or stays Nothing.
            Select Case idType
                Case "05", "PID", "UID", "PNO", "BNO", "01", "MID", "02", "03"
                    If searchTextStr.Length() <= 0 Then chkPoint = False
            End Select
            If chkPoint Then
                Dim searchKey, sortKey, filterStr, defaultFilterStr, sqlstring, joinClauses, ledgerTable As String
                searchKey = dFieldList.Split(",")(0)

                If listType = "CodeListLocate" Then
                    ' Locate lists sort by the third field; other lists sort by the second, cut at
                    ' ";" so that "fldname;x" sorts by fldname.
                    sortKey = dFieldList.Split(",")(2)
                Else
                    sortKey = dFieldList.Split(",")(1).Split(";")(0)
                End If

                lWheresearchTextStr = String.Empty
                If searchTextStr.Length() > 0 Then
                    ' Backslashes are doubled first and single quotes next, so O'Br becomes O''Br
                    ' inside the literal. Matching is a prefix match on searchKey or a contains
                    ' match on sortKey. For example, whereStr "fldactive = 'Y'" with fldid and
                    ' fldname gives "fldactive = 'Y' and (fldid like 'O''Br%' or fldname like
                    ' '%O''Br%')".
                    Dim safeSearchStr As String = Replace(Replace(searchTextStr, "\", "\\"), "'", "''")
                    If whereStr.Length() > 0 Then
                        lWheresearchTextStr = whereStr & " and (" & searchKey & " like '" & safeSearchStr & "%' or " & sortKey & " like '%" & safeSearchStr & "%')"
                    Else
                        lWheresearchTextStr = "(" & searchKey & " like '" & safeSearchStr & "%' or " & sortKey & " like '%" & safeSearchStr & "%')"
                    End If
                Else
                    ' With no search text the condition is whereStr alone, which may be empty.
                    lWheresearchTextStr = whereStr
                End If
                sqlstring = String.Empty
                defaultFilterStr = String.Empty
                Select Case listType
                    ' Plain lists read only the first two fields, straight from dTableName.
                    Case "CodeList"
                        sqlstring = "SELECT " & dFieldList.Split(",")(0) & ", " & dFieldList.Split(",")(1)
                        sqlstring &= " FROM " & dTableName
                        defaultFilterStr = ""
                    ' Ledger lists add the closing balance from dTableName & "_balance", joined on
                    ' the first field. The aliases fldid, fldname and fldclbal give the grid fixed
                    ' column names.
                    Case "CodeListLedger"
                        Dim dbaseAccessStr As String = talderexGV.talderexDatabaseName("mst", False, "")
                        ledgerTable = dTableName & " mst"
                        joinClauses = "LEFT JOIN " & dTableName & "_balance bal ON mst." & dFieldList.Split(",")(0) & " = bal.fldid"
                        sqlstring = "SELECT mst." & dFieldList.Split(",")(0) & " fldid, mst." & dFieldList.Split(",")(1) & " fldname, "
                        sqlstring &= "bal.fldclbal fldclbal "
                        sqlstring &= "FROM " & ledgerTable & " "
                        sqlstring &= joinClauses
                    ' The idType case picks the driving table, and each of the four cases aliases
                    ' its own key column as fldproductid. The returned code therefore comes from
                    ' the same column whatever was searched by. The product, its unit and its
                    ' balance are left-joined to the driving table.
                    Case "CodeListProduct"
                        Dim dbaseAccessStr As String = talderexGV.talderexDatabaseName("prd", False, "")
                        Dim drivingTable As String = String.Empty
                        joinClauses = String.Empty

                        sqlstring = "SELECT "
                        Select Case idType
                            Case "PID"
                                drivingTable = dbaseAccessStr & ".prd_05_product prd"
                                sqlstring &= "prd.fldproductid, "
                                joinClauses = "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_unit unt ON prd.fldproductid = unt.fldunitproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_balance bal ON prd.fldproductid = bal.fldid"
                            Case "UID"
                                drivingTable = dbaseAccessStr & ".prd_05_product_unit unt"
                                sqlstring &= "unt.fldunitcode as fldproductid, "
                                joinClauses = "LEFT JOIN " & dbaseAccessStr & ".prd_05_product prd ON unt.fldunitproductid = prd.fldproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_balance bal ON unt.fldunitproductid = bal.fldid"
                            Case "PNO"
                                drivingTable = dbaseAccessStr & ".prd_05_product_partno pno"
                                sqlstring &= "pno.fldpartnoid as fldproductid, "
                                joinClauses = "LEFT JOIN " & dbaseAccessStr & ".prd_05_product prd ON pno.fldpartnoproductid = prd.fldproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_unit unt ON pno.fldpartnoproductid = unt.fldunitproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_balance bal ON pno.fldpartnoproductid = bal.fldid"
                            Case "BNO"
                                drivingTable = dbaseAccessStr & ".prd_05_product_barcode bno"
                                sqlstring &= "bno.fldbarcode as fldproductid, "
                                joinClauses = "LEFT JOIN " & dbaseAccessStr & ".prd_05_product prd ON bno.fldbcodeproductid = prd.fldproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_unit unt ON bno.fldbcodeproductid = unt.fldunitproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_balance bal ON bno.fldbcodeproductid = bal.fldid"
                        End Select
                        sqlstring &= "prd.fldproductname, unt.fldunitproductunit, bal.fldclbal fldclbal, unt.fldunitcost, unt.fldunitprice "
                        sqlstring &= "FROM " & drivingTable & " "
                        sqlstring &= joinClauses
                        ' Restricts the unit join to default units, so the unit, cost and price
                        ' shown belong to the default unit.
                        defaultFilterStr = "unt.fldunitdefault = 'Y'"
                    ' Same as the product query, except that the balance comes from the per-store
                    ' table joined on fldprodid. A product with balance rows in several stores
                    ' therefore appears once per such row.
                    Case "CodeListProductStore"
                        Dim dbaseAccessStr As String = talderexGV.talderexDatabaseName("prd", False, "")
                        Dim drivingTable As String = String.Empty
                        joinClauses = String.Empty

                        sqlstring = "SELECT "
                        Select Case idType
                            Case "PID"
                                drivingTable = dbaseAccessStr & ".prd_05_product prd"
                                sqlstring &= "prd.fldproductid, "
                                joinClauses = "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_unit unt ON prd.fldproductid = unt.fldunitproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_08_stores_balance bal ON prd.fldproductid = bal.fldprodid"
                            Case "UID"
                                drivingTable = dbaseAccessStr & ".prd_05_product_unit unt"
                                sqlstring &= "unt.fldunitcode as fldproductid, "
                                joinClauses = "LEFT JOIN " & dbaseAccessStr & ".prd_05_product prd ON unt.fldunitproductid = prd.fldproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_08_stores_balance bal ON unt.fldunitproductid = bal.fldprodid"
                            Case "PNO"
                                drivingTable = dbaseAccessStr & ".prd_05_product_partno pno"
                                sqlstring &= "pno.fldpartnoid as fldproductid, "
                                joinClauses = "LEFT JOIN " & dbaseAccessStr & ".prd_05_product prd ON pno.fldpartnoproductid = prd.fldproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_unit unt ON pno.fldpartnoproductid = unt.fldunitproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_08_stores_balance bal ON pno.fldpartnoproductid = bal.fldprodid"
                            Case "BNO"
                                drivingTable = dbaseAccessStr & ".prd_05_product_barcode bno"
                                sqlstring &= "bno.fldbarcode as fldproductid, "
                                joinClauses = "LEFT JOIN " & dbaseAccessStr & ".prd_05_product prd ON bno.fldbcodeproductid = prd.fldproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_05_product_unit unt ON bno.fldbcodeproductid = unt.fldunitproductid "
                                joinClauses &= "LEFT JOIN " & dbaseAccessStr & ".prd_08_stores_balance bal ON bno.fldbcodeproductid = bal.fldprodid"
                        End Select
                        sqlstring &= "prd.fldproductname, unt.fldunitproductunit, bal.fldclbal fldclbal, unt.fldunitcost, unt.fldunitprice "
                        sqlstring &= "FROM " & drivingTable & " "
                        sqlstring &= joinClauses
                        defaultFilterStr = "unt.fldunitdefault = 'Y'"
                    ' Selects the whole dFieldList (locate field, code, then the rest) and joins
                    ' the balance table on the code field.
                    Case "CodeListLocate"
                        defaultFilterStr = ""
                        Dim dbaseAccessStr As String = talderexGV.talderexDatabaseName("mst", False, "")
                        Dim drivingTable As String = dTableName & " mst"
                        joinClauses = "LEFT JOIN " & dTableName & "_balance bal ON mst." & dFieldList.Split(",")(1) & " = bal.fldid"
                        sqlstring = "SELECT " & dFieldList
                        sqlstring &= " FROM " & drivingTable & " "
                        sqlstring &= joinClauses

                End Select

                ' The query is assembled in order: SELECT, FROM and joins, then WHERE with the
                ' search condition, then the default filter (added with AND, or WHERE when there
                ' is no search condition), then ORDER BY. For example: "... WHERE (key like 'AB%'
                ' or name like '%AB%') AND unt.fldunitdefault = 'Y' ORDER BY name ASC".
                filterStr = sqlstring
                If lWheresearchTextStr.Length() > 0 Then filterStr = filterStr & " WHERE " & lWheresearchTextStr
                If defaultFilterStr.Length() > 0 Then
                    ' A non-zero length counts as True here, so AND is used whenever a WHERE was
                    ' already added.
                    If lWheresearchTextStr.Length Then
                        filterStr = filterStr & " AND " & defaultFilterStr
                    Else
                        filterStr = filterStr & " WHERE " & defaultFilterStr
                    End If
                End If

                filterStr = filterStr & " ORDER BY " & sortKey & " ASC"
                ' Replaces dTable with a new table; if the query throws, the error goes to
                ' talderexErrorHandler and dTable keeps its old value.
                dTable = talderexDbsTool.GetListTable(filterStr, 1, False)

            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Delivers the picked code to the requester and moves focus back to it. With
    ''' ToolStripComboBox1 at index 0 the list then closes and its rows are cleared. At any other
    ''' index the list stays open with focus on the grid for another pick. Both paths return
    ''' Nothing.
    ''' </summary>
    Private Function assignIdControl(ByVal masterid As String)
        Try
            If TypeOf idControl Is Control Then
                idControl.Text = masterid
                idControl.Focus()
            ElseIf TypeOf idControl Is DataGridViewCell Then

                ' For a cell, the value is written, then its grid is focused and the cell made
                ' current, so editing resumes at the same place.
                idControl.Value = masterid
                idControl.DataGridView.Focus()
                idControl.DataGridView.CurrentCell = idControl
            ElseIf TypeOf idControl Is DataGridViewTextBoxCell Then
                idControl.Text = masterid
                idControl.Focus()
            End If
            ' Clearing dTable also empties codeListGrid, which is bound to it.
            If ToolStripComboBox1.SelectedIndex = 0 Then
                Me.Visible = False
                If (Not (dTable Is Nothing)) Then dTable.Clear()
            Else
                codeListGrid.Focus()

            End If
            Return Nothing
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try
    End Function

    Private Sub searchText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles searchText.TextChanged
        Try

            ' Typing only moves the selection through talderexFindString; the query runs again
            ' only on Insert or a toggle.
            talderexGV.talderexFindString(codeListGrid, 1, searchText.Text)

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' A left double-click picks the same way Enter does. A right double-click sends the clicked
    ''' cell's text to mdiParentForm.externalCall.
    ''' </summary>
    Private Sub codeListGrid_CellMouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles codeListGrid.CellMouseDoubleClick
        Try
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Left
                    Dim masterid As String = String.Empty
                    If codeListGrid.Visible = True AndAlso codeListGrid.SelectedRows.Count > 0 Then
                        ' Double-click returns the code as Enter does (column 1 in Locate lists,
                        ' else column 0), or an empty string when nothing is selected.
                        masterid = codeListGrid.Rows(codeListGrid.SelectedRows(0).Index).Cells(If(listType = "CodeListLocate", 1, 0)).Value
                    End If
                    assignIdControl(masterid)
                Case Windows.Forms.MouseButtons.Right
                    ' Uses the clicked cell rather than the selected row, so the value of any
                    ' column can be passed.
                    renriZaVariables.mdiParentForm.externalCall(codeListGrid(e.ColumnIndex, e.RowIndex).Value.ToString)
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Closes without picking. It hides the list, returns focus to the requester (making a cell
    ''' current again) and clears dTable, leaving the requester's text untouched.
    ''' </summary>
    Private Sub btnExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Try
            Me.Visible = False
            If TypeOf idControl Is Control Then
                idControl.Focus()
            ElseIf TypeOf idControl Is DataGridViewCell Then
                idControl.DataGridView.Focus()
                idControl.DataGridView.CurrentCell = idControl
            ElseIf TypeOf idControl Is DataGridViewTextBoxCell Then

                idControl.Focus()
            End If
            If (Not (dTable Is Nothing)) Then dTable.Clear()

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Keys typed in the search box drive the grid, so the user can search, move and pick without
    ''' leaving the box.
    ''' </summary>
    Private Sub searchText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles searchText.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    ' Enter is handed to codeListGrid_KeyDown with the same arguments, so it picks
                    ' exactly as Enter in the grid does.
                    codeListGrid_KeyDown(sender, e)
                Case Keys.Insert
                    ' Insert re-runs the query synchronously with the current text, unlike the
                    ' first load on bw. If a row is selected, an Up key is queued and the grid
                    ' focused, so the key reaches the grid.
                    selectRecords(searchText.Text)
                    codeListGrid.DataSource = dTable
                    If codeListGrid.SelectedRows.Count > 0 Then
                        SendKeys.Send("{UP}")
                        codeListGrid.Focus()
                    End If

                Case Keys.Down
                    ' Up and Down first make the selected row's first cell current, then queue the
                    ' arrow key for the grid, so the selection moves one row from where it was.
                    If (codeListGrid.SelectedRows.Count > 0) Then
                        codeListGrid.CurrentCell = codeListGrid.Rows(codeListGrid.SelectedRows(0).Index).Cells(0)
                    Else
                        ' With no selected row the current cell starts from the first displayed
                        ' row; on an empty grid FirstDisplayedCell is Nothing and the exception
                        ' goes to talderexErrorHandler.
                        codeListGrid.CurrentCell = codeListGrid.Rows(codeListGrid.FirstDisplayedCell.RowIndex).Cells(0)
                    End If
                    SendKeys.Send("{DOWN}")
                    codeListGrid.Focus()

                Case Keys.Up
                    If (codeListGrid.SelectedRows.Count > 0) Then
                        codeListGrid.CurrentCell = codeListGrid.Rows(codeListGrid.SelectedRows(0).Index).Cells(0)
                    Else
                        codeListGrid.CurrentCell = codeListGrid.Rows(codeListGrid.FirstDisplayedCell.RowIndex).Cells(0)
                    End If
                    SendKeys.Send("{UP}")
                    codeListGrid.Focus()
                ' F2 and F7 mirror the same keys in codeListGrid_KeyDown.
                Case Keys.F2
                    ToolStripButtonToggle.PerformClick()
                Case Keys.F7
                    With tscbLocate
                        ' F7 cycles the locate choices and wraps round: with 3 items, index 2 goes
                        ' back to 0. Each change runs tscbLocate_SelectedIndexChanged, which
                        ' rebuilds the list.
                        If .SelectedIndex < .Items.Count() - 1 Then
                            .SelectedIndex = .SelectedIndex + 1
                        Else
                            .SelectedIndex = 0
                        End If
                    End With
                Case Keys.Escape
                    btnExit.PerformClick()
            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' A right click on a row of a store product list fills stockGrid with that product's stock,
    ''' pending quantity and balance per store, all in the default unit. stockGrid is shown over
    ''' codeListGrid until the pointer leaves a cell.
    ''' </summary>
    Private Sub codeListGrid_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles codeListGrid.CellMouseDown
        Try
            Select Case e.Button
                Case Windows.Forms.MouseButtons.Right
                    If codeListGrid.RowCount = 0 Then ' cannot return DG_ListRow(0) if empty datagridview!
                        Return
                    End If
                    Select Case listType
                        Case "CodeListProductStore"
                            ' The code is escaped the same way as the search text before it goes
                            ' into the SQL filters below.
                            Dim cod As String = codeListGrid.Rows(e.RowIndex).Cells(0).Value
                            Dim codKey As String = Replace(Replace(cod, "\", "\\"), "'", "''")
                            Dim unitTable As DataTable = talderexDbsTool.talderexReaderDataTable("*", "prd_05_product_unit", "fldunitproductid = '" & codKey & "'", "", "", "", 0, False, False)
                            Dim unitStr As String = String.Empty
                            Dim relation As Decimal = 0


                            ' Takes the default unit's name and relation factor, the target unit
                            ' for every quantity below. A product without a default unit makes
                            ' FirstOrDefault return Nothing, and the exception goes to
                            ' talderexErrorHandler.
                            unitStr = unitTable.Select("fldunitdefault = 'Y'").FirstOrDefault.Item("fldunitproductunit")
                            relation = unitTable.Select("fldunitdefault = 'Y'").FirstOrDefault.Item("fldunitrelation")

                            Dim pendingList As String = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "05", "", "PendingJournal", "", "")
                            ' Pending quantity per code, unit and store, computed as qin minus
                            ' qout, from the source found under "05" as PendingJournal.
                            Dim pendingDtable As DataTable = talderexDbsTool.talderexReaderDataTable("cod, store, unit, SUM(qin-qout) as qty", pendingList, "cod = '" & codKey & "'", "cod, unit, store", "", "", 0, False, False)

                            For Each pRow As DataRow In pendingDtable.Rows
                                pRow.BeginEdit()
                                ' Each pending quantity is converted to the default unit: qty
                                ' times its own unit's relation, divided by the default unit's
                                ' relation. For example, 2 in a unit with relation 12 and a
                                ' default relation of 6 gives 2 * 12 / 6 = 4.
                                pRow("qty") *= unitTable.Select("fldunitproductunit = '" & pRow.Item("unit") & "'").FirstOrDefault.Item("fldunitrelation")
                                pRow("qty") /= relation
                                pRow.EndEdit()
                            Next


                            ' Stock per store from prd_08_stores_balance, renamed to store and qty
                            ' so the lookups below use the same names as pendingDtable.
                            Dim stockTable As DataTable = talderexDbsTool.talderexReaderDataTable("fldstorid as store, fldclbal as qty", "prd_08_stores_balance", "fldprodid = '" & codKey & "'", "fldstorid", "", "", 0, False, False)
                            Dim totalStock, totalPending, totalBalance As Decimal
                            ' Mono binds the rows again when the grid's window is made, dropping values set before.
                            If Not stockGrid.IsHandleCreated Then stockGrid.Handle.ToInt64()

                            ' A store without a balance row makes FirstOrDefault return Nothing,
                            ' and the exception ends the loop. A store without pending rows gets
                            ' 0: Compute returns DBNull, which prints as an empty string, and Val
                            ' turns that into 0.
                            For Each gridRow As DataGridViewRow In stockGrid.Rows
                                gridRow.Cells("stockUnit").Value = unitStr
                                gridRow.Cells("storeStock").Value = Val(stockTable.Select("store = '" & gridRow.Cells("fldstoreid").Value & "'").FirstOrDefault.Item("qty")).ToString("F")
                                gridRow.Cells("storePending").Value = Val(pendingDtable.Compute("SUM(qty)", "store = '" & gridRow.Cells("fldstoreid").Value & "'").ToString).ToString("F")
                                ' Balance is stock plus pending, taken from the already formatted
                                ' cells; for example, stock "10.00" and pending "-4.00" give
                                ' "6.00".
                                gridRow.Cells("storeBal").Value = (Val(gridRow.Cells("storeStock").Value) + Val(gridRow.Cells("storePending").Value)).ToString("F")
                                gridRow.Cells("fldunitcost").Value = codeListGrid.Rows(e.RowIndex).Cells("fldunitcost").Value
                                gridRow.Cells("fldunitprice").Value = codeListGrid.Rows(e.RowIndex).Cells("fldunitprice").Value

                                ' Totals are summed from the formatted cell text, so they add up
                                ' the rounded figures shown.
                                totalStock += Val(gridRow.Cells("storeStock").Value)
                                totalPending += Val(gridRow.Cells("storePending").Value)
                                totalBalance += Val(gridRow.Cells("storeBal").Value)
                            Next

                            With stockGrid
                                ' The store columns' headers show the product's code and name, and
                                ' the three quantity headers show their column totals on a second
                                ' line.
                                .Columns("fldstoreid").HeaderText = codeListGrid.Rows(e.RowIndex).Cells("fldproductid").Value
                                .Columns("fldstorename").HeaderText = codeListGrid.Rows(e.RowIndex).Cells("fldproductname").Value
                                .Columns("storeStock").HeaderText = "Stock" & vbNewLine & Val(totalStock).ToString("F")
                                .Columns("storePending").HeaderText = "Pending" & vbNewLine & Val(totalPending).ToString("F")
                                .Columns("storeBal").HeaderText = "Balance" & vbNewLine & Val(totalBalance).ToString("F")

                                ' The popup takes the same bounds as codeListGrid, covering it.
                                .Location = New Point(0, 50)
                                .Size = New Point(Me.Width, Me.Height - 80)
                                .Visible = True
                            End With
                    End Select

            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Hides the store popup as soon as the pointer leaves any grid cell, so it stays up only while
    ''' the pointer remains on the clicked cell.
    ''' </summary>
    Private Sub codeListGrid_CellMouseLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles codeListGrid.CellMouseLeave
        Try
            stockGrid.Visible = False
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Public so that searchText_KeyDown can forward to it. Enter either raises
    ''' listMasterkeyPressed (mode index 1) or picks the selected row's code. If the grid is hidden
    ''' or has no selected row, an empty string goes to assignIdControl, which writes it to the
    ''' requester.
    ''' </summary>
    Public Sub codeListGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles codeListGrid.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    If ToolStripComboBox1.SelectedIndex = 1 Then
                        RaiseEvent listMasterkeyPressed()
                    Else
                        Dim masterid As String = String.Empty
                        If codeListGrid.Visible = True AndAlso codeListGrid.SelectedRows.Count > 0 Then
                            Select Case listType
                                Case "CodeListLocate"
                                    ' Locate lists return the second field, the code that the
                                    ' balance table is joined on, because the first column holds
                                    ' the locate field.
                                    masterid = codeListGrid.Rows(codeListGrid.SelectedRows(0).Index).Cells(1).Value.ToString
                                Case Else
                                    masterid = codeListGrid.Rows(codeListGrid.SelectedRows(0).Index).Cells(0).Value.ToString
                            End Select
                        End If
                        assignIdControl(masterid)
                    End If
                Case Keys.Escape
                    btnExit.PerformClick()
                Case Keys.F2
                    ToolStripButtonToggle.PerformClick()
                Case Keys.F7
                    With tscbLocate
                        If .SelectedIndex < .Items.Count() - 1 Then
                            .SelectedIndex = .SelectedIndex + 1
                        Else
                            .SelectedIndex = 0
                        End If
                    End With

            End Select
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Any change of mode returns focus to the grid.
    ''' </summary>
    Private Sub ToolStripComboBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripComboBox1.SelectedIndexChanged
        Try
            codeListGrid.Focus()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Switches the list to a linked master table: the current table name after the database prefix
    ''' chooses linkedType, e.g. "db.mst_01_customer" gives "02". The new table name and field list
    ''' come from configuration, the query runs synchronously, and the grid is rebuilt with two
    ''' columns, Id and Description.
    ''' </summary>
    Private Sub ToolStripButtonToggle_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripButtonToggle.Click
        Try
            Dim linkedType As String = String.Empty
            Select Case dTableName.Split(".")(1).ToLower
                Case "mst_01_customer"
                    linkedType = "02"
                Case "mst_02_supplier"
                    linkedType = "03"
                Case "mst_03_employees"
                    linkedType = "04"
                Case "mst_04_accounts"
                    linkedType = "06"
                Case "mst_06_group"
                    linkedType = "01"

            End Select
            ' The fixed condition belonged to the previous table, so it is dropped.
            whereStr = ""
            dTableName = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", linkedType, "", "TableMaster", "", "")
            ' Substring(4, 2) takes the two characters after a four-character prefix, such as "02"
            ' from "mst_02_supplier", and looks up the field list for that table.
            dFieldList = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", dTableName.Substring(4, 2), dTableName, "", "", "")
            ' Puts the database name chosen from the text before the first "_" (such as "mst") in
            ' front, restoring the "database.table" form that the other handlers split on ".".
            dTableName = talderexGV.talderexDatabaseName(dTableName.Split("_")(0), False, "") & "." & dTableName
            selectRecords(searchText.Text)
            ' dTable is bound first, then the columns are rebuilt; the Id and Description columns
            ' use the first two fields of the new list.
            codeListGrid.DataSource = dTable
            With codeListGrid
                .Columns.Clear()
                .Columns.Add(talderexGV.talderexGridColumnStyle(1, "text", dFieldList.Split(",")(0), "Id", 150, False))
                .Columns.Add(talderexGV.talderexGridColumnStyle(2, "text", dFieldList.Split(",")(1), "Description", 350, False))
            End With
            ' The button caption becomes the description of the table now shown.
            ToolStripButtonToggle.Text = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", linkedType, "", "Description", "", "")
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Cancellation is checked only here, before selectRecords starts;
    ''' once the query has begun, cancelling does not stop it. The result is left in dTable rather
    ''' than in e.Result.
    ''' </summary>
    Private Sub bw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles bw.DoWork
        Try
            ' Both flags are set inside the first run, so lblLoading_Click can request
            ' cancellation only after a load has been started at least once.
            bw.WorkerSupportsCancellation = True
            bw.WorkerReportsProgress = True

            If bw.CancellationPending Then
                e.Cancel = True
                Exit Sub
            Else
                selectRecords(e.Argument)
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Runs back on the UI thread, where the worker's dTable is bound to the grid. It also runs
    ''' after a cancelled or failed load, binding whatever dTable holds then.
    ''' </summary>
    Private Sub bw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw.RunWorkerCompleted
        Try
            codeListGrid.DataSource = dTable

            lblLoading.Visible = False

            searchText.Focus()
            ' Resets the shared "procWaitFlag" entry to "False" once a load has finished.
            renriZaVariables.galreniaDictionary("procWaitFlag") = "False"

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Clicking the loading label requests cancellation; bw_DoWork decides whether that request
    ''' still takes effect.
    ''' </summary>
    Private Sub lblLoading_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblLoading.Click
        Try
            If bw.WorkerSupportsCancellation Then bw.CancelAsync()

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


    Private Sub lstMasterCodeList_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Try
            ' Starts the drag from the grab point; MouseMove follows it until MouseUp.
            allowCoolMove = True
            myCoolPoint = New Point(e.X, e.Y)
            Me.Cursor = Cursors.SizeAll
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub lstMasterCodeList_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Try
            ' Moves the control by how far the pointer has moved from the grab point. Grabbed at
            ' (10, 5) with the pointer now at (15, 8), the control moves 5 right and 3 down.
            ' Because e is relative to the moved control, the offset does not build up.
            If allowCoolMove Then Me.Location = New Point(Me.Location.X + e.X - myCoolPoint.X, Me.Location.Y + e.Y - myCoolPoint.Y)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub lstMasterCodeList_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Try
            ' Ends the drag and restores the cursor set in MouseDown.
            allowCoolMove = False
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Choosing a locate item rebuilds the whole list. "None" gives a ledger list over the table's
    ''' description fields; any other item gives a locate list whose field list is the chosen field
    ''' followed by those fields. The control is hidden first, so initializeMCL takes its setup
    ''' branch instead of closing, and it is then shown again on mdiParentForm.
    ''' </summary>
    Private Sub tscbLocate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tscbLocate.SelectedIndexChanged
        Try
            Dim chkPoint As Boolean
            If tscbLocate.Visible Then
                Me.Visible = False
                If (Not (dTable Is Nothing)) Then dTable.Clear()
                Dim getListType As String = String.Empty
                Dim getFieldList As String = String.Empty

                ' Items are compared in lower case, so "NONE" or "none" also selects the ledger
                ' list.
                If tscbLocate.SelectedItem.ToLower = "None".ToLower Then
                    getListType = "CodeListLedger"
                    getFieldList = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", dTableName.Split(".")(1).Substring(4, 2), dTableName.Split(".")(1), "", "", "")
                Else
                    getListType = "CodeListLocate"
                    ' Locate lists use the table's entries from dlistDBupdate. The chosen item
                    ' picks one entry by field name (fldtel, fldmobile or fldremark), and only the
                    ' first item of its comma list is kept.
                    Dim locateList As List(Of talderexRAFiles) = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", dTableName.Split(".")(1).Substring(4, 2), dTableName.Split(".")(1), "", "", "")

                    Select Case tscbLocate.SelectedItem.ToLower
                        Case "Telephone".ToLower
                            getFieldList = talderexGV.talderexListObject(locateList, "=", "Value", dTableName.Split(".")(1).Substring(4, 2), "", "", "", "fldtel").ToString.Split(",")(0)
                        Case "Mobile".ToLower
                            getFieldList = talderexGV.talderexListObject(locateList, "=", "Value", dTableName.Split(".")(1).Substring(4, 2), "", "", "", "fldmobile").ToString.Split(",")(0)
                        Case "Alias".ToLower
                            getFieldList = talderexGV.talderexListObject(locateList, "=", "Value", dTableName.Split(".")(1).Substring(4, 2), "", "", "", "fldremark").ToString.Split(",")(0)

                    End Select

                    ' Adding the description fields after the locate field gives the locate, code,
                    ' name order that selectRecords and codeListGrid_KeyDown rely on.
                    getFieldList &= "," & talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Description", dTableName.Split(".")(1).Substring(4, 2), dTableName.Split(".")(1), "", "", "")

                End If
                With Me
                    ' talderexControlCoordinates gets the new list type before the properties are
                    ' set and initializeMCL runs.
                    talderexGV.talderexControlCoordinates(Me, getListType)
                    .talderexDFieldList = getFieldList
                    .listTypeOf = getListType
                    chkPoint = .initializeMCL
                    ' Index 0, so the next pick closes the list.
                    .ToolStripComboBox1.SelectedIndex = 0
                    ' Reparented to the main form and brought to the front so it is drawn above
                    ' the other child controls.
                    .Parent = renriZaVariables.mdiParentForm
                    .BringToFront()
                    .Show()
                End With

            End If
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
