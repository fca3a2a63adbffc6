' Stand-in for the tools assembly (code 6516, galreniaTools.dll) of the larger program, which is not
' part of this source. It does the plain work of the main window's tools menus: backups and restores
' handed to the mariadb-client programs, the script run, and the defaults table and the terminal and
' client settings put back to the shipped copies.
Imports System.Diagnostics
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient

Public Class galreniaToolsMethods
    Private ReadOnly gv As New renriZaVariables
    ' A backup file is <database>_<yyyyMMddHHmmss>.sql, or .enc when encrypted.
    Private Shared ReadOnly backupName As New Regex("^(.+)_(\d{14})\.(sql|enc)$", RegexOptions.IgnoreCase)

    Public Sub New()
    End Sub

    ''' <summary>ENCRYPT,years,path: each chosen year's database dumped, encrypted with CKValue.</summary>
    Public Function talderexBackUpAllDatabases(ByVal spec As String, ByVal x As Object) As String
        Return backUp(spec, "enc")
    End Function

    ''' <summary>SECURE,,path: the system database and every year's, each in a new folder of its own.</summary>
    Public Function talderexBackUpCopyFolder(ByVal spec As String) As String
        Return backUp(spec, "clone")
    End Function

    ''' <summary>DUMP,years,path: each chosen year's database dumped into the folder.</summary>
    Public Function talderexBackUpDump(ByVal spec As String) As String
        Return backUp(spec, "sql")
    End Function

    Private Function backUp(ByVal spec As String, ByVal kind As String) As String
        Try
            Dim parts() As String = spec.Split(","c)
            Dim folder As String = String.Join(",", parts.Skip(2)).Trim ' a path may hold commas
            If folder.Length = 0 Then Return status("BackUp failed: no folder chosen")
            Dim names As List(Of String) = yearDatabases(If(kind = "clone", Nothing, parts(1).Split(";"c)))
            If kind = "clone" Then names.Insert(0, gv.talderexDatabaseName("talderex", False, ""))
            Dim stamp As String = Now.ToString("yyyyMMddHHmmss")
            For Each db In names
                status("BackUp " & db)
                Dim target As String = If(kind = "clone", Path.Combine(folder, db & "_" & stamp), folder)
                Directory.CreateDirectory(target)
                dump(Path.Combine(target, db & "_" & stamp & If(kind = "enc", ".enc", ".sql")), kind = "enc", "--databases", db)
            Next
            Return status("BackUp done: " & names.Count & " databases in " & folder)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return status("BackUp failed: " & ex.Message)
        End Try
    End Function

    ''' <summary>Loads the newest backup of each database found in the folder or one level below it.</summary>
    Public Function talderexRestoreAllDatabases(ByVal folder As String) As String
        Try
            Dim found = Directory.GetFiles(folder).Concat(Directory.GetDirectories(folder).SelectMany(AddressOf Directory.GetFiles)).
                Select(Function(f) New With {.file = f, .m = backupName.Match(Path.GetFileName(f))}).Where(Function(x) x.m.Success).
                GroupBy(Function(x) x.m.Groups(1).Value).Select(Function(g) g.OrderBy(Function(x) x.m.Groups(2).Value).Last).ToList
            If found.Count = 0 Then Return status("Restore: no backup found in " & folder)
            For Each bk In found
                Dim db As String = bk.m.Groups(1).Value.Replace("`", "``")
                status("Restore " & db)
                Dim text As String = If(bk.m.Groups(3).Value.ToLower = "enc", crypt.DecryptData(File.ReadAllText(bk.file)), File.ReadAllText(bk.file, Encoding.UTF8))
                runSql("", "CREATE DATABASE IF NOT EXISTS `" & db & "`; USE `" & db & "`;" & vbLf & text)
            Next
            Return status("Restore done: " & found.Count & " databases from " & folder)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return status("Restore failed: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' With no text: runs scrypt.txt of ToolsPath on the system database, True when it ran. With a
    ''' folder (the script starts BACKUPDBS, BACKUPTABLES, BACKUPQUERY, BACKUPSTRUCTURE or BACKUPTRIGGER
    ''' and names what to back up after ";"): backs that up into the folder, giving the status text.
    ''' </summary>
    Public Function talderexExecuteFile(ByVal text As String) As Object
        Try
            If String.IsNullOrEmpty(text) Then
                If Not File.Exists(scriptFile) Then Return False
                runSql(gv.talderexDatabaseName("talderex", False, ""), File.ReadAllText(scriptFile))
                status("Script done: " & scriptFile)
                Return True
            End If
            Dim tokens = File.ReadAllText(scriptFile).Split(";"c).Select(Function(t) t.Trim).Where(Function(t) t.Length > 0).ToList
            Dim kind As String = tokens(0).ToUpper
            tokens.RemoveAt(0)
            Directory.CreateDirectory(text)
            Dim stamp As String = Now.ToString("yyyyMMddHHmmss"), year As String = renriZaVariables.galreniaDictionary("databaseYear")
            Select Case kind
                Case "BACKUPTABLES" ' db.table, or table of the current year
                    For Each g In tokens.GroupBy(Function(t) If(t.Contains("."), t.Split("."c)(0), year), Function(t) t.Split("."c).Last)
                        dump(Path.Combine(text, g.Key & "_" & stamp & ".sql"), False, New String() {g.Key}.Concat(g).ToArray)
                    Next
                Case "BACKUPQUERY" ' each query's rows, tab-separated
                    For i = 0 To tokens.Count - 1
                        File.WriteAllText(Path.Combine(text, "query" & (i + 1) & ".txt"), runSql(year, tokens(i), "--batch"))
                    Next
                Case Else ' the databases named, or the system and current year's
                    If tokens.Count = 0 Then tokens.AddRange({gv.talderexDatabaseName("talderex", False, ""), year})
                    Dim only() As String = If(kind = "BACKUPSTRUCTURE", {"--no-data"}, If(kind = "BACKUPTRIGGER", {"--no-data", "--no-create-info"}, New String() {}))
                    For Each db In tokens.Distinct
                        status("BackUp " & db)
                        Dim name As String = If(only.Length = 0, db & "_" & stamp, db & "." & kind.Substring(6).ToLower) & ".sql"
                        dump(Path.Combine(text, name), False, only.Concat({"--databases", db}).ToArray)
                    Next
            End Select
            Return status("BackUp done: " & kind & " into " & text)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            status("Script failed: " & ex.Message)
            Return If(String.IsNullOrEmpty(text), CObj(False), "BackUp failed: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' The defaults table back to the shipped rows, those sql/schema.sql inserts into this year's
    ''' database; then read again.
    ''' </summary>
    Public Function talderexDefaultSet() As Boolean
        Try
            Dim table As String = gv.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0034", "", "TableDefaults", "", "")
            Dim db As String = gv.talderexDatabaseName(table.Split("_"c)(0), False, "")
            Dim schema As String = File.ReadAllText(Path.Combine(programFolder, "sql", "schema.sql"))
            Dim block As String = Regex.Match(schema, "^USE `" & Regex.Escape(db) & "`;(.*?)(?=^USE `|\z)", RegexOptions.Singleline Or RegexOptions.Multiline).Groups(1).Value
            Dim rows = Regex.Matches(block, "^INSERT INTO `?" & Regex.Escape(table) & "\b.*?;[ \t]*$", RegexOptions.Singleline Or RegexOptions.Multiline).Cast(Of Match).Select(Function(m) m.Value).ToList
            Dim sql As String = "DELETE FROM `" & table & "`;" & vbLf & String.Join(vbLf, rows)
            runSql(db, "START TRANSACTION;" & vbLf & sql & vbLf & "COMMIT;")
            Using conn = gv.talderexDbsConnection(False), adapter As New MySqlDataAdapter("SELECT * FROM `" & db & "`.`" & table & "` ORDER BY mautono", conn)
                Dim fresh As New DataTable
                adapter.Fill(fresh)
                renriZaVariables.defaultTbl = fresh
            End Using
            Dim window = renriZaVariables.mdiParentForm
            If window IsNot Nothing AndAlso Not window.IsDisposed AndAlso Not window.InvokeRequired Then window.setClientDtails()
            status("Defaults set")
            Return True
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        End Try
    End Function

    ''' <summary>The terminal's settings file back to the shipped copy, read again.</summary>
    Public Function talderexTerminalDefaults() As Boolean
        If Not shippedSettings("initialize", renriZaVariables.mlistInitialize) Then Return False
        renriZaVariables.galreniaDictionary("counterNo") = setting("talderexPath", "CounterNo")
        Return True
    End Function

    ''' <summary>The client's settings file back to the shipped copy, read again.</summary>
    Public Function talderexClientDefaults() As Boolean
        Return shippedSettings("Client", renriZaVariables.dlistClient)
    End Function

    ''' <summary>Copies settings/default/&lt;file&gt; beside the program over the settings file and reloads the list in place.</summary>
    Private Function shippedSettings(ByVal fileType As String, ByRef list As List(Of talderexRAFiles)) As Boolean
        Try
            Dim target As String = gv.talderexFileName(fileType, 1, 2, "", "")
            File.Copy(Path.Combine(programFolder, "settings", "default", Path.GetFileName(target)), target, True)
            Dim fresh As List(Of talderexRAFiles) = talderexRAFiles.talderexStreamRead(target)
            If list Is Nothing Then list = New List(Of talderexRAFiles)
            list.Clear()
            list.AddRange(fresh)
            status("Settings " & fileType & " set to the shipped copy")
            Return True
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        End Try
    End Function

    Private Function setting(ByVal group As String, ByVal id As String) As String
        Return gv.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", group, id, "", "", "")
    End Function

    Private Function status(ByVal text As String) As String
        renriZaVariables.galreniaDictionary("statusString") = text
        Return text
    End Function

    Private ReadOnly Property programFolder As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    Private ReadOnly Property scriptFile As String
        Get
            Return Path.Combine(setting("talderexPath", "ToolsPath"), "scrypt.txt")
        End Get
    End Property

    Private ReadOnly Property crypt As talderexCrypt
        Get
            Return New talderexCrypt(gv.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", ""))
        End Get
    End Property

    ''' <summary>The databases of the company's years whose ids are given (Nothing: every year).</summary>
    Private Function yearDatabases(ByVal years() As String) As List(Of String)
        Dim table As String = gv.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear", "", "")
        Dim company As String = ""
        renriZaVariables.galreniaDictionary.TryGetValue("companyId", company)
        Dim names As New List(Of String)
        Using conn As MySqlConnection = gv.talderexDbsConnection(False), cmd As New MySqlCommand("SELECT fldid, fldvalue FROM `" & table & "` WHERE fldtype = @company OR @company = '' ORDER BY mautono", conn)
            conn.Open()
            cmd.Parameters.AddWithValue("@company", If(company, ""))
            Using reader = cmd.ExecuteReader
                While reader.Read
                    If years IsNot Nothing AndAlso Not years.Contains(reader("fldid").ToString) Then Continue While
                    Dim yearText As String = reader("fldvalue").ToString ' the main window's rule for the database name
                    Dim db As String = If(yearText.ToLower = "current year", "talderex_curr", yearText.Substring(0, 3).ToLower & "_" & yearText.Split(" "c)(1).Trim)
                    If Not names.Contains(db) Then names.Add(db)
                End While
            End Using
        End Using
        Return names
    End Function

    Private Sub dump(ByVal file As String, ByVal encrypt As Boolean, ParamArray args() As String)
        Dim all As New List(Of String) From {"--single-transaction", "--routines"}
        If Not encrypt Then all.Add("--result-file=" & file)
        Dim text As String = client({"mariadb-dump", "mysqldump"}, all.Concat(args), Nothing)
        If encrypt Then IO.File.WriteAllText(file, crypt.EncryptData(text))
    End Sub

    Private Function runSql(ByVal db As String, ByVal sql As String, ParamArray args() As String) As String
        Return client({"mariadb", "mysql"}, args.Concat(If(db.Length > 0, {"--database=" & db}, New String() {})), New UTF8Encoding(False).GetBytes(sql))
    End Function

    ''' <summary>Runs a client program against the settings' host: its output, or an exception with its error.</summary>
    Private Function client(ByVal tools() As String, ByVal args As IEnumerable(Of String), ByVal input() As Byte) As String
        Dim host As String = setting("talderexDbsHost", "Server"), port As String = setting("talderexDbsHost", "Port")
        Dim all As New List(Of String) From {"--protocol=TCP", "--host=" & If(host.Length > 0, host, "localhost"), "--user=" & setting("talderexDbsHost", "UserId"), "--default-character-set=utf8mb4"}
        If port.Length > 0 Then all.Add("--port=" & port)
        all.AddRange(args)
        Dim line As String = String.Join(" ", all.Select(Function(a) If(a.IndexOfAny({" "c, """"c, vbTab(0)}) < 0, a, """" & a.Replace("""", "\""") & """")))
        For Each tool In tools
            Dim info As New ProcessStartInfo(tool, line) With {.UseShellExecute = False, .CreateNoWindow = True, .RedirectStandardInput = True,
                .RedirectStandardOutput = True, .RedirectStandardError = True, .StandardOutputEncoding = Encoding.UTF8, .StandardErrorEncoding = Encoding.UTF8}
            info.EnvironmentVariables("MYSQL_PWD") = setting("talderexDbsHost", "Password") ' kept off the command line
            Dim p As Process
            Try
                p = Process.Start(info)
            Catch ex As ComponentModel.Win32Exception
                Continue For ' not installed under this name
            End Try
            Using p
                Dim output = p.StandardOutput.ReadToEndAsync, errors = p.StandardError.ReadToEndAsync
                Try
                    If input IsNot Nothing Then p.StandardInput.BaseStream.Write(input, 0, input.Length)
                    p.StandardInput.Close()
                Catch ex As IOException ' the client stopped early; its exit code tells
                End Try
                p.WaitForExit()
                If p.ExitCode <> 0 Then Throw New Exception(tool & ": " & errors.Result.Trim)
                Return output.Result
            End Using
        Next
        Throw New FileNotFoundException("mariadb-client is not installed (" & tools(0) & ")")
    End Function
End Class
