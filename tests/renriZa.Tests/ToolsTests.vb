Imports System.IO
Imports MySql.Data.MySqlClient

''' <summary>
''' The tools assembly (code 6516): backups and restore, the defaults menus and the script run.
''' </summary>
<Collection("window")>
Public Class ToolsTests
    ''' <summary>
    ''' One variables instance serves every test; these tests use its talderexSwitch to resolve the
    ''' tools type by code 6516, and its talderexListObject to read ("=") or set ("+") a settings
    ''' value.
    ''' </summary>
    Private ReadOnly gv As New renriZaVariables

    ''' <summary>
    ''' Each call returns a new path under the system temp folder, named with a GUID in format "N"
    ''' (32 hex digits, no hyphens), so no two loop passes share a folder. The folder itself is not
    ''' created here.
    ''' </summary>
    Private Function tempFolder() As String
        Return Path.Combine(Path.GetTempPath(), "renriZa-" & Guid.NewGuid.ToString("N"))
    End Function

    ' backupFolder: the BackUp dialog's path, given with Yes; without it the dialog is cancelled.
    Private Sub clickMenu(ByVal window As talderexMdiParent, ByVal code As String, ByVal confirmation As String, Optional ByVal backupFolder As String = "")
        ' The click is simulated with a Label whose Tag carries the code twice: code "0032" gives
        ' fldId "0032" and fldValue "0,Enable,0032,". The function then handles each dialog that
        ' opens.
        answering(Sub() window.ClickHandler(New Label With {.Tag = New talderexRAFiles With {.fldId = code, .fldValue = "0,Enable," & code & ","}}, EventArgs.Empty),
                  Function(dialog)
                      If TypeOf dialog Is talderexMessage Then
                          ' A talderexMessage gets Yes when a folder was given and Cancel
                          ' otherwise. The folder text is filled in before the click, and the
                          ' click is posted with BeginInvoke so it runs from the dialog's own
                          ' message loop.
                          Dim button = CType(dialog.Controls.Find(If(backupFolder = "", "btnCancel", "btnYes"), True)(0), Button)
                          dialog.Controls.Find("backPathTxt_Border", True)(0).Text = backupFolder
                          button.Focus()
                          dialog.BeginInvoke(New Action(AddressOf button.PerformClick))
                      ElseIf Not typing(confirmation)(dialog) Then
                          dialog.Close() ' the folder dialog: Cancel
                      End If
                      Return True
                  End Function)
        ' The menu work runs on the window's _bw worker, so this loop pumps until the worker is
        ' idle. One more pump then lets queued updates, such as the status text, land before the
        ' caller asserts.
        While CType(field(window, "_bw"), ComponentModel.BackgroundWorker).IsBusy
            pump(5)
        End While
        pump(5)
    End Sub

    <Fact>
    Public Sub eachBackUpKindRestoresAChangedRow()
        freshSettings()
        Dim tools As Object = Activator.CreateInstance(gv.talderexSwitch("6516", "galreniaToolsMethods"))
        Const customer As String = "SELECT flddebtorname FROM pre_2025.mst_01_customer WHERE flddebtorid = '0101-000001'"
        Dim original As String = sql(customer)
        ' Each kind backs up, changes a row, restores and expects the original row back. DUMP and
        ' ENCRYPT name FY2026;FY2025 and report 2 databases; SECURE gives an empty list and
        ' reports 3. For example, DUMP builds "DUMP,FY2026;FY2025,<folder>".
        For Each kind In {"DUMP", "ENCRYPT", "SECURE"}
            Dim folder = tempFolder()
            Dim spec As String = kind & "," & If(kind = "SECURE", "", "FY2026;FY2025") & "," & folder
            Dim done As String = If(kind = "DUMP", tools.talderexBackUpDump(spec), If(kind = "ENCRYPT", tools.talderexBackUpAllDatabases(spec, Nothing), tools.talderexBackUpCopyFolder(spec)))
            Assert.Equal("BackUp done: " & If(kind = "SECURE", 3, 2) & " databases in " & folder, done)
            ' The change comes after the backup, so only the restore can bring the original name
            ' back.
            sql("UPDATE pre_2025.mst_01_customer SET flddebtorname = @v WHERE flddebtorid = '0101-000001'", "changed " & kind)
            Assert.StartsWith("Restore done: " & If(kind = "SECURE", 3, 2) & " databases", tools.talderexRestoreAllDatabases(folder))
            Assert.Equal(original, sql(customer))
            Directory.Delete(folder, True)
        Next
        ' from the menu: the dialog's choice is backed up, and a cancelled choice runs nothing
        Dim window = startMainWindow(), chosen = tempFolder()
        Try
            clickMenu(window, "0032", "confirm", chosen)
            Assert.Equal("BackUp done: 1 databases in " & chosen, window.tsbStatus.Text)
            Directory.Delete(chosen, True)
            ' No folder means Cancel. Since the earlier folder was deleted, its absence proves
            ' nothing was written.
            clickMenu(window, "0032", "confirm")
            Assert.False(Directory.Exists(chosen))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub defaultsMenusPutBackTheShippedValuesOnlyAfterConfirm()
        freshSettings()
        Dim window = startMainWindow()
        Try
            Const company As String = "SELECT fldvalue FROM talderex_curr.def_0034_defaults WHERE fldid = 'CompanyName'"
            Const shipped As String = "Talderex Trading LLC"
            ' Three settings are altered: the company name in the database, BackupPath in the
            ' initialize file (written to disk), and Barcode set to DISABLE in the client list.
            sql("UPDATE talderex_curr.def_0034_defaults SET fldvalue = @v WHERE fldid = 'CompanyName'", "Changed Ltd")
            gv.talderexListObject(renriZaVariables.mlistInitialize, "+", "Value;elsewhere", "talderexPath", "BackupPath")
            talderexRAFiles.talderexStreamWrite(gv.talderexFileName("initialize", 1, 2, "", ""), renriZaVariables.mlistInitialize)
            gv.talderexListObject(renriZaVariables.dlistClient, "+", "Value;DISABLE", "Inventory", "Barcode")
            ' Answering "no" to each of the three menus must leave every change in place, as the
            ' next two asserts check.
            For Each code In {"0038", "9605", "9606"}
                clickMenu(window, code, "no")
            Next
            Assert.Equal("Changed Ltd", sql(company))
            Assert.Equal("elsewhere", gv.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "BackupPath"))
            ' After confirming, the shipped values return everywhere. The company name is restored
            ' both in the database and on the window label, and the initialize file matches the
            ' default copy byte for byte.
            For Each code In {"0038", "9605", "9606"}
                clickMenu(window, code, "confirm")
            Next
            Assert.Equal(shipped, sql(company))
            Assert.Equal(shipped, window.lblClientCompany.Text)
            Assert.Equal("backup", gv.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "BackupPath"))
            Assert.Equal(File.ReadAllText(Path.Combine(binPath, "settings", "default", "initialize.txt")), File.ReadAllText(gv.talderexFileName("initialize", 1, 2, "", "")))
            Assert.Equal("ENABLE", gv.talderexListObject(renriZaVariables.dlistClient, "=", "Value", "Inventory", "Barcode"))
        Finally
            window.Close()
        End Try
    End Sub

    <Fact>
    Public Sub runScriptExecutesItOrBacksUpWhatItNames()
        freshSettings()
        Dim scripts = Path.Combine(binPath, "tools"), backups = tempFolder()
        ' Scripts are read from the tools folder under binPath. BackupPath is pointed at a fresh
        ' temp folder before the window starts.
        Assert.Equal("tools", gv.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "ToolsPath"))
        gv.talderexListObject(renriZaVariables.mlistInitialize, "+", "Value;" & backups, "talderexPath", "BackupPath")
        Dim window = startMainWindow()
        Try
            ' A plain SQL line in scrypt.txt is executed by menu 0039.
            File.WriteAllText(Path.Combine(scripts, "scrypt.txt"), "UPDATE talderex_curr.def_0034_defaults SET fldvalue = 'by script' WHERE fldid = 'Telephone';")
            clickMenu(window, "0039", "confirm")
            Assert.Equal("by script", sql("SELECT fldvalue FROM talderex_curr.def_0034_defaults WHERE fldid = 'Telephone'"))
            ' A BACKUPDBS line instead dumps the named database into BackupPath. The test expects
            ' exactly one .sql file, whose name starts "pre_2025_".
            File.WriteAllText(Path.Combine(scripts, "scrypt.txt"), "BACKUPDBS;pre_2025")
            clickMenu(window, "0039", "confirm")
            Dim dumped = Directory.GetFiles(backups, "*.sql", SearchOption.AllDirectories)
            Assert.StartsWith("pre_2025_", Path.GetFileName(dumped.Single))
            Assert.Contains("CREATE TABLE `mst_01_customer`", File.ReadAllText(dumped.Single))
        Finally
            window.Close()
            ' The defaults are set back in Finally, so they are restored even when an assert
            ' fails.
            Activator.CreateInstance(gv.talderexSwitch("6516", "galreniaToolsMethods")).talderexDefaultSet()
            File.Delete(Path.Combine(scripts, "scrypt.txt"))
            If Directory.Exists(backups) Then Directory.Delete(backups, True)
        End Try
    End Sub
End Class
