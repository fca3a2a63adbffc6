Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.IO
Imports renriZa.renriZaVariables
''' <summary>
''' Gathers the MySQL access used by the forms. It covers id lookups that can open the shared
''' code-list form, auto-numbering, scalar and table queries, script and stored-procedure execution,
''' paging over numbered result tables, and entry validation. Each database call opens its own
''' connection from talderexGV. The query and validation members pass exceptions to
''' talderexErrorHandler instead of throwing, so callers see failure only as Nothing, 0, an empty
''' string or an empty table.
''' </summary>
Public Class talderexDatabaseTools
    'Class level variable to store custom property value
    Private talderexGV As New renriZaVariables
    ''' <summary>
    ''' Backing field for addFlag.
    ''' </summary>
    Private mAddFlag As Boolean
    Private mdtable As DataTable

    ' =====================================================================
    ' Custom event handler for a property changed
    ' =====================================================================
    Public Event VariableChanged(ByVal mvalue As Boolean)
    '' Custom event handler for a Code List form
    Public Event CodeListShow(ByVal idControl As Object, ByVal ListTableName As Object, ByVal whereStr As String, ByVal toggle As Boolean)

    ''' <summary>
    ''' Every assignment raises VariableChanged, including one that repeats the current value, so
    ''' listeners must tolerate duplicate notifications.
    ''' </summary>
    Public Property addFlag() As Boolean
        Get
            'Return the value of variable to property when the property value is retrieved
            Return mAddFlag
        End Get
        Set(ByVal value As Boolean)
            'Store the value of the property in the variable when the property is set
            mAddFlag = value
            RaiseEvent VariableChanged(mAddFlag)
        End Set
    End Property

    '' Overload the readonly property of detailsList
    Default ReadOnly Property masterDetails(ByVal idcontrol As Object, ByVal showList As Boolean, ByVal tblType As String, Optional ByVal whereStr As String = "", Optional ByVal returnRecord As Boolean = False, Optional ByVal listType As String = "CodeList", Optional ByVal multiRow As Boolean = False, Optional ByVal idType As String = "MID") As Object
        Get
            ' Looks up an id against the master table for tblType. It returns a single column
            ' value when returnRecord is False, a DataTable of the matching record(s) when it is
            ' True, or Nothing when nothing is found. The id comes from a control's Text, a grid
            ' cell's Value or a plain string. When nothing is found and showList is True, the
            ' shared code-list form on mdiParentForm is filled in and shown.
            Dim objectValue As Object = Nothing
            Dim dtlist As List(Of talderexRAFiles)
            Dim returnTable As String
            Try
                ' The flag is set to "True" further down when the code-list form is opened. While
                ' it stays "True", every lookup returns Nothing, including the validation calls in
                ' talderexEntryValidate. Nothing in this class sets it back.
                If galreniaDictionary("procWaitFlag") = "True" Then Return Nothing
                Dim idValue As String = String.Empty
                Dim fldValue As String = String.Empty
                Dim loListType As Boolean = True
                Dim tableValue As String = String.Empty
                Dim dbsName As String = String.Empty
                Dim dbaName As String = Nothing
                Dim drows As DataRow = Nothing
                '' the idControl could be a text, textbox, datagridviewcell or datagridviewtextboxcell control
                If TypeOf (idcontrol) Is Control Then
                    ' Tag is cleared first, so a lookup that fails or throws leaves Tag as Nothing
                    ' rather than the previous record.
                    idcontrol.tag = Nothing
                    idValue = idcontrol.text
                ElseIf TypeOf (idcontrol) Is DataGridViewCell Then
                    idcontrol.tag = Nothing
                    ' A DBNull cell value leaves idValue empty, so the search runs on an empty id.
                    If Not IsDBNull(idcontrol.value) Then idValue = idcontrol.value
                ElseIf TypeOf (idcontrol) Is String Then
                    idValue = idcontrol
                End If
                'get information plus record
                tableValue = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", tblType, "", "TableMaster", "", "")
                ' dtlist is the field-mapping list for the same type and table. The customer
                ' branch and the locate branch read their fldid, fldname, fldtel, fldmobile and
                ' fldremark column names from it.
                dtlist = talderexGV.talderexListObject(dlistDBupdate, "=", "List", tblType, tableValue, "", "", "")
                ' For ledger types, the two characters after "Ledger" become trnType. "Ledger01"
                ' gives "01"; it has 8 characters, the minimum the Length > 7 test admits. Any
                ' other tblType is used unchanged.
                Dim trnType As String = tblType
                If tblType.Length > 7 Then
                    If tblType.Substring(0, 6).ToLower = "Ledger".ToLower Then
                        trnType = tblType.Substring(6, 2)
                    End If
                End If
                ' A table found directly for tblType sets loListType to False, and each fallback
                ' below sets it True. Its value later enables or disables the list form's toggle
                ' button.
                If tableValue.Length > 0 Then
                    loListType = False
                End If
                ' will search from ledger information file if its ledger transaction and code is not empty for unknown parameter reason - 
                If tableValue.Length = 0 Then
                    If tblType.Length > 7 Then
                        If tblType.Substring(0, 6).ToLower = "Ledger".ToLower Then
                            If idValue.Length > 1 Then
                                ' Example: a ledger tblType with no table of its own and the
                                ' idValue "02-00017" takes the table and field list of type "02".
                                Select Case idValue.Substring(0, 2).ToLower
                                    Case "01", "02", "03", "04"
                                        tableValue = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", idValue.Substring(0, 2), "", "TableMaster", "", "")
                                        dtlist = talderexGV.talderexListObject(dlistDBupdate, "=", "List", idValue.Substring(0, 2), tableValue, "", "", "")
                                        loListType = True
                                End Select
                            End If
                        End If
                    End If
                End If
                If tableValue.Length = 0 Then
                    If tblType.Length > 7 Then
                        If tblType.Substring(0, 6).ToLower = "Ledger".ToLower Then
                            ''Try suffix to get table to check
                            tableValue = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", tblType.Substring(6, 2), "", "TableMaster", "", "")
                            ' Here the table comes from the suffix, but the field list is fetched
                            ' with trnType, which holds the same two characters.
                            dtlist = talderexGV.talderexListObject(dlistDBupdate, "=", "List", trnType, tableValue, "", "", "")
                            loListType = True
                        End If
                    End If
                End If
                ' Type "01" is the last resort. If even it gives no table, tableValue stays empty,
                ' and the Substring(4, 2) calls below throw for the usual list types. The lookup
                ' then ends through the error handler with Nothing.
                If tableValue.Length = 0 Then
                    ''set default value
                    tableValue = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "01", "", "TableMaster", "", "")
                    dtlist = talderexGV.talderexListObject(dlistDBupdate, "=", "List", "01", tableValue, "", "", "")
                    loListType = True
                End If
                ' The database is chosen from the table name's prefix before the first underscore:
                ' "prd_05_product" gives "prd".
                dbsName = talderexGV.talderexDatabaseName(tableValue.ToLower.Split("_")(0), False, "")
                Dim whereValue As String = String.Empty
                fldValue = String.Empty
                '' get the table type parameter
                Dim prefixType As String = tblType
                ' By default the search uses the raw id. The expansion below may replace it with a
                ' full prefixed id.
                whereValue = idValue
                '' check if the control is for listing control
                If showList Then
                    Dim prefixFlag As Boolean = False
                    ' Only MID and PID ids are expanded; UID, BNO and PNO ids are searched exactly
                    ' as typed.
                    Select Case idType
                        Case "MID", "PID"
                            '' get the prefix for Ledger Transaction
                            If tblType.Length > 7 Then
                                If tblType.Substring(0, 6).ToLower = "Ledger".ToLower Then
                                    ' For ledger types the bare codes "01" to "04" are left alone.
                                    ' Any other id without a hyphen switches the prefix to the
                                    ' part of tblType after "Ledger", so "Ledger01" gives "01".
                                    Select Case idValue.ToLower
                                        Case "01", "02", "03", "04"
                                        Case Else
                                            ' if the mcl is called with mid no then the prefix is found, 
                                            ' the first part is the prefix
                                            If idValue.Split("-").Count = 1 Then
                                                prefixType = prefixType.Substring(6)
                                                prefixFlag = True
                                            End If
                                    End Select
                                End If
                            Else
                                ' For other types, any id without a hyphen is a candidate for
                                ' expansion, with tblType itself as the prefix.
                                If idValue.Split("-").Count = 1 Then prefixFlag = True
                            End If
                            If prefixFlag = True Then
                                '' '' check if its a clientID type
                                If idValue.Split(".").Count > 1 Then
                                    Dim idString As String = talderexGV.talderexListObject(dlistClient, "=", "Value", prefixType, "", "", "", "idString")
                                    If idValue.Split(".")(0).Length > 0 Then
                                        fldValue = prefixType & idValue.Split(".")(0) & "-"
                                    Else
                                        fldValue = prefixType & talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "defaultTerminal", "", "", "") & "-"
                                    End If
                                    ' Val reads the leading number of the part after the first
                                    ' dot, so "3.45x" also yields 45. Text after a second dot is
                                    ' ignored.
                                    whereValue = Val(idValue.Split(".")(1)).ToString(idString)
                                    whereValue = fldValue & whereValue
                                    ' fldValue now holds the full id. Because it is non-empty, the
                                    ' code later writes this id back into the control when a
                                    ' record is found.
                                    fldValue = whereValue
                                End If
                            End If
                        Case Else ' UID, BNO, PNO 
                    End Select
                End If

                ' In the lists built below, the first comma-separated entry of fieldStr is the key
                ' column used in the WHERE clause. Text after ";" adds further description fields.
                Dim fieldStr As String = String.Empty
                Select Case listType
                    Case "CodeListProduct"
                        '' get the fields to display
                        Select Case idType
                            Case "MID", "PID"
                                ' tableValue.Substring(4, 2) is the two-digit number inside the
                                ' table name, used as the list key; for example, "prd_05_product"
                                ' gives "05".
                                fieldStr = talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), tableValue, "", "", "")
                                fieldStr &= ";" & talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), "prd_05_product_unit", "", "", "")
                            Case "UID"
                                ' For unit-code, part-number and barcode ids, the key column is
                                ' fixed here, so the WHERE clause matches on that column instead
                                ' of the product id.
                                fieldStr = "fldunitcode,fldproductname,"
                                fieldStr &= ";" & talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), tableValue, "", "", "")
                                fieldStr &= ";" & talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), "prd_05_product_unit", "", "", "")
                            Case "PNO"
                                fieldStr = "fldpartnoid,fldproductname,"
                                fieldStr &= ";" & talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), tableValue, "", "", "")
                                fieldStr &= ";" & talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), "prd_05_product_unit", "", "", "")
                            Case "BNO"
                                fieldStr = "fldbarcode,fldproductname,"
                                fieldStr &= ";" & talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), tableValue, "", "", "")
                                fieldStr &= ";" & talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), "prd_05_product_unit", "", "", "")
                        End Select
                    Case Else
                        fieldStr = talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), tableValue, "", "", "")
                End Select
                ' From here on, returnTable holds the escaped id. MySqlHelper.EscapeString escapes
                ' quotes and other special characters, because each query below places the id
                ' inside single quotes.
                returnTable = If(whereValue Is Nothing, whereValue, MySqlHelper.EscapeString(whereValue))
                ' Example: whereStr "fldaccounttype = 'C'", key column "fldproductid" and id "P1"
                ' give "fldaccounttype = 'C' and fldproductid = 'P1'".
                If whereStr.Length > 0 Then
                    whereValue = whereStr & " and " & fieldStr.Split(",")(0) & " = '" & returnTable & "'"
                Else
                    whereValue = fieldStr.Split(",")(0) & " = '" & returnTable & "'"
                End If
                Dim objScalarTable As New DataTable
                Dim queryString As String = String.Empty
                ' spjoin is the table list for the scalar path, and spgrp is the ORDER BY for the
                ' record path. Both stay empty unless a product branch sets them.
                Dim spjoin As String = String.Empty
                Dim spgrp As String = String.Empty

                '  '' check if the table is the master file 
                Select Case tblType
                    Case "05"
                        Select Case listType
                            Case "CodeList"
                                ' A plain CodeList needs no joined query: the scalar path reads
                                ' fldproductname from the master table with whereValue.
                                spjoin = tableValue
                            Case "CodeListProduct"
                                Select Case idType
                                    Case "MID", "PID"
                                        Dim detailsDbaName As String = talderexGV.talderexDatabaseName("prd", False, "")
                                        spjoin = tableValue
                                        Dim defaultFilter As String = String.Empty
                                        ' Without multiRow, only the unit flagged as default
                                        ' (fldunitdefault 'Y') is returned, giving one row per
                                        ' product. With multiRow, every unit row comes back.
                                        If multiRow = False Then
                                            defaultFilter = " AND uTbl.fldunitdefault = 'Y'"
                                        End If

                                        ' The chain of right outer joins keeps every product row.
                                        ' However, the WHERE test on uTbl.fldunitproductid drops
                                        ' rows with no unit, so only products that have a matching
                                        ' unit row are found.
                                        queryString = "SELECT " & _
                                            "uTbl.fldunitproductid as fldproductid, " & _
                                            "pTbl.fldproductname, " & _
                                            "pTbl.fldproductid as fldrefid, " & _
                                            "balTbl.fldclbal, " & _
                                            "uTbl.fldunitproductunit, " & _
                                            "uTbl.fldunitcost, " & _
                                            "uTbl.fldunitprice, " & _
                                            "fTbl.fldftrpacking, " & _
                                            "fTbl.fldftrinputvat, " & _
                                            "fTbl.fldftroutputvat " & _
                                            "FROM " & _
                                            detailsDbaName & ".prd_05_product_unit uTbl RIGHT OUTER JOIN " & _
                                            detailsDbaName & ".prd_05_product_feature fTbl ON uTbl.fldunitproductid = fTbl.fldftrproductid RIGHT OUTER JOIN " & _
                                            detailsDbaName & ".prd_05_product_balance balTbl ON uTbl.fldunitproductid = balTbl.fldid RIGHT OUTER JOIN " & _
                                            detailsDbaName & ".prd_05_product pTbl ON uTbl.fldunitproductid = pTbl.fldproductid " & _
                                            "WHERE uTbl.fldunitproductid = '" & returnTable & "'" & defaultFilter
                                        ' The ORDER BY on fldunitdsno is appended only when a
                                        ' record table is requested.
                                        spgrp = " ORDER BY uTbl.fldunitdsno"
                                    Case "UID"
                                        Dim detailsDbaName As String = talderexGV.talderexDatabaseName("prd", False, "")
                                        ' For the scalar path, the unit table is added to spjoin
                                        ' and the join condition to whereValue.
                                        ' talderexScalarDataValue then reads fldproductname from
                                        ' the product row joined to the matching unit code.
                                        spjoin = tableValue & ",prd_05_product_unit"
                                        whereValue = whereValue & " AND fldunitproductid = fldproductid"
                                        ' These are inner comma joins, so a unit code is found
                                        ' only if its product also has feature and balance rows.
                                        queryString = "SELECT uTbl.fldunitproductid as fldproductid, " & _
                                                    "pTbl.fldproductname, " & _
                                                    "balTbl.fldclbal, " & _
                                                    "uTbl.fldunitcode as fldrefid, " & _
                                                    "uTbl.fldunitproductunit, " & _
                                                    "uTbl.fldunitcost, " & _
                                                    "uTbl.fldunitprice, " & _
                                                    "fTbl.fldftrpacking, " & _
                                                    "fTbl.fldftrinputvat, " & _
                                                    "fTbl.fldftroutputvat " & _
                                                    "FROM " & _
                                                    detailsDbaName & ".prd_05_product pTbl, " & _
                                                    detailsDbaName & ".prd_05_product_feature fTbl, " & _
                                                    detailsDbaName & ".prd_05_product_balance balTbl, " & _
                                                    detailsDbaName & ".prd_05_product_unit uTbl " & _
                                                    "WHERE uTbl.fldunitproductid = pTbl.fldproductid AND " & _
                                                    "uTbl.fldunitproductid = fTbl.fldftrproductid AND " & _
                                                    "uTbl.fldunitproductid = balTbl.fldid AND " & _
                                                    "uTbl.fldunitcode = '" & returnTable & "'"
                                        spgrp = " ORDER BY uTbl.fldunitdsno"
                                    Case "PNO"
                                        Dim detailsDbaName As String = talderexGV.talderexDatabaseName("prd", False, "")
                                        ' Part numbers follow the same pattern. The part-number
                                        ' table is joined for the scalar path, and
                                        ' rTbl.fldpartnoid is returned as fldrefid in the record
                                        ' query.
                                        spjoin = tableValue & ",prd_05_product_partno"
                                        whereValue = whereValue & " AND fldpartnoproductid = fldproductid"
                                        queryString = "SELECT uTbl.fldunitproductid as fldproductid, " & _
                                                    "uTbl.fldunitproductunit, " & _
                                                    "uTbl.fldunitcost, " & _
                                                    "uTbl.fldunitprice, " & _
                                                    "pTbl.fldproductname, " & _
                                                    "balTbl.fldclbal, " & _
                                                    "fTbl.fldftrpacking, " & _
                                                    "fTbl.fldftrinputvat, " & _
                                                    "fTbl.fldftroutputvat, " & _
                                                    "rTbl.fldpartnoid as fldrefid " & _
                                                    "FROM " & _
                                                    detailsDbaName & ".prd_05_product_unit uTbl, " & _
                                                      detailsDbaName & ".prd_05_product pTbl, " & _
                                                      detailsDbaName & ".prd_05_product_feature fTbl, " & _
                                                      detailsDbaName & ".prd_05_product_balance balTbl, " & _
                                                      detailsDbaName & ".prd_05_product_partno rTbl " & _
                                                      "WHERE uTbl.fldunitproductid = pTbl.fldproductid AND " & _
                                                      "uTbl.fldunitproductid = fTbl.fldftrproductid AND " & _
                                                      "uTbl.fldunitproductid = balTbl.fldid AND " & _
                                                      "uTbl.fldunitproductid = rTbl.fldpartnoproductid AND " & _
                                                      "rTbl.fldpartnoid = '" & returnTable & "'"
                                    Case "BNO"
                                        Dim detailsDbaName As String = talderexGV.talderexDatabaseName("prd", False, "")
                                        ' For barcodes, the unit is matched on both the product id
                                        ' and fldbcodeunit, so the record carries the cost and
                                        ' price of the barcode's own unit.
                                        spjoin = tableValue & ",prd_05_product_barcode"
                                        whereValue = whereValue & " AND fldbcodeproductid = fldproductid"
                                        queryString = "SELECT bTbl.fldbcodeproductid as fldproductid, " & _
                                        "bTbl.fldbarcode as fldrefid, " & _
                                        "uTbl.fldunitproductunit, " & _
                                        "uTbl.fldunitcost, " & _
                                        "uTbl.fldunitprice, " & _
                                        "pTbl.fldproductname, " & _
                                        "balTbl.fldclbal, " & _
                                        "fTbl.fldftrpacking, " & _
                                        "fTbl.fldftrinputvat, " & _
                                        "fTbl.fldftroutputvat FROM " & _
                                        detailsDbaName & ".prd_05_product_barcode bTbl, " & _
                                        detailsDbaName & ".prd_05_product_unit uTbl, " & _
                                        detailsDbaName & ".prd_05_product pTbl, " & _
                                        detailsDbaName & ".prd_05_product_feature fTbl, " & _
                                        detailsDbaName & ".prd_05_product_balance balTbl " & _
                                        "WHERE bTbl.fldbcodeproductid = pTbl.fldproductid AND " & _
                                        "bTbl.fldbcodeproductid = fTbl.fldftrproductid AND " & _
                                        "bTbl.fldbcodeproductid = balTbl.fldid AND " & _
                                        "bTbl.fldbcodeproductid = uTbl.fldunitproductid AND " & _
                                        "bTbl.fldbcodeunit = uTbl.fldunitproductunit AND " & _
                                        "bTbl.fldbarcode = '" & returnTable & "'"
                                End Select
                            ' The store variants read balances from prd_08_stores_balance and
                            ' splice whereStr into the join to that table. whereStr must therefore
                            ' be a complete, non-empty condition for the SQL to be well formed.
                            Case "CodeListProductStore"
                                Select Case idType
                                    Case "MID", "PID"
                                        Dim detailsDbaName As String = talderexGV.talderexDatabaseName("prd", False, "")
                                        spjoin = tableValue & ", prd_08_stores_balance"
                                        Dim defaultFilter As String = String.Empty
                                        If multiRow = False Then
                                            defaultFilter = " AND uTbl.fldunitdefault = 'Y'"
                                        End If
                                        queryString = "SELECT " & _
                                            "uTbl.fldunitproductid as fldproductid, " & _
                                            "pTbl.fldproductname, " & _
                                            "pTbl.fldproductid as fldrefid, " & _
                                            "balTbl.fldclbal, " & _
                                            "uTbl.fldunitproductunit, " & _
                                            "uTbl.fldunitcost, " & _
                                            "uTbl.fldunitprice, " & _
                                            "fTbl.fldftrpacking, " & _
                                            "fTbl.fldftrinputvat, " & _
                                            "fTbl.fldftroutputvat " & _
                                            "FROM " & _
                                            detailsDbaName & ".prd_05_product_unit uTbl RIGHT OUTER JOIN " & _
                                            detailsDbaName & ".prd_05_product_feature fTbl ON uTbl.fldunitproductid = fTbl.fldftrproductid RIGHT OUTER JOIN " & _
                                            detailsDbaName & ".prd_08_stores_balance balTbl ON uTbl.fldunitproductid = balTbl.fldprodid AND " & _
                                            whereStr & " RIGHT OUTER JOIN " & _
                                            detailsDbaName & ".prd_05_product pTbl ON uTbl.fldunitproductid = pTbl.fldproductid " & _
                                            "WHERE uTbl.fldunitproductid = '" & returnTable & "'" & defaultFilter
                                        spgrp = " ORDER BY uTbl.fldunitdsno"
                                    Case "PNO"
                                        Dim detailsDbaName As String = talderexGV.talderexDatabaseName("prd", False, "")
                                        spjoin = tableValue & ", prd_05_product_partno, prd_08_stores_balance"
                                        ' In the record query, whereStr sits between the balance
                                        ' join and the part-number join, joined on both sides with
                                        ' AND.
                                        whereValue = whereValue & " AND fldpartnoproductid = fldproductid"
                                        queryString = "SELECT uTbl.fldunitproductid as fldproductid, " & _
                                                    "uTbl.fldunitproductunit, " & _
                                                    "uTbl.fldunitcost, " & _
                                                    "uTbl.fldunitprice, " & _
                                                    "pTbl.fldproductname, " & _
                                                    "balTbl.fldclbal, " & _
                                                    "fTbl.fldftrpacking, " & _
                                                    "fTbl.fldftrinputvat, " & _
                                                    "fTbl.fldftroutputvat, " & _
                                                    "rTbl.fldpartnoid as fldrefid " & _
                                                    "FROM " & _
                                                    detailsDbaName & ".prd_05_product_unit uTbl, " & _
                                                    detailsDbaName & ".prd_05_product pTbl, " & _
                                                    detailsDbaName & ".prd_05_product_feature fTbl, " & _
                                                    detailsDbaName & ".prd_08_stores_balance balTbl, " & _
                                                    detailsDbaName & ".prd_05_product_partno rTbl " & _
                                                    "WHERE uTbl.fldunitproductid = pTbl.fldproductid AND " & _
                                                    "uTbl.fldunitproductid = fTbl.fldftrproductid AND " & _
                                                    "uTbl.fldunitproductid = balTbl.fldprodid AND " & _
                                                    whereStr & " AND uTbl.fldunitproductid = rTbl.fldpartnoproductid AND " & _
                                                    "rTbl.fldpartnoid = '" & returnTable & "'"
                                    Case "BNO"
                                        Dim detailsDbaName As String = talderexGV.talderexDatabaseName("prd", False, "")
                                        spjoin = tableValue & ", prd_05_product_barcode, prd_08_stores_balance"
                                        whereValue = whereValue & " AND fldbcodeproductid = fldproductid"
                                        queryString = "SELECT bTbl.fldbcodeproductid as fldproductid, " & _
                                        "bTbl.fldbarcode as fldrefid, " & _
                                        "uTbl.fldunitproductunit, " & _
                                        "uTbl.fldunitcost, " & _
                                        "uTbl.fldunitprice, " & _
                                        "pTbl.fldproductname, " & _
                                        "balTbl.fldclbal, " & _
                                        "fTbl.fldftrpacking, " & _
                                        "fTbl.fldftrinputvat, " & _
                                        "fTbl.fldftroutputvat FROM " & _
                                        detailsDbaName & ".prd_05_product_barcode bTbl, " & _
                                        detailsDbaName & ".prd_05_product_unit uTbl, " & _
                                        detailsDbaName & ".prd_05_product pTbl, " & _
                                        detailsDbaName & ".prd_05_product_feature fTbl, " & _
                                        detailsDbaName & ".prd_08_stores_balance balTbl " & _
                                        "WHERE bTbl.fldbcodeproductid = pTbl.fldproductid AND " & _
                                        "bTbl.fldbcodeproductid = fTbl.fldftrproductid AND " & _
                                        "bTbl.fldbcodeproductid = balTbl.fldprodid AND " & _
                                        whereStr & " AND bTbl.fldbcodeproductid = uTbl.fldunitproductid AND " & _
                                        "bTbl.fldbcodeunit = uTbl.fldunitproductunit AND " & _
                                        "bTbl.fldbarcode = '" & returnTable & "'"
                                    Case "UID"
                                        Dim detailsDbaName As String = talderexGV.talderexDatabaseName("prd", False, "")
                                        ' As in the other store variants, whereStr is placed
                                        ' inside the WHERE clause ahead of the unit-code test, so
                                        ' it must stand as a complete condition.
                                        spjoin = tableValue & ", prd_05_product_unit, prd_08_stores_balance"
                                        whereValue = whereValue & " AND fldunitproductid = fldproductid"
                                        queryString = "SELECT uTbl.fldunitproductid as fldproductid, " & _
                                                    "pTbl.fldproductname, " & _
                                                    "balTbl.fldclbal, " & _
                                                    "uTbl.fldunitcode as fldrefid, " & _
                                                    "uTbl.fldunitproductunit, " & _
                                                    "uTbl.fldunitcost, " & _
                                                    "uTbl.fldunitprice, " & _
                                                    "fTbl.fldftrpacking, " & _
                                                    "fTbl.fldftrinputvat, " & _
                                                    "fTbl.fldftroutputvat " & _
                                                    "FROM " & _
                                                    detailsDbaName & ".prd_05_product pTbl, " & _
                                                    detailsDbaName & ".prd_05_product_feature fTbl, " & _
                                                    detailsDbaName & ".prd_08_stores_balance balTbl, " & _
                                                    detailsDbaName & ".prd_05_product_unit uTbl " & _
                                                    "WHERE uTbl.fldunitproductid = pTbl.fldproductid AND " & _
                                                    "uTbl.fldunitproductid = fTbl.fldftrproductid AND " & _
                                                    "uTbl.fldunitproductid = balTbl.fldprodid AND " & _
                                                    whereStr & " AND uTbl.fldunitcode = '" & returnTable & "'"
                                        spgrp = " ORDER BY uTbl.fldunitdsno"
                                End Select
                        End Select
                        ' For record requests, the caller's whereStr is also ANDed to the end of
                        ' the query, after any use inside the joins. The ORDER BY comes last.
                        If returnRecord Then
                            If whereStr.Length > 0 Then
                                queryString &= " AND " & whereStr
                            End If
                            If spgrp.Length > 0 Then
                                queryString &= spgrp
                            End If
                            ''!-get datatable
                            objScalarTable = GetListTableJoin(queryString, 1)
                            If objScalarTable.Rows.Count > 0 Then
                                objectValue = objScalarTable
                            End If
                        Else
                            ' Without returnRecord, only the product name is read, from the first
                            ' matching row.
                            objectValue = talderexScalarDataValue("fldproductname", spjoin, whereValue, False)
                        End If
                    ' Customer lookups read the feature and balance tables from the "mst"
                    ' database, while the main table uses the database chosen from the table
                    ' prefix.
                    Case "01"
                        '' customer 
                        Dim detailsDbaName As String = String.Empty
                        Dim fieldStr1 As String = String.Empty
                        Dim fieldStr2 As String = String.Empty
                        Dim whereStr1 As String = String.Empty
                        detailsDbaName = talderexGV.talderexDatabaseName("mst", False, "")
                        fieldStr2 = "RIGHT OUTER JOIN " & detailsDbaName & ".mst_01_customer_feature fTbl ON mTbl.flddebtorid = fTbl.fldftrdebtorid "
                        fieldStr1 = "fTbl.fldftrsalesmanid, fTbl.fldftrcreditlimit, fTbl.fldvatregno "
                        fieldStr2 &= "RIGHT OUTER JOIN " & detailsDbaName & ".mst_01_customer_balance balTbl ON mTbl.flddebtorid = balTbl.fldid "
                        fieldStr1 &= ", balTbl.fldclbal "
                        ''''where string
                        Select Case idType.ToLower
                            Case "01", "MID".ToLower
                                whereStr1 = "mTbl." & talderexGV.talderexListObject(dtlist, "=", "Value", trnType, "", "", "", "fldid").ToString.Split(",")(0) & " = '" & returnTable & "'"
                        End Select

                        '' querystring
                        queryString = "SELECT "
                        ' The selected columns are the description fields, the ledger type and
                        ' group, then the feature and balance columns. fieldStr must therefore be
                        ' a valid column list.
                        queryString &= fieldStr & ", "
                        queryString &= "flddebtorledgertype, flddebtorgroup, "
                        queryString &= fieldStr1
                        queryString &= "FROM " & dbsName & "." & tableValue & " mTbl "
                        queryString &= fieldStr2
                        queryString &= "WHERE " & whereStr1
                        If returnRecord Then
                            ' GetListTable adds the listSno numbering column in front of the
                            ' customer columns.
                            objScalarTable = GetListTable(queryString, 1, False)
                            If objScalarTable.Rows.Count > 0 Then
                                objectValue = objScalarTable
                            End If
                        Else
                            ' The scalar path reads the column mapped to fldname for trnType from
                            ' the master table alone, using whereValue rather than the joined
                            ' query.
                            objectValue = talderexScalarDataValue(talderexGV.talderexListObject(dtlist, "=", "Value", trnType, "", "", "", "fldname").ToString.Split(",")(0), tableValue, whereValue, False)
                        End If
                    ' For other types, a record request selects all columns of the master table. A
                    ' scalar request reads the second entry of fieldStr, so that list needs at
                    ' least two comma-separated entries.
                    Case Else
                        If returnRecord Then
                            objScalarTable = talderexReaderDataTable("*", tableValue, whereValue, "", "", "", 0, False, False)
                            ' Rows(0).Table is the row's own table, so both branches return the
                            ' same DataTable. The difference is that without multiRow an empty
                            ' result stays Nothing and can trigger the list.
                            If multiRow Then
                                objectValue = objScalarTable
                            Else
                                If objScalarTable.Rows.Count > 0 Then
                                    objectValue = objScalarTable.Rows(0).Table
                                End If
                            End If
                        Else
                            objectValue = talderexScalarDataValue(fieldStr.Split(",")(1), tableValue, whereValue, False)
                        End If
                End Select
                ' From here on, returnTable is reused for the locate key shown in the list form.
                ' It stays "None" unless a CodeListLedger lookup finds a CodeListSearchKey
                ' setting.
                returnTable = "None"
                Select Case listType
                    Case "CodeListLedger"
                        ' A search key other than "None" turns the list into CodeListLocate.
                        ' fieldStr is rebuilt as the telephone, mobile or remark column, then the
                        ' description fields, then fldclbal. This runs after the query, so it
                        ' changes only what the list form displays.
                        returnTable = talderexGV.talderexListObject(mlistCustom, "=", "Value", tableValue.Substring(4, 2), "CodeListSearchKey", "", "", "")
                        If Not returnTable.ToLower = "None".ToLower Then
                            listType = "CodeListLocate"
                            ' dtlist may be empty when no mapping was found for the earlier type,
                            ' so it is fetched again by the table's own number.
                            If dtlist.Count = 0 Then _
                               dtlist = talderexGV.talderexListObject(dlistDBupdate, "=", "List", tableValue.Substring(4, 2), tableValue, "", "", "")
                            Select Case returnTable.ToLower
                                Case "Telephone".ToLower
                                    fieldStr = talderexGV.talderexListObject(dtlist, "=", "Value", tableValue.Substring(4, 2), "", "", "", "fldtel").ToString.Split(",")(0)
                                Case "Mobile".ToLower
                                    fieldStr = talderexGV.talderexListObject(dtlist, "=", "Value", tableValue.Substring(4, 2), "", "", "", "fldmobile").ToString.Split(",")(0)
                                Case "Alias".ToLower
                                    fieldStr = talderexGV.talderexListObject(dtlist, "=", "Value", tableValue.Substring(4, 2), "", "", "", "fldremark").ToString.Split(",")(0)
                            End Select
                            fieldStr &= "," & talderexGV.talderexListObject(mlistDBupdate, "=", "Description", tableValue.Substring(4, 2), tableValue, "", "", "")
                            fieldStr &= ",fldclbal"
                        End If
                End Select
                '' put the full id back into the control when a record was found by a counter.number id
                If idValue.Split("-").Count = 1 AndAlso fldValue.Length > 0 Then
                    If objectValue IsNot Nothing Then
                        If TypeOf (idcontrol) Is Control Then
                            idcontrol.text = fldValue
                        ElseIf TypeOf (idcontrol) Is DataGridViewCell Then
                            idcontrol.value = fldValue
                        ElseIf TypeOf (idcontrol) Is String Then
                            idcontrol = fldValue
                        End If
                    End If
                End If
                '' check if there is information to return. 
                If objectValue Is Nothing Then
                    If showList Then
                        If galreniaDictionary("procWaitFlag") = "True" Then
                            Return Nothing
                        Else
                            galreniaDictionary("procWaitFlag") = "True"
                            ' The shared list control is positioned for listType and receives the
                            ' id control, the database-qualified table name, the caller's filter,
                            ' the typed text as search text and the field list. initializeMCL is
                            ' read before the control is parented to mdiParentForm and shown.
                            With mdiParentForm.lstMasterCodeList1
                                talderexGV.talderexControlCoordinates(mdiParentForm.lstMasterCodeList1, listType)
                                .talderexIdControlName = idcontrol
                                .talderexDataTableName = dbsName & "." & tableValue
                                .talderexWhereString = whereStr
                                .searchText.Text = idValue
                                ' The toggle button is enabled only when the table came from a
                                ' fallback rather than directly from tblType.
                                .ToolStripButtonToggle.Enabled = loListType
                                .talderexReturnRecord = returnRecord
                                .talderexDFieldList = fieldStr
                                .ipnidType = idType
                                .listTypeOf = listType
                                .tscbLocate.SelectedItem = returnTable
                                Dim rtable As Boolean = .initializeMCL
                                .ToolStripComboBox1.SelectedIndex = 0
                                .Parent = mdiParentForm
                                .BringToFront()
                                .Show()
                            End With
                        End If
                    End If
                End If

                ' The result (a value, a DataTable or Nothing) is stored in the control's or
                ' cell's Tag. A plain string id has no Tag to keep it in.
                If TypeOf (idcontrol) Is Control Then
                    idcontrol.tag = objectValue
                ElseIf TypeOf (idcontrol) Is DataGridViewCell Then
                    idcontrol.tag = objectValue
                ElseIf TypeOf (idcontrol) Is DataGridViewTextBoxCell Then
                    idcontrol.tag = objectValue
                ElseIf TypeOf (idcontrol) Is String Then
                Else
                End If
                Return objectValue

            Catch ex As Exception
                talderexErrorHandler(ex)
                Return objectValue
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Produces the next transaction number ("New") or the current one ("Last") for trnType within
    ''' the counter in galreniaDictionary("counterNo"). It takes the highest number part already
    ''' stored in fldName and formats it with the type's id format. Any other lastORnew value
    ''' returns an empty string.
    ''' </summary>
    ReadOnly Property talderexAutoNumber(ByVal trnType As String, ByVal fldName As String, ByVal fldCounter As String, Optional ByVal lastORnew As String = "New") As String
        Get
            'Declare variables
            Dim autoIdValue As Long = 0
            Dim idFormat As String = talderexGV.talderexIdFormat(trnType)

            ' InStr is 1-based, so indexOf is the position just after the first hyphen of the
            ' format. With the hyphen as the fifth character, indexOf is 6 and SUBSTRING(field, 6)
            ' takes everything after it. A format without a hyphen gives 1, the whole value.
            Dim indexOf As Integer = InStr(1, idFormat, "-", CompareMethod.Text) + 1
            Dim tableName As String = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", trnType, "", "TableMaster", "", "")
            Dim dbsName As String = talderexGV.talderexDatabaseName(tableName.Split("_")(0), False, "")
            Dim autoNumber As String = String.Empty
            Try
                Dim queryStr As String = String.Empty
                ''!-get the data reader
                queryStr = queryStr & "SELECT MAX(SUBSTRING(" & fldName & ",'" & indexOf & "')) FROM "
                queryStr = queryStr & dbsName & "." & tableName
                queryStr = queryStr & " WHERE SUBSTRING(" & fldName & ", 3, 2) = @counterNo"
                ' For the mtno field, rows whose mpost is 'Closed' are left out of the maximum.
                If fldName = "mtno" Then ' check for MTNO type
                    queryStr = queryStr & " AND mpost <> 'Closed'"
                End If

                ' This connection serves only the MAX query; the seed lookup below opens its own
                ' through talderexScalarDataValue.
                Using conn As MySqlConnection = talderexGV.talderexDbsConnection(False)
                    conn.Open()
                    Dim iCmnd As New MySqlCommand(queryStr, conn)
                    iCmnd.Parameters.AddWithValue("@counterNo", galreniaDictionary("counterNo"))
                    Dim valueObt = iCmnd.ExecuteScalar
                    ' MAX over no matching rows yields NULL, which arrives as DBNull and leaves
                    ' autoIdValue at 0.
                    If Not IsDBNull(valueObt) Then
                        autoIdValue = CLng(valueObt)
                    End If
                    iCmnd.Dispose()
                    conn.Close()
                End Using
                Select Case lastORnew.ToLower
                    Case "New".ToLower
                        ' With no stored number yet, the value after the hyphen in fldvalue is
                        ' read from the row for this type and counter in the table named by the
                        ' TableAutoNumber entry. That value is treated as the last number used,
                        ' since 1 is added next.
                        If autoIdValue = 0 Then
                            autoIdValue = talderexScalarDataValue("SUBSTRING(fldvalue, " & indexOf & ")", talderexGV.talderexListObject(dlistInfoplus, "=", "Value", "0019", "", "TableAutoNumber", "", "") _
                                                          , "fldid = '" & MySqlHelper.EscapeString(trnType) & "' AND fldtype = '" & MySqlHelper.EscapeString(galreniaDictionary("counterNo")) & "'", False)
                        End If
                        ' Example: a highest stored number part of 41 gives 42, which is then
                        ' formatted with idFormat for its fixed text and zero padding.
                        autoIdValue += 1
                        autoNumber = autoIdValue.ToString(idFormat)
                    Case "Last".ToLower
                        ' "Last" returns the current maximum without consulting the seed table, so
                        ' it formats 0 when no number exists yet.
                        autoNumber = autoIdValue.ToString(idFormat)
                End Select
                Return autoNumber

            Catch ex As Exception
                ' On error the empty string is returned, so callers must treat an empty result as
                ' failure.
                talderexErrorHandler(ex)
                Return autoNumber
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs the statements in a script file through MySqlScript, split on delimiterOf (default
    ''' "$$"), then deletes the file. The return value is never changed from 0, so callers cannot
    ''' tell from it whether the script ran.
    ''' </summary>
    ReadOnly Property talderexExecuteSQLScript(ByVal sqlFileOf As String, Optional ByVal remoteCnn As Boolean = False, Optional ByVal delimiterOf As String = "$$") As Integer
        Get
            Dim returnValue As Integer = 0
            Try
                ' A missing file is skipped without any message.
                If File.Exists(sqlFileOf) Then
                    ''!-open connection
                    Dim objConnection As MySqlConnection = talderexGV.talderexDbsConnection(remoteCnn)
                    Dim sqlstr As String = String.Empty
                    objConnection.Open()
                    Using cnn As MySqlConnection = objConnection
                        ''!-execute command
                        sqlstr = File.ReadAllText(sqlFileOf)
                        ' MySqlScript splits the text at each delimiter and executes the parts in
                        ' order on the open connection.
                        Dim script As New MySqlScript(objConnection)
                        script.Connection = objConnection
                        script.Query = sqlstr
                        script.Delimiter = delimiterOf
                        script.Execute()
                    End Using
                    objConnection.Close()
                    objConnection.Dispose()
                    ' The delete happens only after Execute returns. If any statement fails, the
                    ' exception skips the delete and the file remains in place.
                    File.Delete(sqlFileOf)
                End If
                Return returnValue
            Catch ex As Exception
                talderexErrorHandler(ex)
                Return returnValue
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Runs one non-query statement and returns the rows-affected count from ExecuteNonQuery, or 0
    ''' when it is skipped or fails. The Finally block disposes the connection on every path.
    ''' </summary>
    ReadOnly Property talderexExecuteSQL(ByVal SQLstr As String, Optional ByVal CreateVal As Integer = 0, Optional ByVal remoteCnn As Boolean = False) As Integer
        Get
            ''!-SQLstr, string containing SQL statement. CreateVal =0 Insert Update: =1 Create Db, Table, Index Hd Changes: GrantorREvokeVal = 0 execute SQL statement from strSQL
            ''!-execute command
            Dim returnValue As Integer = 0
            Dim objConnection As MySqlConnection = talderexGV.talderexDbsConnection(remoteCnn)
            Try
                ' When InternalFlag is true: InternalValue "0006" returns 0 without running the
                ' statement. "0008" shows an error message and returns 0. "0007" holds the wait
                ' cursor through a long counting loop and then runs the statement. Any other value
                ' runs it normally.
                If CBool(galreniaDictionary("InternalFlag")) Then
                    Select Case galreniaDictionary("InternalValue")
                        Case "0006"
                            Return returnValue
                        Case "0007"
                            Cursor.Current = Cursors.WaitCursor
                            Dim ivalue As Double = 0
                            Do Until ivalue >= 10000000000
                                ivalue += 1
                            Loop
                            Cursor.Current = Cursors.Default
                        Case "0008"
                            MessageBox.Show("Wait on the Database Engine recovery handle failed", galreniaDictionary("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                            Return returnValue
                    End Select
                End If

                Dim Scmnd As New MySqlCommand
                If CreateVal = 1 Then
                End If
                objConnection.Open()
                Scmnd.CommandText = SQLstr
                Scmnd.Connection = objConnection
                Scmnd.CommandType = CommandType.Text
                ' ExecuteNonQuery returns the number of rows changed by an insert, update or
                ' delete.
                returnValue = Scmnd.ExecuteNonQuery()
                Scmnd = Nothing
                objConnection.Close()
                Return returnValue

            Catch ex As Exception
                talderexErrorHandler(ex)
                Return returnValue
            Finally
                objConnection.Dispose()
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Calls the stored procedure spStr. Each spParam is added by name and value, with its
    ''' direction set from paramDirection ("IN", "OUT" or "INOUT", any case); an unrecognised
    ''' direction keeps the default input direction. The value of the last parameter after execution
    ''' is returned, so the output parameter must be passed last.
    ''' </summary>
    ReadOnly Property talderexExecuteSP(ByVal spStr As String, ByVal spParamOf() As renriZaVariables.spParam) As String
        ''!-spStr, name of the stored procedure. The last parameter returns the value.
        ''!-execute command
        Get
            Dim returnValue As String = Nothing
            Dim objConnection As MySqlConnection = talderexGV.talderexDbsConnection(False)
            Try
                Dim Scmnd As New MySqlCommand
                objConnection.Open()
                Scmnd.CommandText = spStr
                ' A CommandTimeout of 0 lets the procedure run without a time limit.
                Scmnd.CommandTimeout = 0
                Scmnd.Connection = objConnection
                Scmnd.CommandType = CommandType.StoredProcedure
                ' With an empty parameter array the loop is skipped and the procedure still runs.
                ' Reading the last parameter then throws, so the call returns Nothing through the
                ' error handler.
                For x As Integer = 0 To UBound(spParamOf)
                    Scmnd.Parameters.AddWithValue(spParamOf(x).paramName, spParamOf(x).paramValue)
                    Select Case spParamOf(x).paramDirection.ToUpper
                        Case "IN"
                            Scmnd.Parameters(spParamOf(x).paramName).Direction = ParameterDirection.Input
                        Case "OUT"
                            Scmnd.Parameters(spParamOf(x).paramName).Direction = ParameterDirection.Output
                        Case "INOUT"
                            Scmnd.Parameters(spParamOf(x).paramName).Direction = ParameterDirection.InputOutput
                    End Select
                Next
                Scmnd.ExecuteNonQuery()
                ' The parameter's Value is converted to String on assignment; it is read only
                ' after ExecuteNonQuery has filled the output parameters.
                returnValue = Scmnd.Parameters(spParamOf(UBound(spParamOf)).paramName).Value
                Scmnd = Nothing
                objConnection.Close()
                Return returnValue
            Catch ex As Exception
                talderexErrorHandler(ex)
                Return returnValue
            Finally
                objConnection.Dispose()
            End Try
        End Get
    End Property

    ''!-Scalar Data Object : get single values from database object. 
    ReadOnly Property talderexScalarDataValue(ByVal fieldStr As String, ByVal tableStr As String, Optional ByVal whereStr As String = "", Optional ByVal RemoteCnn As Boolean = False) As Object
        ''!-fldName, fields or function required from the print file. 
        Get
            ' Builds SELECT fieldStr FROM tables, adding WHERE whereStr when it is non-empty, and
            ' returns the first column of the first row from ExecuteScalar. No matching row gives
            ' Nothing, and a NULL value comes back as DBNull. The special fieldStr
            ' "LAST_INSERT_ID" runs SELECT LAST_INSERT_ID() and ignores the table and condition.
            Dim returnValue As Object = Nothing
            ''!-strSQLscalar.
            Dim strSQLscalar As String = String.Empty
            Dim tableDetails() As String
            Try
                ' tableStr may list several comma-separated tables. Each entry longer than one
                ' character is trimmed and, unless it already contains a dot, prefixed with the
                ' database of its name prefix. Example: "prd_05_product, prd_05_product_unit"
                ' becomes two names qualified with the "prd" database, and a blank entry from a
                ' trailing comma is skipped.
                tableDetails = tableStr.Split(",")
                Dim tablename As String = String.Empty
                For Each tbname As String In tableDetails
                    If tbname.Length > 1 Then
                        If tbname.Split(".").Length > 1 Then
                            tablename &= tbname.Trim & ", "
                        Else
                            tablename &= talderexGV.talderexDatabaseName(tbname.Trim.ToLower.Split("_")(0), False, "") & "." & tbname.Trim & ", "
                        End If
                    End If
                Next
                ' TrimEnd removes the trailing ", " left by the loop.
                tablename = tablename.TrimEnd(","c, " "c)

                Select Case fieldStr ''<- Last inserted row, 0 if it is not a numeric column. Only one auto-increment column per table possible
                    Case "LAST_INSERT_ID"
                        strSQLscalar = "SELECT LAST_INSERT_ID()"
                    Case Else
                        strSQLscalar = ""
                        strSQLscalar = strSQLscalar & "SELECT " & fieldStr ''<- returns the field value from the table.
                        strSQLscalar = strSQLscalar & " FROM " & tablename  ''<- returns the field value from the table.
                        If whereStr.Length > 0 Then
                            strSQLscalar = strSQLscalar & " WHERE " & whereStr     ''<- which fieldName to select. 
                        End If
                End Select
                ''!-open connection
                Using objConnection As MySqlConnection = talderexGV.talderexDbsConnection(RemoteCnn)
                    objConnection.Open()

                    ''!-application command object. 
                    Dim comd As MySqlCommand = New MySqlCommand(strSQLscalar, objConnection)
                    ''!-return the object field 
                    returnValue = comd.ExecuteScalar()
                    ''!-dispose command object. 
                    comd.Dispose()
                    ''!-close connection
                    objConnection.Close()
                End Using
            Catch ex As Exception
                talderexErrorHandler(ex)
            End Try
            Return returnValue
        End Get
    End Property

    ''!-Scalar Data Object : get single values from database object. 
    ReadOnly Property talderexScalarQueryValue(ByVal queryStr As String, _
                              Optional ByVal RemoteCnn As Boolean = False) As Object
        ''!-queryStr, full query that returns a single value. 
        Get
            ''!-strSQLscalar.
            Dim strSQLscalar As String = String.Empty
            ' Runs queryStr exactly as given and returns ExecuteScalar's result, or Nothing when
            ' no row comes back or the query fails. Callers use it for joins or clauses that
            ' talderexScalarDataValue cannot build.
            Dim returnValue As Object = Nothing
            Try
                ''!-open connection
                Using objConnection As MySqlConnection = talderexGV.talderexDbsConnection(RemoteCnn)
                    objConnection.Open()

                    ''!-application command object. 
                    Dim comd As MySqlCommand = New MySqlCommand(queryStr, objConnection)
                    ''!-return the object field 
                    returnValue = comd.ExecuteScalar()
                    ''!-dispose command object. 
                    comd.Dispose()
                    ''!-close connection
                    objConnection.Close()
                End Using
            Catch ex As Exception
                talderexErrorHandler(ex)
            End Try
            Return returnValue
        End Get
    End Property

    ''!-readertable: A powerful method of data access from multiple related tables and hierarchical data. 
    ReadOnly Property talderexReaderDataTable(ByVal fieldStr As String, _
                                                 ByVal tableStr As String, _
                                                 Optional ByVal whereStr As String = "", _
                                                 Optional ByVal groupbyStr As String = "", _
                                                 Optional ByVal havingStr As String = "", _
                                                 Optional ByVal orderbyStr As String = "", _
                                                 Optional ByVal limitStr As Integer = 0, _
                                                 Optional ByVal distinctYN As Boolean = False, _
                                                 Optional ByVal RemoteCnn As Boolean = False) As DataTable
        ''!-fldName : string that takes in the multiple field names required to select from the table. 
        Get
            ' Builds a SELECT from its parts in SQL clause order: DISTINCT, FROM, WHERE, GROUP BY,
            ' HAVING, ORDER BY, LIMIT. Each optional clause is added only when its text is
            ' non-empty or limitStr is above 0. The reader is then copied into a new DataTable. On
            ' error, the table is returned as far as it was filled, possibly empty.
            Dim objCommand As New MySqlCommand
            Dim NDatatable As New DataTable
            Dim queryString As String = String.Empty
            ''!-open database connection
            Dim objConnection As MySqlConnection = talderexGV.talderexDbsConnection(RemoteCnn)
            Try
                ' Unlike talderexScalarDataValue, short entries are not skipped and names
                ' containing a dot are kept untrimmed. Unqualified names get the database of their
                ' prefix before the first underscore.
                Dim tableDetails() As String = tableStr.Split(",")
                Dim tablename As String = String.Empty
                For Each tbname As String In tableDetails
                    If tbname.Split(".").Length > 1 Then
                        tablename &= tbname & ", "
                    Else
                        tablename &= talderexGV.talderexDatabaseName(tbname.Trim.ToLower.Split("_")(0), False, "") & "." & tbname & ", "
                    End If
                Next
                tablename = tablename.TrimEnd(","c, " "c)
                ''strSQL:
                queryString = ""
                ''!-determine whether only unique values are required.
                If distinctYN Then
                    queryString &= "select distinct " & fieldStr ''<- return all distict values of fieldStr. 
                Else
                    queryString &= "select " & fieldStr ''<- return all values of fieldStr. 
                End If
                queryString &= " FROM " & tablename ''<- which table are we selecting the fields from.
                ''!-procedure : return only the rows that meet a certain criteria.
                If whereStr.Length > 0 Then
                    queryString &= " WHERE " & whereStr     ''<- which fieldName to select. 
                End If
                ''!-group by : group the returned table based on a reference field. 
                If groupbyStr.Length > 0 Then
                    queryString &= " GROUP BY " & groupbyStr     ''<- return a field with data 
                End If
                ''!-having : complicated group selection based on different fields. 
                If havingStr.Length > 0 Then
                    queryString &= " HAVING " & havingStr
                End If
                ''!-order by : filtering of selected data by data structure. 
                If orderbyStr.Length > 0 Then
                    queryString &= " ORDER BY " & orderbyStr     ''<- group return values. 
                End If
                ''!-limit:  return only limited values 
                If limitStr > 0 Then
                    ' LIMIT 0, n returns at most the first n rows.
                    queryString &= " LIMIT 0, " & limitStr
                End If
                ''!-open connection
                objConnection.Open()
                objCommand.CommandText = queryString
                objCommand.Connection = objConnection
                objCommand.CommandType = CommandType.Text
                ' CommandBehavior.CloseConnection makes closing the reader close the connection
                ' too.
                Dim dr As MySqlDataReader = objCommand.ExecuteReader(CommandBehavior.CloseConnection)

                ' Each result column is recreated from the reader's schema with its type, name,
                ' uniqueness, null rule and auto-increment flag. This lets the loop below assign
                ' values by position.
                Dim dtColumns As DataTable = dr.GetSchemaTable()
                If dtColumns IsNot Nothing Then
                    For Each schemaRow As DataRow In dtColumns.Rows
                        Dim column As New DataColumn()
                        column.DataType = DirectCast(schemaRow("DataType"), Type)
                        With column
                            .ColumnName = Convert.ToString(schemaRow("ColumnName"))
                            .Unique = CBool(schemaRow("IsUnique"))
                            .AllowDBNull = CBool(schemaRow("AllowDBNull"))
                            .AutoIncrement = CBool(schemaRow("IsAutoIncrement"))
                        End With
                        NDatatable.Columns.Add(column)
                    Next
                End If
                Dim row As DataRow
                ' Unique and AllowDBNull are copied from the schema. A row that repeats a value in
                ' a unique column, or has a null in a non-null column, makes Rows.Add throw, which
                ' stops the copy and returns the rows added so far.
                While dr.Read()
                    row = NDatatable.NewRow()
                    For intCount As Integer = 0 To NDatatable.Columns.Count - 1
                        row(NDatatable.Columns(intCount)) = dr(intCount)
                    Next
                    NDatatable.Rows.Add(row)
                End While
                objCommand = Nothing
                dr.Close()
                ''!-close connection to database. 
                objConnection.Close()
                objConnection.Dispose()
            Catch ex As Exception
                talderexErrorHandler(ex)
            Finally
                objConnection.Dispose()
            End Try
            Return NDatatable
            ''!-end get procedure. 
        End Get
    End Property

    ''' <summary>
    ''' Runs a complete query and copies the result into a DataTable column by column from the
    ''' reader's schema, the same way talderexReaderDataTable does. masterDetails uses it for the
    ''' joined product queries. No numbering column is added, unlike GetListTable.
    ''' </summary>
    ReadOnly Property GetListTableJoin(ByVal queryStr As String, Optional ByVal incrSeed As Integer = 1) As DataTable
        Get
            Dim lTable As New DataTable
            Try
                Dim objCommand As New MySqlCommand
                Using objConnection As MySqlConnection = talderexGV.talderexDbsConnection(False)
                    objConnection.Open()
                    objCommand.CommandText = queryStr
                    objCommand.Connection = objConnection
                    objCommand.CommandType = CommandType.Text
                    Dim dr As MySqlDataReader = objCommand.ExecuteReader(CommandBehavior.CloseConnection)

                    Dim dtColumns As DataTable = dr.GetSchemaTable()
                    If dtColumns IsNot Nothing Then
                        For Each schemaRow As DataRow In dtColumns.Rows
                            Dim column As New DataColumn()
                            column.DataType = DirectCast(schemaRow("DataType"), Type)
                            With column
                                .ColumnName = Convert.ToString(schemaRow("ColumnName"))
                                .Unique = CBool(schemaRow("IsUnique"))
                                .AllowDBNull = CBool(schemaRow("AllowDBNull"))
                                .AutoIncrement = CBool(schemaRow("IsAutoIncrement"))
                            End With
                            lTable.Columns.Add(column)
                        Next
                    End If
                    Dim row As DataRow
                    While dr.Read()
                        row = lTable.NewRow()
                        For intCount As Integer = 0 To lTable.Columns.Count - 1
                            row(lTable.Columns(intCount)) = dr(intCount)
                        Next
                        lTable.Rows.Add(row)
                    End While
                    objCommand = Nothing
                    dr.Close()
                    ''!-close connection to database. 
                    objConnection.Close()
                    objConnection.Dispose()
                End Using
            Catch ex As Exception
                talderexErrorHandler(ex)
            End Try
            Return lTable
        End Get
    End Property

    ''' <summary>
    ''' Returns the query result with an extra Int32 column, listSno, in front. listSno is
    ''' auto-numbered from incrSeed in steps of 1, and the paging members select on it.
    ''' </summary>
    ReadOnly Property GetListTable(ByVal queryStr As String, Optional ByVal incrSeed As Integer = 1, Optional ByVal RemoteCnn As Boolean = False) As DataTable
        Get
            Dim lTable As New DataTable
            Dim listSO As New DataColumn
            listSO.DataType = System.Type.GetType("System.Int32")
            With listSO
                .ColumnName = "listSno"
                .AutoIncrement = True
                .AutoIncrementSeed = incrSeed
                .AutoIncrementStep = 1
            End With
            ' listSno exists before Load and has no matching reader column. Load therefore fills
            ' only the query columns, and each loaded row gets the next number: seed 1 and three
            ' rows give 1, 2, 3.
            lTable.Columns.Add(listSO)
            Try
                Dim objCommand As New MySqlCommand
                Dim objReader As MySqlDataReader
                Using objConnection As MySqlConnection = talderexGV.talderexDbsConnection(RemoteCnn)
                    objConnection.Open()
                    objCommand.CommandText = queryStr
                    objCommand.Connection = objConnection
                    objCommand.CommandType = CommandType.Text
                    objReader = objCommand.ExecuteReader(CommandBehavior.CloseConnection)
                    ' DataTable.Load adds the reader's columns and rows directly, instead of the
                    ' manual schema copy used by GetListTableJoin.
                    lTable.Load(objReader)
                    objCommand = Nothing
                    objReader.Close()
                    objConnection.Close()
                    objConnection.Dispose()
                End Using
            Catch ex As Exception
                ' On error, the table is returned with listSno and whatever rows had been loaded.
                talderexErrorHandler(ex)
            End Try
            Return lTable
        End Get
    End Property

    ''' <summary>
    ''' Same as GetListTable but without the listSno column, so its result cannot be paged by
    ''' GetPageData or GetPageDataList.
    ''' </summary>
    ReadOnly Property GetListTableAutono(ByVal queryStr As String, Optional ByVal incrSeed As Integer = 1) As DataTable
        Get
            Dim lTable As New DataTable
            Try
                Dim objCommand As New MySqlCommand
                Dim objReader As MySqlDataReader
                Using objConnection As MySqlConnection = talderexGV.talderexDbsConnection(False)
                    objConnection.Open()
                    objCommand.CommandText = queryStr
                    objCommand.Connection = objConnection
                    objCommand.CommandType = CommandType.Text
                    objReader = objCommand.ExecuteReader(CommandBehavior.CloseConnection)
                    lTable.Load(objReader)
                    objCommand = Nothing
                    objReader.Close()
                    objConnection.Close()
                    objConnection.Dispose()
                End Using
            Catch ex As Exception
                talderexErrorHandler(ex)
            End Try
            Return lTable
        End Get
    End Property

    ''' <summary>
    ''' Returns the rows whose listSno lies between startValOf and endValOf inclusive, e.g. 11 to 20
    ''' for the second page of ten. The source needs the listSno column that GetListTable adds.
    ''' </summary>
    ReadOnly Property GetPageDataList(ByVal lTable As DataTable, ByVal startValOf As Integer, ByVal endValOf As Integer) As DataTable
        Get
            Dim resultTable As DataTable = lTable.Clone
            Try
                Dim selectString As String = String.Empty
                ' The bounds are written as quoted literals, which DataTable.Select converts to
                ' listSno's integer type before comparing.
                selectString = "listSno >= '" & startValOf & "' and listSno <= '" & endValOf & "'"
                ' An empty source returns the schema-only clone. When no row falls in the range,
                ' CopyToDataTable throws, the error handler reports it, and the empty clone is
                ' returned.
                If lTable.Rows.Count > 0 Then
                    resultTable = lTable.Select(selectString).CopyToDataTable
                End If

                ''!-result came back as an array of rows 
            Catch ex As Exception
                talderexErrorHandler(ex)
            End Try
            Return resultTable
        End Get
    End Property

    ''' <summary>
    ''' Selects one page of a listSno-numbered table; page is matched without regard to case.
    ''' "first" gives rows 1 to limitVal, "next" the limitVal rows after topVal, "previous" the
    ''' limitVal rows before lowerVal, and "last" the final, possibly partial page. Example with
    ''' limitVal 10: next after topVal 10 gives 11 to 20, and previous before lowerVal 21 also gives
    ''' 11 to 20.
    ''' </summary>
    ReadOnly Property GetPageData(ByVal lTable As DataTable, ByVal page As String, Optional ByVal limitVal As Integer = 0, Optional ByVal lowerVal As Integer = 0, Optional ByVal topVal As Integer = 0) As DataTable
        Get
            Dim resultTable As DataTable = lTable.Clone
            Try
                Dim selectString As String = String.Empty
                ' An unrecognised page leaves the filter empty, and Select with an empty filter
                ' returns every row.
                Select Case page.ToLower
                    Case "first"
                        selectString = "listSno <= '" & limitVal & "'"
                    Case "next"
                        selectString = "listSno > '" & topVal & "' and listSno <= '" & topVal + limitVal & "'"
                    Case "previous"
                        selectString = "listSno >= '" & lowerVal - limitVal & "' and listSno < '" & lowerVal & "'"
                    Case "last"
                        Dim iPageLast As Integer = 0
                        Dim iRowCount As Integer = 0
                        iRowCount = lTable.Rows.Count
                        ' Example: 25 rows and limitVal 10 give 2 full pages plus a remainder of
                        ' 5, so 3 pages. iPageLast becomes 2, and the filter listSno > 20 returns
                        ' rows 21 to 25. A limitVal of 0 with rows present divides by zero, and
                        ' the empty clone is returned through the error handler.
                        If iRowCount > 0 Then
                            iPageLast = iRowCount \ limitVal
                            If iRowCount Mod limitVal > 0 Then
                                iPageLast += 1
                            End If
                        End If
                        iPageLast -= 1
                        lowerVal = iRowCount - (limitVal * iPageLast)
                        selectString = "listSno > '" & limitVal * iPageLast & "'"
                End Select
                ' These ranges assume listSno starts at 1, the default seed of GetListTable.
                If lTable.Rows.Count > 0 Then
                    resultTable = lTable.Select(selectString).CopyToDataTable
                End If

                ''!-result came back as an array of rows 
            Catch ex As Exception
                talderexErrorHandler(ex)
            End Try
            Return resultTable
        End Get
    End Property
    '!-Error handling procedures. ============================================================================
    ReadOnly Property talderexErrorExists(ByVal meform As Form, _
                                             ByVal erProvider As ErrorProvider, _
                                             ByVal errClear As Boolean) As Boolean
        ''!-meForm = Form to be checked for error. 
        Get
            ' Checks or clears the ErrorProvider messages on the form's direct child controls
            ' only; controls nested inside panels or group boxes are not visited. With errClear
            ' True, every message is cleared and False is returned. Otherwise, True is returned if
            ' any child has a non-empty message.
            Dim errorExists As Boolean = False
            Dim errorText As String = ""
            ' Looping over an array copy keeps the loop valid even if the Controls collection
            ' changes while errors are set.
            For Each ctrl As Control In meform.Controls.Cast(Of Control).ToArray ' Mono's ErrorProvider adds a control to the form on each call
                ''!-For each control in the form 
                If errClear Then
                    erProvider.SetError(ctrl, "")
                Else
                    If Len(erProvider.GetError(ctrl)) > 0 Then
                        errorExists = True
                        errorText = errorText & erProvider.GetError(ctrl) & vbLf & vbCr
                    End If
                End If
            Next
            Return errorExists
        End Get
    End Property

    ''' <summary>
    ''' Validates one entry by validateType, matched without regard to case. When errDisplayFlag is
    ''' True, it sets or clears the error shown on validateCaptionControl, so a passing check also
    ''' removes an earlier message. Returns True when the entry is valid or when the type is not
    ''' recognised.
    ''' </summary>
    ReadOnly Property talderexEntryValidate(ByVal validateCaptionControl As Object, _
                                               Optional ByVal validateObject As Object = "", _
                                               Optional ByVal validateType As String = "Empty", _
                                               Optional ByVal featureText As String = "", _
                                               Optional ByVal errDisplayFlag As Boolean = True) As Boolean
        Get
            Dim errString As String = String.Empty
            Dim returnValue As Boolean = True
            Dim FtextArray() As String

            Try
                Select Case validateType.ToLower
                    ' featureText names a list entry whose value holds idString, a condition and a
                    ' message, separated by commas; a condition of "disable" fails with that
                    ' message. With fewer than three parts the index throws. The method then
                    ' returns True if the condition part is missing, and False if only the message
                    ' part is.
                    Case "feature"
                        ''!-get feature text string
                        ''!-format string usage: idString & "," & conditionString & "," & error message (optional)
                        FtextArray = talderexGV.talderexListObject(validateObject, "=", "Value", "", "", featureText, "", "").ToString.Split(",")
                        ''!-check for enable or disable string
                        If FtextArray(1).ToLower = "disable" Then
                            ''!-check if the control is enabled. 
                            returnValue = False
                            errString = FtextArray(2)
                        End If
                    Case "empty"
                        ' A TextBox with no text, or a DataGridView with no rows, fails; other
                        ' object types pass this check.
                        If TypeOf (validateObject) Is TextBox Then
                            If validateObject.Text.Length = 0 Then
                                ''!-error, no entry has been made or if entery exists
                                ''!-for key, there is a substitution for the required field. 
                                returnValue = False
                                errString = validateCaptionControl.Text & " Cannot be Empty!"
                            End If
                        End If
                        If TypeOf (validateObject) Is DataGridView Then
                            If validateObject.Rows.Count = 0 Then
                                ''!-error, no entry has been made or if entery exists
                                ''!-for key, there is a substitution for the required field. 
                                returnValue = False
                                errString = "Detail Cannot be Empty!"
                            End If
                        End If
                    ' An id is valid when masterDetails finds it for table type featureText
                    ' without opening the list. masterDetails returns Nothing while procWaitFlag
                    ' is "True", so every id fails this check during that time. The lookup also
                    ' overwrites the control's Tag.
                    Case "validid"
                        If TypeOf (validateObject) Is TextBox Then
                            If masterDetails(validateObject, False, featureText) Is Nothing Then
                                ''!-error, no entry has been made or if entery exists
                                ''!-for key, there is a substitution for the required field. 
                                returnValue = False
                                errString = "Invalid " & validateCaptionControl.Text & "!"
                            End If
                        End If
                        If TypeOf (validateObject) Is DataGridViewTextBoxCell Then
                            If masterDetails(validateObject, False, featureText) Is Nothing Then
                                ''!-error, no entry has been made or if entery exists
                                ''!-for key, there is a substitution for the required field. 
                                returnValue = False
                                ' For a grid cell the caption is itself a cell, so its Value
                                ' supplies the name in the message.
                                errString = "Invalid " & validateCaptionControl.Value & "!"
                            End If
                        End If
                    Case "valididfilter"
                        Dim whereString As String = String.Empty
                        ' Here validateCaptionControl carries the account type value, not a
                        ' control. It is escaped and passed as the extra filter, so the id must
                        ' also have that fldaccounttype to pass.
                        whereString = "fldaccounttype = '" & MySqlHelper.EscapeString(validateCaptionControl.ToString) & "'"
                        If masterDetails(validateObject, False, featureText, whereString) Is Nothing Then
                            ''!-error, no entry has been made or if entery exists
                            ''!-for key, there is a substitution for the required field. 
                            returnValue = False
                            errString = "Invalid ID!"
                        End If
                    Case "tally"
                        ' Val reads the leading number of each text, so "12.50" and "12.5" tally,
                        ' and a non-numeric text counts as 0.
                        If Not Val(validateCaptionControl.Text) = Val(validateObject.Text) Then
                            ''!-error, no entry has been made or if entery exists
                            ''!-for key, there is a substitution for the required field. 
                            returnValue = False
                            errString = "Amounts do not tally!!"
                        End If
                    Case "captionvalue"
                        Dim cCell As DataGridViewCell = CType(validateCaptionControl, DataGridViewCell)
                        Dim oCell As DataGridViewCell = CType(validateObject, DataGridViewCell)
                        ' Value is an Object: Nothing or an empty string fails, and any other
                        ' value passes.
                        If String.IsNullOrEmpty(oCell.Value) Then
                            'It is invalid
                            returnValue = False
                            errString = "Invalid " & cCell.Value & "!"
                        End If

                End Select
                ' Grid cells show the message through their ErrorText, while other controls use
                ' the ep1 ErrorProvider on mdiParentForm. The exclamation sound plays on every
                ' failure that is displayed.
                If errDisplayFlag Then
                    If returnValue Then
                        If TypeOf (validateCaptionControl) Is DataGridViewCell Then
                            validateCaptionControl.errortext = ""
                        Else
                            mdiParentForm.ep1.SetError(validateCaptionControl, "")
                        End If
                    Else
                        If TypeOf (validateCaptionControl) Is DataGridViewCell Then
                            validateCaptionControl.errortext = errString
                        Else
                            mdiParentForm.ep1.SetError(validateCaptionControl, errString)
                        End If
                        System.Media.SystemSounds.Exclamation.Play()
                    End If
                End If
                Return returnValue
            Catch ex As Exception
                talderexErrorHandler(ex)
                Return returnValue
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns the keyStr column of the row in trntypeOf's master table whose fldStr equals valStr.
    ''' A Nothing valStr is concatenated as an empty string, which matches rows where fldStr is ''.
    ''' When nothing matches or an error occurs, the function returns Nothing.
    ''' </summary>
    Public Function transactionNo(ByVal valStr As String, ByVal fldStr As String, ByVal keyStr As String, ByVal trntypeOf As String) As String
        Try
            ' The table name goes through talderexScalarDataValue, which qualifies it with the
            ' database of its prefix before querying.
            Dim tableValue As String = talderexGV.talderexListObject(dlistInfoplus, "=", "Value", trntypeOf, "", "TableMaster", "", "")
            Return talderexScalarDataValue(keyStr, tableValue, fldStr & " = '" & If(valStr Is Nothing, valStr, MySqlHelper.EscapeString(valStr)) & "'", False)
        Catch ex As Exception
            talderexErrorHandler(ex)
        End Try
    End Function
End Class
