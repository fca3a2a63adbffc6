' Stand-in for the posting assembly (code 6519, galreniaPosting.dll) of the larger program, which is
' not part of this source. The main window's posting menus (0030 0031 0035 6801 SR01 J001, 6501) call
' it. Each job moves the pending journal rows it owns into the balances of the current financial
' year's database, removes the rows it posted, marks a transaction Posted in its trn table once none
' of its rows is left, and returns a status text counted from what it posted.
'   stock journal   prd_05_pendingjournal -> prd_08_stores_balance and prd_05_product_balance, in
'                   the product's default unit (qty x unit relation / default unit relation)
'   account journal mst_00_pendingjournal -> mst_01..04 balance of its ledger, by dr - cr
' A row belongs to a job by its transaction type (the first two characters of mtno): 68 booking,
' SR serial, J0 service, 20..23 invoices; accounts, inventory and trial balancing post all other rows.
' The sp... variants (defaults "... Bulk Post SP" = ENABLE) run the same statements as the stored
' procedure sp_galrenia_posting of that database, put there before each call.
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient

Public Class galreniaPostingMethods
    Private ReadOnly gv As New renriZaVariables
    Private Const others As String = "LEFT(j.mtno, 2) NOT IN ('68', 'SR', 'J0')"
    Private Const postingSql As String = "
CREATE OR REPLACE TEMPORARY TABLE tmp_stk AS SELECT j.id, j.mtno, j.cod, j.store,
 (j.qin - j.qout) * u.fldunitrelation / d.fldunitrelation AS qty FROM prd_05_pendingjournal j
 JOIN prd_05_product_unit u ON u.fldunitproductid = j.cod AND u.fldunitproductunit = j.unit
 JOIN prd_05_product_unit d ON d.fldunitproductid = j.cod AND d.fldunitdefault = 'Y'
 WHERE INSTR(pjournal, 'S') > 0 AND IF(ptypes = '*', " & others & ", FIND_IN_SET(LEFT(j.mtno, 2), ptypes) > 0);
CREATE OR REPLACE TEMPORARY TABLE tmp_acc AS SELECT j.id, j.mtno, j.ledger, j.cod, j.dr - j.cr AS amt
 FROM mst_00_pendingjournal j WHERE INSTR(pjournal, 'A') > 0 AND j.ledger IN ('01', '02', '03', '04')
 AND IF(ptypes = '*', " & others & ", FIND_IN_SET(LEFT(j.mtno, 2), ptypes) > 0)
 AND (pcash = '' OR (pcash = 'cash') = EXISTS (SELECT 1 FROM mst_00_pendingjournal c JOIN mst_04_accounts a
 ON a.fldaccountid = c.cod WHERE c.mtno = j.mtno AND c.ledger = '04' AND a.fldaccounttype IN ('Cash', 'Bank')));
INSERT INTO prd_08_stores_balance (fldstorid, fldprodid, fldclbal) SELECT store, cod, SUM(qty) FROM tmp_stk
 GROUP BY store, cod ON DUPLICATE KEY UPDATE fldclbal = fldclbal + VALUES(fldclbal);
INSERT INTO prd_05_product_balance (fldid, fldclbal) SELECT cod, SUM(qty) FROM tmp_stk
 GROUP BY cod ON DUPLICATE KEY UPDATE fldclbal = fldclbal + VALUES(fldclbal);
{ledgers}DELETE FROM prd_05_pendingjournal WHERE id IN (SELECT id FROM tmp_stk);
DELETE FROM mst_00_pendingjournal WHERE id IN (SELECT id FROM tmp_acc);
CREATE OR REPLACE TEMPORARY TABLE tmp_trn AS SELECT mtno FROM tmp_stk UNION SELECT mtno FROM tmp_acc;
DELETE FROM tmp_trn WHERE mtno = '' OR mtno IN (SELECT mtno FROM prd_05_pendingjournal UNION SELECT mtno FROM mst_00_pendingjournal);
{transactions}SELECT COUNT(*), COUNT(DISTINCT cod) INTO @ps, @pp FROM tmp_stk;
SELECT COUNT(*), COUNT(DISTINCT ledger, cod) INTO @pa, @pl FROM tmp_acc;
SELECT COUNT(*) INTO @pt FROM tmp_trn;
"
    Private Const counts As String = "CONCAT_WS(',', @ps, @pp, @pa, @pl, @pt)"
    ' ledger code, its master table and id field (the balance table is the master's name & "_balance")
    Private Shared ReadOnly ledgers(,) As String = {{"01", "mst_01_customer", "flddebtorid"}, {"02", "mst_02_supplier", "fldcreditorid"},
        {"03", "mst_03_employees", "fldemployeeid"}, {"04", "mst_04_accounts", "fldaccountid"}, {"", "mst_06_group", "fldaccgroupid"}}

    Public Sub New()
    End Sub

    Public Function bulkPostingAccounts() As String
        Return post("Accounts posting", "A", "*", "", False, False)
    End Function

    Public Function bulkPostingInventory() As String
        Return post("Inventory posting", "S", "*", "", False, False)
    End Function

    ' choices: the Index dialog's "True,True" pair; first False = control accounts instead of cash,
    ' second False = regenerate (a 0 balance row for every ledger without one) instead of incremental.
    Public Function trialPostingAccounts(ByVal choices As String) As String
        Dim c() As String = (If(choices, "") & ",").Split(","c)
        Dim cash As Boolean = Not c(0).Trim.Equals("False", StringComparison.OrdinalIgnoreCase)
        Dim regen As Boolean = c(1).Trim.Equals("False", StringComparison.OrdinalIgnoreCase)
        Return post("Trial balancing (" & If(cash, "cash", "control accounts") & If(regen, ", regenerate)", ", incremental)"),
                    "A", "*", If(cash, "cash", "control"), regen, False)
    End Function

    Public Function bulkPostingBooking() As String
        Return post("Booking posting", "SA", "68", "", False, False)
    End Function

    Public Function bulkPostingSerial() As String
        Return post("Serial posting", "SA", "SR", "", False, False)
    End Function

    ''' <summary>Posts the pending rows of the open sales and purchase invoices; True when any was posted.</summary>
    Public Function invoiceTrackingBulkPost() As Boolean
        Try
            Dim n() As Integer = run("SA", "20,21,22,23", "", False, False)
            Return n(0) + n(2) > 0
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        End Try
    End Function

    ' pcurrent: the period the caller asks for, the current financial year's database.
    Public Function spAccountsPost(ByVal pcurrent As String) As String
        Return post("Accounts posting", "A", "*", "", False, True)
    End Function

    Public Function spInventoryPost(ByVal pcurrent As String) As String
        Return post("Inventory posting", "S", "*", "", False, True)
    End Function

    Public Function spTrialPost(ByVal pcurrent As String) As String
        Return post("Trial balancing", "A", "*", "", False, True)
    End Function

    Public Function spTextilePost(ByVal pcurrent As String) As String
        Return post("Booking posting", "SA", "68", "", False, True)
    End Function

    Public Function spSerialPost(ByVal pcurrent As String) As String
        Return post("Serial posting", "SA", "SR", "", False, True)
    End Function

    Public Function spServicePost(ByVal pcurrent As String) As String
        Return post("Service posting", "SA", "J0", "", False, True)
    End Function

    Private Function post(ByVal what As String, ByVal journal As String, ByVal types As String, ByVal cash As String, ByVal regen As Boolean, ByVal sp As Boolean) As String
        Try
            Dim n() As Integer = run(journal, types, cash, regen, sp)
            Dim done As New List(Of String)
            If n(0) > 0 Then done.Add(n(0) & " stock rows to " & n(1) & " products")
            If n(2) > 0 Then done.Add(n(2) & " journal rows to " & n(3) & " ledgers")
            Dim text As String = what & ": " & If(done.Count = 0, "nothing pending to post", "posted " & String.Join(" and ", done))
            If n(4) > 0 Then text &= "; " & n(4) & " transactions fully posted"
            If regen Then text &= "; " & n(5) & " balance rows regenerated"
            Return text & If(sp, " (stored procedure)", "")
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return what & ": posting failed - " & ex.Message
        End Try
    End Function

    ' Posts the rows of the journals ("S" stock, "A" accounts) of the transaction types ("*" all but
    ' 68, SR, J0); cash "cash"/"control": only transactions with/without a cash or bank account.
    ' Gives {stock rows, products, journal rows, ledgers, transactions fully posted, rows regenerated}.
    Private Function run(ByVal journal As String, ByVal types As String, ByVal cash As String, ByVal regen As Boolean, ByVal sp As Boolean) As Integer()
        Dim db As String = gv.talderexDatabaseName("prd", False, "")
        Dim result As String = Nothing
        Dim made As Integer = 0
        Using cn As MySqlConnection = connect(db)
            cn.Open()
            Dim sql As String = statements(cn, db)
            If sp Then
                Using cmd As New MySqlCommand("CREATE OR REPLACE PROCEDURE sp_galrenia_posting(IN pjournal VARCHAR(2), IN ptypes VARCHAR(50), " &
                        "IN pcash VARCHAR(10), OUT presult VARCHAR(100)) BEGIN DECLARE EXIT HANDLER FOR SQLEXCEPTION BEGIN ROLLBACK; RESIGNAL; END;" &
                        " START TRANSACTION;" & sql & "COMMIT; SET presult = " & counts & "; END", cn)
                    cmd.ExecuteNonQuery()
                End Using
            Else
                Using tr As MySqlTransaction = cn.BeginTransaction()
                    If regen Then
                        Dim fill As String = ""
                        For i As Integer = 0 To ledgers.GetUpperBound(0)
                            fill &= "INSERT IGNORE INTO " & ledgers(i, 1) & "_balance (fldid) SELECT " & ledgers(i, 2) & " FROM " & ledgers(i, 1) & ";"
                        Next
                        made = New MySqlCommand(fill, cn, tr).ExecuteNonQuery()
                    End If
                    Using cmd As New MySqlCommand(Regex.Replace(sql, "\b(pjournal|ptypes|pcash)\b", "@$1") & "SELECT " & counts & ";", cn, tr)
                        cmd.Parameters.AddWithValue("@pjournal", journal)
                        cmd.Parameters.AddWithValue("@ptypes", types)
                        cmd.Parameters.AddWithValue("@pcash", cash)
                        result = CStr(cmd.ExecuteScalar())
                    End Using
                    tr.Commit()
                End Using
            End If
        End Using
        If sp Then
            result = New talderexDatabaseTools().talderexExecuteSP(db & ".sp_galrenia_posting",
                {spArg("pjournal", journal, "IN"), spArg("ptypes", types, "IN"), spArg("pcash", cash, "IN"), spArg("presult", "", "OUT")})
            If String.IsNullOrEmpty(result) Then Throw New InvalidOperationException("the stored procedure sp_galrenia_posting gave no result")
        End If
        Return result.Split(","c).Select(Function(x) CInt(Val(x))).Concat({made}).ToArray
    End Function

    ' The statements for this database: a balance update per ledger, a Posted mark per trn_* table.
    Private Function statements(ByVal cn As MySqlConnection, ByVal db As String) As String
        Dim perLedger As String = ""
        For i As Integer = 0 To ledgers.GetUpperBound(0)
            If ledgers(i, 0).Length > 0 Then perLedger &= "INSERT INTO " & ledgers(i, 1) & "_balance (fldid, fldclbal) SELECT cod, SUM(amt) FROM tmp_acc WHERE ledger = '" &
                ledgers(i, 0) & "' GROUP BY cod ON DUPLICATE KEY UPDATE fldclbal = fldclbal + VALUES(fldclbal);" & vbLf
        Next
        Dim marks As String = ""
        Using cmd As New MySqlCommand("SELECT table_name FROM information_schema.columns WHERE table_schema = @db AND column_name = 'mpost' AND table_name LIKE 'trn\_%'", cn)
            cmd.Parameters.AddWithValue("@db", db)
            Using r As MySqlDataReader = cmd.ExecuteReader()
                While r.Read()
                    marks &= "UPDATE `" & r.GetString(0).Replace("`", "``") & "` SET mpost = 'Posted' WHERE mtno IN (SELECT mtno FROM tmp_trn);" & vbLf
                End While
            End Using
        End Using
        Return postingSql.Replace("{ledgers}", perLedger).Replace("{transactions}", marks)
    End Function

    Private Function connect(ByVal db As String) As MySqlConnection
        Dim b As New MySqlConnectionStringBuilder(gv.talderexDbsConnection(False).ConnectionString)
        b.Database = db
        Return New MySqlConnection(b.ConnectionString)
    End Function

    Private Shared Function spArg(ByVal name As String, ByVal value As Object, ByVal direction As String) As renriZaVariables.spParam
        Return New renriZaVariables.spParam With {.paramName = name, .paramValue = value, .paramDirection = direction}
    End Function
End Class
