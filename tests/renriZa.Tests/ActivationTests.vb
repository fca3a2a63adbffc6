Imports System.IO
Imports System.Net.Sockets
Imports MySql.Data.MySqlClient
Imports Microsoft.Win32
Imports vallaDex

''' <summary>
''' The activation panel, the licence checks and the UDP client/server (issue 7). Every check is
''' met only by files a test writes for a machine of its own (this machine's ids with the test's
''' settings folder as RootPath and a client id of its own), and internalCheck only meets rows a
''' test writes and removes.
''' </summary>
<Collection("window")>
Public Class ActivationTests
    Private ReadOnly gv As New renriZaVariables
    ''' <summary>
    ''' Holds the shared dictionary the code under test reads and writes, so entries such as
    ''' productId, startupString, systemType and InternalFlag set here steer that code, and its
    ''' results can be read back here.
    ''' </summary>
    Private ReadOnly dict As Dictionary(Of String, String) = renriZaVariables.galreniaDictionary

    ''' <summary>
    ''' Environment.SystemDirectory is "" under Mono, so the system and licence files are read from
    ''' the current folder: the test's own settings folder here.
    ''' </summary>
    Private Function ownMachine(ByRef client As String) As galreniaActivateItem
        Dim folder = freshSettings()
        ' Points the talderexPath RootPath entry at the fresh folder, so the checks only accept
        ' files made for this folder and not the shipped ones.
        gv.talderexListObject(renriZaVariables.mlistInitialize, "+", "Value;" & folder, "talderexPath", "RootPath")
        Environment.CurrentDirectory = folder
        ' Eight hex characters of a new GUID make the client id, so every call names its registry
        ' key and files differently from any earlier run.
        client = Guid.NewGuid.ToString("N").Substring(0, 8)
        ' sysPara fills in this machine's name and its five stable 16-digit ids, so the item
        ' matches what the checks compute for this machine.
        Dim item = New galreniaSystemPara().sysPara
        item.clientId = client & ";1"
        item.prodNo = "ZZ" & client
        Return item
    End Function

    ''' <summary>
    ''' The system and licence files hold two lines, and the checks compare both, so tests pass a
    ''' pair.
    ''' </summary>
    Private Function two(ByVal a As galreniaActivateItem, ByVal b As galreniaActivateItem) As List(Of galreniaActivateItem)
        Return New List(Of galreniaActivateItem) From {a, b}
    End Function

    <Fact>
    Public Sub validationWalksItsStepsWithFilesForAMachineOfItsOwn()
        Dim client As String = Nothing
        ' other is this machine's item with only procId changed, so a file of it fails the check
        ' on that id alone.
        Dim mine = ownMachine(client), other = New galreniaSystemPara().sysPara
        other.procId = "elsewhere"
        ' noToAlphabet turns the client id into the name that the registry key and the
        ' talderexsys_/talderexlic_ files carry.
        Dim act As New activateMethods, name = gv.noToAlphabet(client), regKey = "talderexreg_" & name & ".dat"
        Dim serverPath = gv.talderexFileName("activate", 2, 2, "talderex", "")
        Try
            ' With no server file yet, validation stops at its first step.
            Assert.Equal("Invalid", act.INFOsaisValidation())
            ' A file that does not parse as a list of lines counts the same as no file.
            File.WriteAllText(serverPath, "not a list")
            Assert.Equal("Invalid", act.INFOsaisValidation())
            ' A server file for this machine moves validation one step on, and it copies the
            ' file's prodNo into dict("productId").
            galreniaActivateItem.systemParaWrite(serverPath, two(mine, mine))
            Assert.Equal("PathFileOk", act.INFOsaisValidation())
            Assert.Equal(mine.prodNo, dict("productId"))
            Dim sysd As New galreniaSystemPara
            ' True starts the key anew and False adds a second line, so the registry holds both
            ' lines; with no sys file yet the status is unchanged.
            sysd.registryParaWrite(mine, regKey, True)
            sysd.registryParaWrite(mine, regKey, False)
            Assert.Equal("PathFileOk", act.INFOsaisValidation())
            ' A sys file whose procId differs gets as far as AllFilesOk but no further.
            galreniaActivateItem.systemParaWrite("talderexsys_" & name & ".dat", two(other, other))
            Assert.Equal("AllFilesOk", act.INFOsaisValidation())
            galreniaActivateItem.systemParaWrite("talderexsys_" & name & ".dat", two(mine, mine))
            Assert.Equal("ValidateClientWithServer", act.INFOsaisValidation())
            ' The file with index 1 is written here; the licence file's second line still differs,
            ' so the status stays at ValidateClientWithServer.
            galreniaActivateItem.systemParaWrite(gv.talderexFileName("activate", 1, 2, "talderex", ""), two(mine, mine))
            galreniaActivateItem.systemParaWrite("talderexlic_" & name & ".dat", two(mine, other))
            Assert.Equal("ValidateClientWithServer", act.INFOsaisValidation())
            ' Only when both licence lines match this machine does validation reach ServerOk.
            galreniaActivateItem.systemParaWrite("talderexlic_" & name & ".dat", two(mine, mine))
            Assert.Equal("ServerOk", act.INFOsaisValidation())
            ' The same files fail for the shipped RootPath.
            gv.talderexListObject(renriZaVariables.mlistInitialize, "+", "Value;.", "talderexPath", "RootPath")
            ' Under RootPath "." the files no longer belong to this machine's settings, and the
            ' status drops back to AllFilesOk.
            Assert.Equal("AllFilesOk", act.INFOsaisValidation())
        Finally
            ' False makes the delete quiet when the key was never written, so a failing step
            ' earlier still leaves cleanup working.
            Registry.CurrentUser.DeleteSubKeyTree("Software\" & regKey, False)
            ' Restores the folder that ownMachine changed, so later tests read files from the
            ' usual place.
            Environment.CurrentDirectory = binPath
        End Try
    End Sub

    <Fact>
    Public Sub systemParaKeepsTheMachinesLinesInTheRegistryAndInFiles()
        Dim folder = freshSettings()
        Dim sysd As New galreniaSystemPara, key = "talderexTest" & Guid.NewGuid.ToString("N")
        Dim a = sysd.sysPara, b = sysd.sysPara
        Assert.Equal(Environment.MachineName, a.systemName)
        ' The system path is the relative ".", not a full path.
        Assert.Equal(".", a.systemPath)
        For Each id In {a.procId, a.sigId, a.basId, a.tempId, a.regId}
            Assert.Matches("^[0-9A-F]{16}$", id)
        Next
        ' Two separate reads give the same ids, which is what lets a stored line match a later
        ' run.
        Assert.Equal({a.procId, a.sigId, a.basId, a.tempId, a.regId}, {b.procId, b.sigId, b.basId, b.tempId, b.regId})
        ' entryId is what tells b's line apart from a's when both are read back.
        b.entryId = "server line"
        Try
            ' A key that does not exist reads as Nothing, not as an empty list.
            Assert.Null(sysd.registryParaRead(key))
            sysd.registryParaWrite(a, key, True)
            sysd.registryParaWrite(b, key, False)
            Dim lines = sysd.registryParaRead(key)
            ' a was never given an entryId, so the first line reads back Nothing and the second
            ' "server line".
            Assert.Equal({Nothing, "server line"}, lines.Select(Function(x) x.entryId))
            Assert.Equal(a.sigId, lines(0).sigId)
            ' Writing with True replaces both earlier lines, leaving a single line.
            sysd.registryParaWrite(b, key, True)
            Assert.Equal("server line", sysd.registryParaRead(key).Single.entryId)
        Finally
            Registry.CurrentUser.DeleteSubKeyTree("Software\" & key, False)
        End Try
        Dim filePath = Path.Combine(folder, "lines.talderex")
        ' As with the registry, a missing file reads as Nothing.
        Assert.Null(galreniaActivateItem.systemParaRead(filePath))
        galreniaActivateItem.systemParaWrite(filePath, two(a, b))
        ' If takes entryId where it is set and procId otherwise, so line one gives a's procId and
        ' line two "server line".
        Assert.Equal({a.procId, "server line"}, galreniaActivateItem.systemParaRead(filePath).Select(Function(x) If(x.entryId, x.procId)))
    End Sub

    Private Function find(ByVal panel As Form, ByVal name As String) As Control
        ' Searches all nested controls; with no match the (0) index throws, so a renamed control
        ' fails the test there.
        Return panel.Controls.Find(name, True)(0)
    End Function

    ''' <summary>
    ''' A press and release of the left button, as the window system sends them.
    ''' </summary>
    Private Sub userClick(ByVal target As Control)
        ' WndProc is protected, so it is fetched by reflection on Control; Invoke still dispatches
        ' to the target's own override.
        Dim wndProc = GetType(Control).GetMethod("WndProc", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
        ' wParam 1 marks the left button as held; lParam puts y in the high 16 bits and x in the
        ' low ones, here the point (5,5) in the control.
        wndProc.Invoke(target, New Object() {Message.Create(target.Handle, &H201, New IntPtr(1), New IntPtr(5 << 16 Or 5))})
        wndProc.Invoke(target, New Object() {Message.Create(target.Handle, &H202, IntPtr.Zero, New IntPtr(5 << 16 Or 5))})
    End Sub

    <Fact>
    Public Sub thePanelConfiguresRunsValidatesAndCloses()
        Dim folder = freshSettings()
        Dim window = startMainWindow()
        Try
            ' The second tab's Tag carries the activation panel form that the tab shows.
            Dim panel = CType(window.TabForms.TabPages(1).Tag, galreniaActivate)
            Dim message = find(panel, "lblMessage"), submit = CType(find(panel, "btnSubmit"), Button), productBox = find(panel, "txtActivateProductId")
            ' invoke runs the private handler by name, as the link would.
            invoke(panel, "LLblActivateServer_Click", Nothing, EventArgs.Empty)
            Assert.Equal("Configure Application", find(panel, "lblHeading").Text)
            Assert.True(productBox.Visible)
            productBox.Text = "ZZ123"
            submit.PerformClick()
            ' Without a startup status, submitting reports an invalid configuration and disables
            ' the button.
            Assert.EndsWith("Invalid configuration status................", message.Text)
            Assert.False(submit.Enabled)
            ' A PathFileOk startup status with a stored product id switches the panel to
            ' reconfiguring: the heading, the Run caption and the product id change, and the box
            ' is hidden.
            dict("startupString") = "PathFileOk"
            dict("productId") = "ZZ456"
            invoke(panel, "LLblActivateServer_Click", Nothing, EventArgs.Empty)
            Assert.Equal({"Reconfigure Application", "Run", "ZZ456"}, {find(panel, "lblHeading").Text, submit.Text, productBox.Text})
            Assert.False(productBox.Visible)
            submit.PerformClick()
            Assert.EndsWith("Invalid configuration status................", message.Text)

            Dim validate = CType(find(panel, "btnValidate"), Button)
            invoke(panel, "LLblValidate_Click", Nothing, EventArgs.Empty)
            validate.PerformClick()
            ' With no server file, validation reports the "(new)" status.
            Assert.EndsWith("invalid Validate Status (new)  ................", message.Text)
            Dim stored = New galreniaSystemPara().sysPara
            stored.prodNo = "ZZ789"
            stored.clientId = "1;1"
            ' A server file for this machine, with clientId "1;1", takes validation past "(new)"
            ' to the clear step, which then fails.
            galreniaActivateItem.systemParaWrite(gv.talderexFileName("activate", 2, 2, "talderex", ""), two(stored, stored))
            invoke(panel, "LLblValidate_Click", Nothing, EventArgs.Empty)
            validate.PerformClick()
            Assert.EndsWith("Validate Clear Failed ................", message.Text)
            ' With the connection box checked, validating writes the request into the
            ' offline_server_path file in the settings folder.
            CType(find(panel, "chkboxConnection"), CheckBox).Checked = True
            invoke(panel, "LLblValidate_Click", Nothing, EventArgs.Empty)
            validate.PerformClick()
            ' The file is read as UTF-8 text and must carry the product id, the procId and the
            ' machine name as "name : value" lines.
            Dim offline = Text.Encoding.UTF8.GetString(File.ReadAllBytes(Path.Combine(folder, "offline_server_path.@#$")))
            Assert.Contains("ZZ789", offline)
            Assert.Contains("procId : " & stored.procId, offline)
            Assert.Contains("systemName : " & Environment.MachineName, offline)

            ' The close link is driven by real mouse messages rather than a call to its handler,
            ' so the link's own click handling runs.
            userClick(find(panel, "lnklblClose"))
            ' The close is only processed once the queued messages are pumped.
            pump()
            Assert.True(panel.IsDisposed)
            ' Closing the panel also removes its tab, leaving just the home tab.
            Assert.Equal("tabHome", window.TabForms.TabPages.Cast(Of TabPage).Single.Name)
        Finally
            window.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Runs the action and gives the text of the message box that the listener's thread shows
    ''' next, closing it on that thread.
    ''' </summary>
    Private Function listenerSays(ByVal action As Action) As String
        action()
        ' Polls for up to 500 pump passes, because the box appears on another thread some time
        ' after the action returns.
        For i = 1 To 500
            pump(1)
            ' The message box form is found by its type name among the open forms.
            Dim box = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.GetType.Name = "MessageBoxForm")
            If box Is Nothing Then Continue For
            ' BeginInvoke runs Close on the thread that owns the box, the listener's, which a
            ' direct call from here could not do.
            box.BeginInvoke(New MethodInvoker(AddressOf box.Close))
            ' Waits until the box has left OpenForms, so the next call does not find the same box
            ' again.
            For j = 1 To 200
                If Not Application.OpenForms.Cast(Of Form).Contains(box) Then Exit For
                pump(1)
            Next
            ' The text is read from the box's private field msgbox_text.
            Return CStr(field(box, "msgbox_text"))
        Next
        ' Nothing means no box appeared within the passes.
        Return Nothing
    End Function

    <Fact>
    Public Sub oneProcessPlaysClientAndServerOverUdp()
        freshSettings()
        ' Port 0 makes the system choose a free port; it is read and the socket closed so the
        ' program's listener can bind it.
        Dim free As New UdpClient(0)
        Dim port = CType(free.Client.LocalEndPoint, Net.IPEndPoint).Port
        free.Close()
        ' The program's appServer PortNo is set before the window starts, so its listener uses
        ' that port.
        gv.talderexListObject(renriZaVariables.mlistInitialize, "+", "Value;" & port, "appServer", "PortNo")
        Dim window = startMainWindow()
        Try
            Dim panel = window.TabForms.TabPages(1).Tag
            Dim request = Sub() invoke(panel, "LLblActivateClient_Click", Nothing, EventArgs.Empty)
            ' The request is refused while the system type is not SERVER, and refused again for
            ' activation once it is.
            Assert.Equal("Not a Server!", listenerSays(request))
            dict("systemType") = "SERVER"
            Assert.Equal("Cannot Activate Client!", listenerSays(request))
            ' The request is the machine name, "~ValidateClientWithServerRequest", then seventeen
            ' ",a~b" pieces, which the server cannot validate against any stored line.
            Dim validateRequest = Environment.MachineName & "~ValidateClientWithServerRequest" & String.Concat(Enumerable.Repeat(",a~b", 17))
            ' Sent to localhost, the request reaches this process's own listener, whose message
            ' box gives the answer.
            Assert.Equal("Validation with Server Failed!", listenerSays(Sub() Call New galreniaUDPClientServer().sendData(validateRequest, "localhost")))
        Finally
            window.Close()
        End Try
    End Sub

    Private Function sql(ByVal text As String, ParamArray values() As Object) As Object
        ' Using disposes the command and connection even when the query throws.
        Using conn = gv.talderexDbsConnection(False), cmd As New MySqlCommand(text, conn)
            For i = 0 To values.Length - 1
                ' Values bind in order as @p0, @p1 and so on, matching the names in the SQL text.
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            conn.Open()
            ' ExecuteScalar returns the first column of the first row, which is the count for
            ' SELECT COUNT(*).
            Return cmd.ExecuteScalar()
        End Using
    End Function

    <Fact>
    Public Sub internalCheckCountsTheVersionsTransactionsSinceTheRowsDate()
        freshSettings()
        Dim id = "ZZ" & Guid.NewGuid.ToString("N").Substring(0, 3), act As New activateMethods
        Dim types = {"20", "21", "22", "23", "24", "40", "41", "42"}, count = 0
        For Each trn In types
            ' For each transaction type, the TableMaster entry names its table, and the rows dated
            ' on or after the row's date are counted and summed.
            count += CInt(sql("SELECT COUNT(*) FROM talderex_curr." & gv.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", trn, "", "TableMaster") & " WHERE mdate >= @p0", "2026-02-01"))
        Next
        ' Needs some transactions, so that a stored count one higher is a real mismatch.
        Assert.True(count > 0)
        Try
            ' The row stores the id, the date, a count one above the real total, and deftype
            ' "0003".
            sql("INSERT INTO talderex_0000_settings VALUES (@p0, @p1, @p2, @p3)", id, "2026-02-01", count + 1, "0003")
            ' A count that disagrees makes the check fail and sets InternalFlag to "False".
            Assert.False(act.internalCheck(id & "-any"))
            Assert.Equal("False", dict("InternalFlag"))
            sql("UPDATE talderex_0000_settings SET defcount = @p1 WHERE defid = @p0", id, count)
            ' Listing every counted type in SkipTrntype makes the check count none of them, so it
            ' no longer matches the stored count.
            gv.talderexListObject(renriZaVariables.dlistClient, "+", "Value;" & String.Join(",", types), "0000", "", "", "", "SkipTrntype")
            Assert.False(act.internalCheck(id))
            gv.talderexListObject(renriZaVariables.dlistClient, "+", "Value;", "0000", "", "", "", "SkipTrntype")
            ' With nothing skipped and the count matching, the check passes and copies deftype
            ' into InternalValue.
            Assert.True(act.internalCheck(id))
            Assert.Equal({"True", "0003"}, {dict("InternalFlag"), dict("InternalValue")})
            sql("UPDATE talderex_0000_settings SET deftype = @p1 WHERE defid = @p0", id, "0099")
            ' An unrecognised deftype still passes, but sets InternalValue to "INVALID".
            Assert.True(act.internalCheck(id))
            Assert.Equal("INVALID", dict("InternalValue"))
            dict("versionName") = "QQ"
            dict("InternalValue") = ""
            ' With another versionName the check fails and leaves InternalValue as it was.
            Assert.False(act.internalCheck(id))
            Assert.Equal("", dict("InternalValue"))
        Finally
            sql("DELETE FROM talderex_0000_settings WHERE defid = @p0", id)
        End Try
    End Sub

    <Fact>
    Public Sub theProgramHonoursTheInternalValue()
        Dim window = loggedInWindow()
        Dim id = "ZZ" & Guid.NewGuid.ToString("N").Substring(0, 3), act As New activateMethods, db As New talderexDatabaseTools
        Dim change = "UPDATE talderex_0000_settings SET defcount = defcount + 1 WHERE defid = '" & id & "'"
        Dim countNow = Function() CInt(sql("SELECT defcount FROM talderex_0000_settings WHERE defid = @p0", id))
        Try
            ' A row dated ahead with a count of 0 matches, since no transactions fall on or after
            ' its date.
            sql("INSERT INTO talderex_0000_settings VALUES (@p0, @p1, 0, @p2)", id, "2099-01-01", "0003")
            Assert.True(act.internalCheck(id))
            ' Under deftype "0003" the menu still opens with no message shown.
            Assert.Empty(answering(Sub() clickMenu(window, "0023")))
            sql("UPDATE talderex_0000_settings SET deftype = @p1 WHERE defid = @p0", id, "0006")
            act.internalCheck(id)
            ' Under "0006" the update is not carried out and 0 rows are reported, without a
            ' message.
            Assert.Equal(0, db.talderexExecuteSQL(change))
            sql("UPDATE talderex_0000_settings SET deftype = @p1 WHERE defid = @p0", id, "0008")
            act.internalCheck(id)
            Dim result = -1
            ' Under "0008" the update shows this message, returns 0 and leaves defcount unchanged.
            Assert.Equal({"Wait on the Database Engine recovery handle failed"}, answering(Sub() result = db.talderexExecuteSQL(change)))
            Assert.Equal({0, 0}, {result, countNow()})
            ' Once InternalFlag is "False" the stored deftype no longer blocks updates, and the
            ' row's count rises to 1.
            dict("InternalFlag") = "False"
            Assert.Equal(1, db.talderexExecuteSQL(change))
            Assert.Equal(1, countNow())
        Finally
            sql("DELETE FROM talderex_0000_settings WHERE defid = @p0", id)
            window.Close()
        End Try
    End Sub
End Class
