Imports System.Diagnostics
Imports System.IO
Imports MySql.Data.MySqlClient

''' <summary>
''' The posting assembly (code 6519) run from the main window's posting menus on the seed's pending
''' journals. Each test loads the shipped schema first and again at the end, as it posts.
''' </summary>
<Collection("window")>
Public Class PostingTests
    ''' <summary>
    ''' This is used only to look up the posting class by its switch code.
    ''' </summary>
    Private ReadOnly gv As New renriZaVariables

    ' The balances the lookups show, the journals' pending rows and the transactions' marks.
    Private Function balances() As String
        ' Every balance the tests compare goes into one ' | '-joined string: store balances, the
        ' five master balance tables, counts of both pending journals, and the posting marks of
        ' sales invoices and receipts. Two runs can then be compared with a single equality.
        Return sql("SELECT CONCAT_WS(' | ', (SELECT GROUP_CONCAT(fldstorid, '/', fldprodid, '=', fldclbal ORDER BY 1) FROM talderex_curr.prd_08_stores_balance)" &
            String.Concat({"prd_05_product", "mst_01_customer", "mst_02_supplier", "mst_03_employees", "mst_04_accounts"}.Select(Function(t) ", (SELECT GROUP_CONCAT(fldid, '=', fldclbal ORDER BY fldid) FROM talderex_curr." & t & "_balance)")) &
            ", (SELECT COUNT(*) FROM talderex_curr.prd_05_pendingjournal), (SELECT COUNT(*) FROM talderex_curr.mst_00_pendingjournal)" &
            ", (SELECT GROUP_CONCAT(mtno, mpost) FROM talderex_curr.trn_20_salesinvoice), (SELECT GROUP_CONCAT(mtno, mpost) FROM talderex_curr.trn_40_receipt))")
    End Function

    ' Clicks the posting menu, answers the Index dialog with Yes and gives the status line once the
    ' background job is done.
    Private Function post(ByVal window As talderexMdiParent, ByVal code As String) As String
        ' Yes is pressed only on the talderexMessage confirmation; any other modal dialog is left
        ' alone.
        answering(Sub() clickMenu(window, code), Function(dialog)
                                                     If Not TypeOf dialog Is talderexMessage Then Return False
                                                     CType(dialog.Controls.Find("btnYes", True)(0), Button).PerformClick()
                                                     Return True
                                                 End Function)
        ' Posting runs on the window's BackgroundWorker; once it is no longer busy, further
        ' pumping lets queued UI work such as the status update run before the status is read.
        While CType(field(window, "_bw"), ComponentModel.BackgroundWorker).IsBusy
            pump(5)
        End While
        pump(10)
        Return window.tsbStatus.Text
    End Function

    <Fact>
    Public Sub bulkPostingMovesPendingRowsIntoTheBalancesAndSaysSo()
        ' The schema is loaded before and after, since posting changes the data that other tests
        ' read from the seed.
        loadSchema()
        Dim window = loggedInWindow()
        Try
            ' Inventory posting (0031) runs first, and its message counts 5 stock rows over 3
            ' products.
            Assert.Equal("Inventory posting: posted 5 stock rows to 3 products", post(window, "0031"))
            ' 80 in stock + 2 CTN of 24 - 10 PCS pending: the lookup's balance, now all stock
            Assert.Equal("118.00", sql("SELECT fldclbal FROM talderex_curr.prd_08_stores_balance WHERE fldstorid = '0801-000001' AND fldprodid = '0501-000001'"))
            Assert.Equal("158.00", sql("SELECT fldclbal FROM talderex_curr.prd_05_product_balance WHERE fldid = '0501-000001'"))
            Assert.Equal("0", sql("SELECT COUNT(*) FROM talderex_curr.prd_05_pendingjournal WHERE cod = '0501-000001' AND mtno = ''"))
            Assert.Equal("Accounts posting: posted 8 journal rows to 8 ledgers; 4 transactions fully posted", post(window, "0030"))
            Assert.Equal("330.50", sql("SELECT fldclbal FROM talderex_curr.mst_01_customer_balance WHERE fldid = '0101-000002'"))
            Assert.Equal("5900.00", sql("SELECT fldclbal FROM talderex_curr.mst_04_accounts_balance WHERE fldid = '0401-000001'"))
            Assert.Equal("Posted", sql("SELECT mpost FROM talderex_curr.trn_20_salesinvoice WHERE mtno = '2001-000002'"))
        Finally
            window.Close()
            loadSchema()
        End Try
    End Sub

    <Fact>
    Public Sub aSecondRunWithNothingPendingSaysSo()
        loadSchema()
        Dim window = loggedInWindow()
        Try
            Assert.StartsWith("Accounts posting: posted 8 journal rows", post(window, "0030"))
            ' A second run finds every row already posted and says so instead of posting again.
            Assert.Equal("Accounts posting: nothing pending to post", post(window, "0030"))
            ' talderexSwitch gives the posting class for 6519, and late binding through Object
            ' calls its methods: True from the first bulk post, False once nothing is left.
            Dim posting As Object = Activator.CreateInstance(gv.talderexSwitch("6519", "galreniaPostingMethods"))
            Assert.True(posting.invoiceTrackingBulkPost())
            Assert.False(posting.invoiceTrackingBulkPost())
            Assert.Equal("Trial balancing (control accounts, regenerate): nothing pending to post; 1 balance rows regenerated",
                         posting.trialPostingAccounts("False,False"))
        Finally
            window.Close()
            loadSchema()
        End Try
    End Sub

    <Fact>
    Public Sub storedProcedureVariantGivesTheSameBalances()
        Dim codes() As String = {"0031", "0030", "6801", "SR01"}
        Dim shown As New Dictionary(Of String, List(Of String)) From {{"DISABLE", New List(Of String)}, {"ENABLE", New List(Of String)}}
        Dim after As New Dictionary(Of String, String)
        Dim window = loggedInWindow()
        Try
            For Each choice In {"DISABLE", "ENABLE"}
                loadSchema()
                ' Every row of group 0034 is set, so all the stored-procedure switches change
                ' together.
                sql("UPDATE talderex_curr.def_0034_defaults SET fldvalue = '" & choice & "' WHERE fldgroup = '0034'")
                For Each code In codes
                    shown(choice).Add(post(window, code))
                Next
                after(choice) = balances()
                shown(choice).Add(post(window, "J001"))
            Next
            ' balancesOfSeed reloads the schema, so after("DISABLE") must differ from the
            ' untouched seed, which shows the postings really changed something.
            Assert.NotEqual(after("DISABLE"), balancesOfSeed())
            Assert.Equal(after("DISABLE"), after("ENABLE"))
            ' Each of the first four ENABLE messages is the DISABLE message with " (stored
            ' procedure)" added, for the same codes in the same order.
            Assert.Equal(shown("DISABLE").Take(4).Select(Function(s) s & " (stored procedure)"), shown("ENABLE").Take(4))
            ' J001 (index 4) shows nothing with the switches off and a service posting with them
            ' on.
            Assert.Equal("", shown("DISABLE")(4))
            Assert.Equal("Service posting: posted 2 journal rows to 2 ledgers; 1 transactions fully posted (stored procedure)", shown("ENABLE")(4))
            ' booking posting follows its own setting, not the trial balance's
            loadSchema()
            sql("UPDATE talderex_curr.def_0034_defaults SET fldvalue = 'ENABLE' WHERE flddescription = 'Trial Balance Post SP'")
            ' Index 2 is the message 6801 gave in the DISABLE run, without the suffix.
            Assert.Equal(shown("DISABLE")(2), post(window, "6801"))
        Finally
            window.Close()
            loadSchema()
        End Try
    End Sub

    Private Function balancesOfSeed() As String
        loadSchema()
        Return balances()
    End Function
End Class
