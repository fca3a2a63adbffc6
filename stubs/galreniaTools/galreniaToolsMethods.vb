' Stand-in for the tools assembly (code 6516, galreniaTools.dll) of the larger program, which is not
' part of this source. It does the plain work the main window's tools menus ask for: backups and
' restores handed to the mariadb-client programs (mariadb-dump / mariadb), the script run, and
' putting the defaults table and the terminal and client settings back to the shipped copies.
Imports System.Diagnostics
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient

Public Class galreniaToolsMethods
    Private ReadOnly gv As New renriZaVariables
    Private Shared ReadOnly dumpTools() As String = {"mariadb-dump", "mysqldump"}
    Private Shared ReadOnly sqlTools() As String = {"mariadb", "mysql"}
    ' Backup files are named <database>_<yyyyMMddHHmmss>.sql (plain) or .enc (encrypted).
    Private Shared ReadOnly backupName As New Regex("^(.+)_(\d{14})\.(sql|enc)$", RegexOptions.IgnoreCase)

    Public Sub New()
    End Sub

    ''' <summary>ENCRYPT,years,path: each chosen year's database, dumped and encrypted with CKValue.</summary>
    Public Function talderexBackUpAllDatabases(ByVal spec As String, ByVal x As Object) As String
        Return backUp(spec, "enc")
    End Function

    ''' <summary>SECURE,,path: the system database and every year's database, each in a new folder of its own.</summary>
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
            Dim folder As String = If(parts.Length > 2, localPath(String.Join(",", parts.Skip(2)).Trim), "")
            If folder.Length = 0 Then Return status("BackUp failed: no folder given")
            Dim names As List(Of String) = yearDatabases(If(kind = "clone", Nothing, parts(1).Split(";"c)))
            If kind = "clone" Then names.Insert(0, systemDatabase())
            Dim stamp As String = Now.ToString("yyyyMMddHHmmss")
            For Each db In names.Distinct
                status("BackUp " & db)
                Dim target As String = If(kind = "clone", Path.Combine(folder, db & "_" & stamp), folder)
                Directory.CreateDirectory(target)
                dump(Path.Combine(target, db & "_" & stamp & If(kind = "enc", ".enc", ".sql")), kind = "enc", "--databases", db)
            Next
            Return status("BackUp done: " & names.Distinct.Count & " databases in " & folder)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return status("BackUp failed: " & ex.Message)
        End Try
    End Function

    ''' <summary>Loads the newest backup of each database found in the folder or its subfolders.</summary>
    Public Function talderexRestoreAllDatabases(ByVal folder As String) As String
        Try
            folder = localPath(folder)
            Dim found = Directory.GetFiles(folder).Concat(Directory.GetDirectories(folder).SelectMany(Function(d) Directory.GetFiles(d))).
                Where(Function(f) backupName.IsMatch(Path.GetFileName(f))).
                GroupBy(Function(f) backupName.Match(Path.GetFileName(f)).Groups(1).Value).
                Select(Function(g) g.OrderBy(Function(f) backupName.Match(Path.GetFileName(f)).Groups(2).Value).Last).ToList
            If found.Count = 0 Then Return status("Restore: no backup found in " & folder)
            For Each f In found
                Dim db As String = backupName.Match(Path.GetFileName(f)).Groups(1).Value
                status("Restore " & db)
                Dim text As String = If(f.EndsWith(".enc", StringComparison.OrdinalIgnoreCase), crypt.DecryptData(File.ReadAllText(f)), File.ReadAllText(f, Encoding.UTF8))
                runSql("", "CREATE DATABASE IF NOT EXISTS `" & db.Replace("`", "``") & "`; USE `" & db.Replace("`", "``") & "`;" & vbLf & text)
            Next
            Return status("Restore done: " & found.Count & " databases from " & folder)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return status("Restore failed: " & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' With no text, runs scrypt.txt of ToolsPath on the system database and gives True when it ran.
    ''' With a folder (the script starts with BACKUPDBS, BACKUPTABLES, BACKUPQUERY, BACKUPSTRUCTURE or
    ''' BACKUPTRIGGER), backs up what the script names into that folder and gives the status text.
    ''' </summary>
    Public Function talderexExecuteFile(ByVal text As String) As Object
        If Not String.IsNullOrEmpty(text) Then Return scriptBackUp(localPath(text))
        Try
            If Not File.Exists(scriptFile) Then Return False
            status("Script " & scriptFile)
            runSql(systemDatabase, File.ReadAllText(scriptFile))
            status("Script done: " & scriptFile)
            Return True
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            status("Script failed: " & ex.Message)
            Return False
        End Try
    End Function

    Private Function scriptBackUp(ByVal folder As String) As String
        Try
            Dim tokens = File.ReadAllText(scriptFile).Split(";"c).Select(Function(t) t.Trim).Where(Function(t) t.Length > 0).ToList
            Dim kind As String = tokens(0).ToUpper
            tokens.RemoveAt(0)
            Directory.CreateDirectory(folder)
            Dim stamp As String = Now.ToString("yyyyMMddHHmmss")
            Dim dataDb As String = yearDatabase()
            Select Case kind
                Case "BACKUPTABLES" ' db.table or table (of the current year's database)
                    Dim byDb = tokens.GroupBy(Function(t) If(t.Contains("."), t.Split("."c)(0), dataDb), Function(t) t.Split("."c).Last)
                    For Each g In byDb
                        dump(Path.Combine(folder, g.Key & "_" & stamp & ".sql"), False, New String() {g.Key}.Concat(g).ToArray)
                    Next
                Case "BACKUPQUERY" ' each query's rows, tab-separated
                    For i = 0 To tokens.Count - 1
                        File.WriteAllText(Path.Combine(folder, "query" & (i + 1) & ".txt"), runSql(dataDb, tokens(i), "--batch"))
                    Next
                Case Else ' BACKUPDBS, BACKUPSTRUCTURE, BACKUPTRIGGER: the databases named, or system and current year
                    If tokens.Count = 0 Then tokens.AddRange({systemDatabase, dataDb})
                    For Each db In tokens.Distinct
                        status("BackUp " & db)
                        Select Case kind
                            Case "BACKUPSTRUCTURE" : dump(Path.Combine(folder, db & ".structure.sql"), False, "--no-data", "--databases", db)
                            Case "BACKUPTRIGGER" : dump(Path.Combine(folder, db & ".trigger.sql"), False, "--no-data", "--no-create-info", "--databases", db)
                            Case Else : dump(Path.Combine(folder, db & "_" & stamp & ".sql"), False, "--databases", db)
                        End Select
                    Next
            End Select
            Return status("BackUp done: " & kind & " into " & folder)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return status("BackUp failed: " & ex.Message)
        End Try
    End Function

    ''' <summary>Puts the defaults table back to the shipped rows (sql/defaults.sql beside the program).</summary>
    Public Function talderexDefaultSet() As Boolean
        Try
            Dim table As String = gv.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0034", "", "TableDefaults", "", "")
            Dim db As String = gv.talderexDatabaseName(table.Split("_"c)(0), False, "")
            runSql(db, File.ReadAllText(Path.Combine(programFolder, "sql", "defaults.sql")))
            Using conn As MySqlConnection = gv.talderexDbsConnection(False)
                Dim fresh As New DataTable
                Using adapter As New MySqlDataAdapter("SELECT * FROM `" & db & "`.`" & table & "` ORDER BY mautono", conn)
                    adapter.Fill(fresh)
                End Using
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

    Private Function shippedSettings(ByVal fileType As String, ByRef list As List(Of talderexRAFiles)) As Boolean
        Try
            Dim target As String = gv.talderexFileName(fileType, 1, 2, "", "")
            File.Copy(Path.Combine(programFolder, "settings", "default", Path.GetFileName(target)), target, True)
            Dim fresh As List(Of talderexRAFiles) = talderexRAFiles.talderexStreamRead(target)
            If list Is Nothing Then
                list = fresh
            Else
                list.Clear()
                list.AddRange(fresh)
            End If
            Return True
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
            Return False
        End Try
    End Function

    ' ---------------------------------------------------------------- helpers

    Private Function setting(ByVal group As String, ByVal id As String) As String
        Return gv.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", group, id, "", "", "")
    End Function

    Private Function status(ByVal text As String) As String
        renriZaVariables.galreniaDictionary("statusString") = text
        Return text
    End Function

    Private Shared Function localPath(ByVal p As String) As String
        Return If(Path.DirectorySeparatorChar = "/"c, p.Replace("\"c, "/"c), p)
    End Function

    Private ReadOnly Property programFolder As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory
        End Get
    End Property

    Private ReadOnly Property scriptFile As String
        Get
            Return Path.Combine(localPath(setting("talderexPath", "ToolsPath")), "scrypt.txt")
        End Get
    End Property

    Private ReadOnly Property crypt As talderexCrypt
        Get
            Return New talderexCrypt(gv.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "CKValue", "", ""))
        End Get
    End Property

    Private Function systemDatabase() As String
        Return gv.talderexDatabaseName("talderex", False, "")
    End Function

    Private Function yearDatabase() As String
        Dim db As String = ""
        renriZaVariables.galreniaDictionary.TryGetValue("databaseYear", db)
        Return If(String.IsNullOrEmpty(db), "talderex_curr", db)
    End Function

    ''' <summary>The databases of the company's years whose ids are given (Nothing: every year).</summary>
    Private Function yearDatabases(ByVal years() As String) As List(Of String)
        Dim table As String = gv.talderexListObject(renriZaVariables.dlistInfoplus, "=", "Value", "0011", "", "TableFinancialYear", "", "")
        Dim company As String = ""
        renriZaVariables.galreniaDictionary.TryGetValue("companyId", company)
        Dim names As New List(Of String)
        Using conn As MySqlConnection = gv.talderexDbsConnection(False)
            conn.Open()
            Using cmd As New MySqlCommand("SELECT fldid, fldvalue FROM `" & table & "` WHERE fldtype = @company OR @company = '' ORDER BY mautono", conn)
                cmd.Parameters.AddWithValue("@company", If(company, ""))
                Using reader = cmd.ExecuteReader
                    While reader.Read
                        If years IsNot Nothing AndAlso Not years.Contains(reader("fldid").ToString) Then Continue While
                        Dim yearText As String = reader("fldvalue").ToString
                        ' The main window's rule: "Current Year" is talderex_curr, "Apr 2021 - ..." apr_2021.
                        names.Add(If(yearText.ToLower = "current year", "talderex_curr", yearText.Substring(0, 3).ToLower & "_" & yearText.Split(" "c)(1).Trim))
                    End While
                End Using
            End Using
        End Using
        Return names
    End Function

    Private Sub dump(ByVal file As String, ByVal encrypt As Boolean, ParamArray args() As String)
        Dim all As New List(Of String) From {"--single-transaction", "--routines"}
        If Not encrypt Then all.Add("--result-file=" & file)
        all.AddRange(args)
        Dim text As String = client(dumpTools, all, Nothing)
        If encrypt Then IO.File.WriteAllText(file, crypt.EncryptData(text))
    End Sub

    Private Function runSql(ByVal db As String, ByVal sql As String, ParamArray args() As String) As String
        Dim all As New List(Of String)(args)
        If db.Length > 0 Then all.Add("--database=" & db)
        Return client(sqlTools, all, New UTF8Encoding(False).GetBytes(sql))
    End Function

    ''' <summary>Runs a client program against the host of the settings; its output, or an exception with its error.</summary>
    Private Function client(ByVal tools() As String, ByVal args As List(Of String), ByVal input() As Byte) As String
        Dim host As String = setting("talderexDbsHost", "Server")
        Dim all As New List(Of String) From {"--protocol=TCP", "--host=" & If(host.Length > 0, host, "localhost"), "--user=" & setting("talderexDbsHost", "UserId"), "--default-character-set=utf8mb4"}
        If setting("talderexDbsHost", "Port").Length > 0 Then all.Add("--port=" & setting("talderexDbsHost", "Port"))
        all.AddRange(args)
        Dim line As String = String.Join(" ", all.Select(Function(a) If(a.IndexOfAny({" "c, """"c, vbTab(0)}) < 0, a, """" & a.Replace("""", "\""") & """")))
        For Each tool In tools
            Dim info As New ProcessStartInfo(tool, line) With {.UseShellExecute = False, .CreateNoWindow = True,
                .RedirectStandardInput = True, .RedirectStandardOutput = True, .RedirectStandardError = True,
                .StandardOutputEncoding = Encoding.UTF8, .StandardErrorEncoding = Encoding.UTF8}
            info.EnvironmentVariables("MYSQL_PWD") = setting("talderexDbsHost", "Password")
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
                Catch ex As IOException ' the client stopped early; its exit code says why
                End Try
                p.WaitForExit()
                If p.ExitCode <> 0 Then Throw New Exception(tool & ": " & errors.Result.Trim)
                Return output.Result
            End Using
        Next
        Throw New FileNotFoundException("mariadb-client is not installed (" & tools(0) & ")")
    End Function
End Class
