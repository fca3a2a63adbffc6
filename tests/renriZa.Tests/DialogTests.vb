Imports System.IO

''' <summary>
''' The talderexMessage modes, opened as their callers open them (or by a short driver for the
''' module forms' modes), and the report display: shown on a module form or printed.
''' </summary>
<Collection("window")>
Public Class DialogTests
    ' A handler doing one step a tick on the talderexMessage dialog; done after the last step.
    Private Function stepping(ParamArray steps() As Action(Of Form)) As Func(Of Form, Boolean)
        ' n lives in the closure, so it counts the ticks across calls and picks the next step.
        Dim n As Integer = 0
        Return Function(d)
                   ' Ticks for other forms, or while a message box is open, do nothing and count
                   ' as not done, so steps wait until the box has been answered.
                   If Not TypeOf d Is talderexMessage OrElse Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType.Name = "MessageBoxForm") Then Return False
                   n += 1
                   Try
                       steps(n - 1)(d)
                   Catch
                       ' Closing the dialog ends its ShowDialog, so the exception reaches the test
                       ' rather than leaving the dialog open.
                       d.Close() ' not left open for the next test
                       Throw
                   End Try
                   Return n = steps.Length
               End Function
    End Function

    Private Function find(ByVal d As Form, ByVal name As String) As Control
        Return d.Controls.Find(name, True)(0)
    End Function

    ' As a user: focus the button, then click it once the timer's tick has returned.
    Private Sub press(ByVal d As Form, ByVal name As String)
        Dim button = CType(find(d, name), Button)
        ' Focusing first lets the box that had focus lose it, so its LostFocus handling runs
        ' before the click, as with a user.
        button.Focus()
        d.BeginInvoke(New Action(AddressOf button.PerformClick))
    End Sub

    ' A user's click on a check box.
    Private Sub tick(ByVal d As Form, ByVal name As String)
        ' OnClick, rather than setting Checked, toggles the box and runs its Click handlers as a
        ' user's click does.
        invoke(find(d, name), "OnClick", EventArgs.Empty)
    End Sub

    ' Types into a box and leaves it, so its LostFocus runs.
    Private Sub typeInto(ByVal d As Form, ByVal name As String, ByVal text As String)
        Dim box = find(d, name)
        box.Focus()
        box.Text = text
        ' Moving focus to Cancel is what makes the box lose focus.
        CType(d, talderexMessage).btnCancel.Focus()
    End Sub

    Private Function run(ByVal dialog As talderexMessage, ByVal answer As Func(Of Form, Boolean), Optional ByRef shown As List(Of String) = Nothing) As String
        Dim result As DialogResult
        ' The dialog is shown modally over the main window while answering feeds each tick to the
        ' handler; shown gets the message box texts seen.
        shown = answering(Sub() result = dialog.ShowDialog(renriZaVariables.mdiParentForm), answer)
        ' Gives the dialog result, then the dialog's result strings joined with "|".
        Return result.ToString & ":" & String.Join("|", dialog.talderexMsgString)
    End Function

    <Fact>
    Public Sub indexGivesTheChosenAccountsAndPostingKind()
        Dim window = loggedInWindow()
        Try
            ' Untouched, both choices come back as True.
            Assert.Equal("Yes:True|True", run(New talderexMessage("Index", "0030"), stepping(Sub(d) press(d, "btnYes"))))
            Assert.Equal("Yes:False|False", run(New talderexMessage("Index", "0030"), stepping(Sub(d)
                    CType(find(d, "cashButton2"), RadioButton).PerformClick()
                    CType(find(d, "postButton2"), RadioButton).PerformClick()
                    press(d, "btnYes")
                End Sub)))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub backUpGivesTypeYearsAndPath()
        Dim window = loggedInWindow()
        Try
            Dim years As String = ""
            ' The default type is DUMP; checking the last year box adds the previous year after
            ' the current one.
            Assert.Equal("Yes:DUMP|FY2026;FY2025|/tmp/bk", run(New talderexMessage("BackUp", "0032"), stepping(Sub(d)
                    Dim boxes = find(d, "backYearPnl_Highlight").Controls.OfType(Of CheckBox)
                    years = String.Join(",", boxes.Select(Function(b) b.Text & "=" & b.Checked))
                    boxes.Last.Checked = True
                    find(d, "backPathTxt_Border").Text = "/tmp/bk"
                    press(d, "btnYes")
                End Sub)))
            ' Only the current year is checked when the dialog opens.
            Assert.Equal("Current Year=True,Previous 2025=False", years)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub backUpStaysOpenUntilTypeYearAndPathAreGivenButCloneNeedsNoYear()
        Dim window = loggedInWindow()
        Try
            Dim errors As New List(Of String)
            ' Each noteError runs as its own tick after a press, so it reads the error the press
            ' left on the Yes button.
            Dim noteError As Action(Of Form) = Sub(d) errors.Add(window.ep1.GetError(CType(d, talderexMessage).btnYes))
            Dim result = run(New talderexMessage("BackUp", "0032"), stepping(
                Sub(d) press(d, "btnYes"), noteError,
                Sub(d)
                    find(d, "backYearPnl_Highlight").Controls.OfType(Of CheckBox).First.Checked = False
                    find(d, "backPathTxt_Border").Text = "/tmp/bk"
                    press(d, "btnYes")
                End Sub, noteError,
                Sub(d)
                    CType(find(d, "backupTypeButton1"), RadioButton).Checked = False
                    press(d, "btnYes")
                End Sub, noteError,
                Sub(d)
                    ' The third backup type hides the year panel, so the press succeeds with no
                    ' year and an empty years part.
                    CType(find(d, "backupTypeButton3"), RadioButton).PerformClick()
                    errors.Add("years shown: " & find(d, "backYearPnl_Highlight").Visible)
                    press(d, "btnYes")
                End Sub))
            Assert.Equal({"Select Location to BackUp!", "Select Year to BackUp!", "Invalid BackUp Type!", "years shown: False"}, errors)
            Assert.Equal("Yes:SECURE||/tmp/bk", result)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub loginSwitchesToAnotherUsersMenus()
        Dim window = loggedInWindow()
        Try
            Dim adminMenus = window.MenuStrip1.Items.Count
            ' Logging in through menu 0036 as another user rebuilds the menu bar and the title.
            answering(Sub() clickMenu(window, "0036"), loginAs("clerk/clerk123"))
            Assert.Contains("clerk", window.Text)
            Assert.NotEqual(adminMenus, window.MenuStrip1.Items.Count)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub footNoteGivesTheEditedNotesAndPrintFlag()
        Dim window = loggedInWindow()
        Try
            ' Each note comes back in order after the code; ticking notePrintYN turns the print
            ' flag from "1" to "0".
            Assert.Equal("Yes:20|Thanks|Paid in full|Goods once sold|0", run(New talderexMessage("FootNote", "9001", "20", "Thanks", "Due in 30 days", "Goods once sold", "1"), stepping(Sub(d)
                    find(d, "noteTxt_2").Text = "Paid in full"
                    tick(d, "notePrintYN")
                    press(d, "btnYes")
                End Sub)))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub listingPrintClampsTheRangeAndAsksBeforeWideningIt()
        Dim window = loggedInWindow()
        Try
            Dim shown As List(Of String) = Nothing, clamped As String = ""
            ' The arguments are the listing kind, the current page range (3 to 5) and the page
            ' count (12).
            Dim result = run(New talderexMessage("ListingPrint", "9001", "Ledger", "3", "5", "12"), stepping(
                Sub(d)
                    CType(find(d, "repButton2"), RadioButton).PerformClick()
                    typeInto(d, "pgEnd", "20")
                    ' Each box is clamped when it loses focus: 20 falls to 12 and -4 rises to 1.
                    typeInto(d, "pgStart", "-4")
                    clamped = find(d, "pgStart").Text & "-" & find(d, "pgEnd").Text
                    press(d, "btnYes")
                End Sub,
                Sub(d)
                    ' A range of 4 to 5 does not go past the current pages, so this press closes
                    ' the dialog without a prompt.
                    typeInto(d, "pgStart", "4")
                    typeInto(d, "pgEnd", "5")
                    press(d, "btnYes")
                End Sub), shown)
            Assert.Equal("1-12", clamped)
            ' The box closed on the prompt is its Cancel: the dialog stayed open for a new range.
            Assert.Equal({"New Range selected, generate data?"}, shown)
            Assert.Equal("Yes:Pages|4|5|12", result)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub listingPrintOfAStatementOrTheCurrentPageNeverAsks()
        Dim window = loggedInWindow()
        Try
            Dim shown As List(Of String) = Nothing
            ' For a Statement even the full range 1 to 12 is accepted without a prompt.
            Assert.Equal("Yes:Pages|1|12|12", run(New talderexMessage("ListingPrint", "9001", "Statement", "3", "5", "12"), stepping(Sub(d)
                    CType(find(d, "repButton2"), RadioButton).PerformClick()
                    typeInto(d, "pgEnd", "12")
                    typeInto(d, "pgStart", "1")
                    press(d, "btnYes")
                End Sub), shown))
            Assert.Empty(shown)
            ' Pressing Yes at once gives the current page range unchanged.
            Assert.Equal("Yes:Current Page|3|5|12", run(New talderexMessage("ListingPrint", "9001", "Ledger", "3", "5", "12"), stepping(Sub(d) press(d, "btnYes")), shown))
            Assert.Empty(shown)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub printStyleListsTheClientsStylesAndSetsTheDefault()
        Dim window = loggedInWindow()
        Try
            Dim styles As String = ""
            ' The result is the chosen style's entry; ticking cBoxDefault writes that style as the
            ' default in Client.txt.
            Assert.Equal("Yes:SalesInvoiceA5.rpt,A5,0", run(New talderexMessage("PrintStyle", "20", "ReportGroup", ""), stepping(Sub(d)
                    Dim radios = d.Controls.Find("pnlComponents", True)(0).Controls.OfType(Of RadioButton)
                    styles = String.Join(",", radios.Select(Function(r) r.Text & "=" & r.Checked))
                    radios.Last.PerformClick()
                    tick(d, "cBoxDefault")
                    press(d, "btnYes")
                End Sub)))
            ' The client's styles are listed in order with the first one chosen.
            Assert.Equal("Invoice A4=True,Invoice A5=False", styles)
            Dim saved = File.ReadAllLines(Path.Combine(renriZaVariables.settingsPath, "Client.txt"))
            ' The chosen style now ends in 1 and the former default in 0, while a style of another
            ' report keeps its flag.
            Assert.Contains(saved, Function(l) l.EndsWith("Invoice A5" & vbTab & "SalesInvoiceA5.rpt,A5,1"))
            Assert.Contains(saved, Function(l) l.EndsWith("Invoice A4" & vbTab & "SalesInvoice.rpt,A4,0"))
            Assert.Contains(saved, Function(l) l.EndsWith("Purchase A4" & vbTab & "PurchaseInvoice.rpt,A4,1"))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub selectScryptShowsTheTableInAGridOverTheWindow()
        Dim window = loggedInWindow()
        Try
            Dim table As New DataTable
            table.Columns.Add("fldid")
            For Each id In {"A", "B", "C"}
                table.Rows.Add(id)
            Next
            Dim rows As Integer = 0, covered As Boolean
            ' Closed without a button, the dialog gives Cancel and no strings.
            Assert.Equal("Cancel:", run(New talderexMessage("SelectScrypt", table), stepping(Sub(d)
                    Dim grid = d.Controls.OfType(Of DataGridView).Single
                    rows = grid.Rows.Cast(Of DataGridViewRow).Count(Function(r) Not r.IsNewRow)
                    ' The grid is at least as wide as the main window, so it covers it.
                    covered = grid.Width >= window.Width
                    d.Close()
                End Sub)))
            Assert.Equal(3, rows)
            Assert.True(covered)
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub webStyleGivesTheUploadChoiceAndWebStyleNextShowsItsMessage()
        Dim window = loggedInWindow()
        Try
            ' Choosing the second option with the box ticked gives both strings.
            Assert.Equal("Yes:Upload Pending|Upload Images", run(New talderexMessage("WebStyle", "9001"), stepping(Sub(d)
                    CType(find(d, "repButton2"), RadioButton).PerformClick()
                    tick(d, "cBoxDefault")
                    press(d, "btnYes")
                End Sub)))
            Dim label As String = ""
            Assert.Equal("Yes:", run(New talderexMessage("WebStyleNext", "9001", "Uploaded 3 items"), stepping(Sub(d)
                    label = find(d, "noteLbl").Text
                    press(d, "btnYes")
                End Sub)))
            Assert.Equal("Uploaded 3 items", label)
        Finally
            window.Close()
        End Try
    End Sub

    ' A report file (title, table, columns) and a data set of three invoices.
    Private Function sampleReport(ByVal name As String, ByRef data As DataSet) As String
        Dim file = Path.Combine(renriZaVariables.settingsPath, name & ".rpt")
        ' The report's lines are its title, the table it reads and the columns it shows.
        IO.File.WriteAllLines(file, {"Sales Invoices", "invoices", "mtno,amount"})
        data = New DataSet
        Dim table = data.Tables.Add("invoices")
        table.Columns.Add("mtno")
        table.Columns.Add("customer")
        table.Columns.Add("amount", GetType(Decimal))
        table.Rows.Add("2001-000001", "Acme", 100.5D)
        table.Rows.Add("2001-000002", "Bolt", 20D)
        ' The amounts add up to 100.5 + 20 + 7.25 = 127.75, the total the viewer must show.
        table.Rows.Add("2001-000003", "Acme", 7.25D)
        Return file
    End Function

    Private Function moduleForm(ByVal window As talderexMdiParent) As Form
        ' The empty form is made an MDI child of the main window and pumped once, so reports have
        ' a module form to show on.
        Dim child As New Form With {.MdiParent = window}
        child.Show()
        pump()
        Return child
    End Function

    <Fact>
    Public Sub aReportIsShownOnTheFormUntilItsCloseButton()
        Dim window = loggedInWindow()
        Try
            Dim data As DataSet = Nothing, child = moduleForm(window)
            ' The window's default member takes the report file, the data and the form, and
            ' returns True when the report is shown.
            Assert.True(window(sampleReport("Ledger", data), data, child))
            Dim viewer = child.Controls.OfType(Of CrystalDecisions.Windows.Forms.CrystalReportViewer).Single
            Dim text = viewer.Controls.OfType(Of TextBox).Single.Text
            Assert.Contains("Sales Invoices", text)
            Assert.Contains("2001-000003", text)
            Assert.Contains("Total", text)
            Assert.Contains("127.75", text)
            ' customer is not in the report's column list, so its values do not appear even though
            ' their rows do.
            Assert.DoesNotContain("Bolt", text)
            viewer.Controls.OfType(Of ToolStrip).Single.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Close").PerformClick()
            ' The Close button removes the viewer from the form.
            Assert.Empty(child.Controls.OfType(Of CrystalDecisions.Windows.Forms.CrystalReportViewer))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub aReportIsPrintedOnThePrinterOfItsRepPrinterEntry()
        Dim window = loggedInWindow()
        Try
            Dim pdfFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), "PDF")
            ' Files already in ~/PDF are noted, so the new job's file can be told apart.
            Dim old = If(Directory.Exists(pdfFolder), Directory.GetFiles(pdfFolder), {})
            Dim data As DataSet = Nothing
            ' The report's entry names the PDF printer, which is used in place of the printer
            ' argument.
            Assert.True(window(sampleReport("SalesInvoice", data), data, moduleForm(window), "NoSuchPrinter", False))
            Dim report As Object = field(window, "myReport")
            Assert.Equal("PDF", report.PrintOptions.PrinterName)
            Assert.Contains("2001-000002", report.LastPrintedText)
            ' cups-pdf writes the job into ~/PDF.
            For i = 1 To 100
                If Directory.Exists(pdfFolder) AndAlso Directory.GetFiles(pdfFolder).Length > old.Length Then Exit For
                pump(10)
            Next
            Dim made = Directory.GetFiles(pdfFolder).Except(old).ToArray
            Assert.Single(made)
            ' The job's file is removed, so later runs start with the same folder contents.
            File.Delete(made(0))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub thePrinterArgumentServesReportsWithoutAnEntryAndAMissingFileIsReported()
        Dim window = loggedInWindow()
        Try
            Dim data As DataSet = Nothing, child = moduleForm(window), file = sampleReport("Ledger", data)
            ' A report without a printer entry takes the argument, and "pdf" gives the PDF
            ' printer.
            Assert.True(window(file, data, child, "pdf"))
            Assert.Equal("PDF", field(window, "myReport").PrintOptions.PrinterName)
            Assert.True(window(file, data, child, "NoSuchPrinter"))
            ' A printer that does not exist leaves the printer name empty, yet the report is still
            ' shown.
            Assert.Equal("", field(window, "myReport").PrintOptions.PrinterName)
            ' A missing report file returns False and shows the failure in the status bar.
            Assert.False(window(file & ".gone", data, child, Nothing, False))
            Assert.Contains("Report file not found", window.tsbStatus.Text)
        Finally
            window.Close()
        End Try
    End Sub
End Class
