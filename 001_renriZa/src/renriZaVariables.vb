Imports System.IO
Imports System.Reflection
Imports MySql.Data.MySqlClient

''' <summary>
''' The program's run-time values, its settings lists and the helpers that every form and module
''' assembly calls. The lists are read from the tab-separated files in the settings folder beside
''' the program.
''' </summary>
Public Class renriZaVariables

    Public Structure spParam
        Public paramName As String
        Public paramValue As Object
        Public paramDirection As String
    End Structure

    Public Shared galreniaDictionary As New Dictionary(Of String, String)
    Public Shared mlistInitialize, mlistCustom, dlistCustom, mlistDBupdate, dlistDBupdate As List(Of talderexRAFiles)
    Public Shared dlistInfoplus, dlistRalviria, dlistClient, dlistVersion As List(Of talderexRAFiles)
    Public Shared mdiParentForm As talderexMdiParent
    Public Shared defaultTbl As DataTable
    Public Shared settingsPath As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "settings")

    Public Shared Sub Main()
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        talderexLoadSettings()
        Application.EnableVisualStyles()
        mdiParentForm = New talderexMdiParent
        Application.Run(mdiParentForm)
    End Sub

    ''' <summary>
    ''' Reads every settings list and sets the run-time values to their start values.
    ''' </summary>
    Public Shared Sub talderexLoadSettings()
        Dim gv As New renriZaVariables
        mlistInitialize = talderexRAFiles.talderexStreamRead(gv.talderexFileName("initialize", 1, 2, "", ""))
        mlistCustom = talderexRAFiles.talderexStreamRead(gv.talderexFileName("custom", 1, 2, "", ""))
        dlistClient = talderexRAFiles.talderexStreamRead(gv.talderexFileName("Client", 1, 2, "", ""))
        dlistCustom = talderexRAFiles.talderexStreamRead(gv.talderexFileName("customOptions", 1, 2, "", ""))
        mlistDBupdate = talderexRAFiles.talderexStreamRead(gv.talderexFileName("dbTables", 1, 2, "", ""))
        dlistDBupdate = talderexRAFiles.talderexStreamRead(gv.talderexFileName("dbFields", 1, 2, "", ""))
        dlistInfoplus = talderexRAFiles.talderexStreamRead(gv.talderexFileName("infoplus", 1, 2, "", ""))
        dlistRalviria = talderexRAFiles.talderexStreamRead(gv.talderexFileName("ralviria", 1, 2, "", ""))
        dlistVersion = talderexRAFiles.talderexStreamRead(gv.talderexFileName("version", 1, 2, "", ""))
        galreniaDictionary.Clear()
        For Each item In gv.talderexListObject(mlistInitialize, "=", "List", "galreniaDictionary", "", "", "", "")
            galreniaDictionary(item.fldId) = item.fldValue
        Next
        galreniaDictionary("counterNo") = gv.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "CounterNo", "", "", "")
        galreniaDictionary("systemType") = gv.talderexListObject(mlistInitialize, "=", "Value", "appServer", "SystemType", "", "", "")
    End Sub

    ''' <summary>
    ''' Reports an exception: its text goes to the error stream and, on the main window's thread,
    ''' its message to the status line.
    ''' </summary>
    Public Shared Sub talderexErrorHandler(ByVal ex As Exception)
        Console.Error.WriteLine(ex.ToString)
        If mdiParentForm IsNot Nothing AndAlso Not mdiParentForm.IsDisposed AndAlso Not mdiParentForm.InvokeRequired Then
            mdiParentForm.tsbStatus.Text = ex.Message
        End If
    End Sub

    ''' <summary>
    ''' Queries, removes from or writes to a settings list. group, id, description, value and type
    ''' filter on the entries' fields, and an empty one does not filter.
    ''' "=" gives the matches as a new list (field "List") or a field of the first match ("Value",
    ''' "Description"; String.Empty with none); "-" removes every match ("List", giving the count) or
    ''' the first ("Item", giving its value); "+" sets a field on the matches ("Value;new" or
    ''' "Description;new", giving the new text).
    ''' </summary>
    Public Function talderexListObject(ByVal itemList As Object, ByVal operation As String, ByVal field As String, ByVal group As String, ByVal id As String, Optional ByVal description As String = "", Optional ByVal value As String = "", Optional ByVal type As String = "") As Object
        Dim source As List(Of talderexRAFiles) = TryCast(itemList, List(Of talderexRAFiles))
        If source Is Nothing Then source = New List(Of talderexRAFiles)
        Dim matches As List(Of talderexRAFiles) = source.FindAll(Function(x) fits(x.fldGroup, group) AndAlso fits(x.fldId, id) AndAlso fits(x.fldDescription, description) AndAlso fits(x.fldValue, value) AndAlso fits(x.fldType, type))
        Dim fieldName As String = field.Split(";"c)(0)
        Select Case operation
            Case "="
                Select Case fieldName
                    Case "List" : Return matches
                    Case "Value" : Return If(matches.Count > 0, matches(0).fldValue, String.Empty)
                    Case "Description" : Return If(matches.Count > 0, matches(0).fldDescription, String.Empty)
                End Select
            Case "-"
                If fieldName = "Item" Then
                    If matches.Count = 0 Then Return String.Empty
                    source.Remove(matches(0))
                    Return matches(0).fldValue
                End If
                Return source.RemoveAll(Function(x) matches.Contains(x))
            Case "+"
                Dim newText As String = field.Substring(fieldName.Length + 1)
                For Each item In matches
                    If fieldName = "Value" Then item.fldValue = newText Else item.fldDescription = newText
                Next
                Return newText
        End Select
        Return String.Empty
    End Function

    Private Shared Function fits(ByVal fieldValue As String, ByVal filter As String) As Boolean
        Return String.IsNullOrEmpty(filter) OrElse fieldValue = filter
    End Function

    ''' <summary>
    ''' The type className in the assembly of the project version that code names.
    ''' </summary>
    Default Public ReadOnly Property talderexClassOf(ByVal code As String, ByVal className As String) As Type
        Get
            Return talderexSwitch(code, className)
        End Get
    End Property

    Public Function talderexSwitch(ByVal code As String, ByVal className As String) As Type
        Dim projectVersion As String = talderexListObject(dlistInfoplus, "=", "Value", code, "", "ProjectVersion", "", "")
        Dim assemblyFileName As String = talderexListObject(dlistVersion, "=", "Value", projectVersion, "", "AssemblyFileName", "", "")
        Dim folder As String = talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "settingspathRSC", "", "", "")
        If galreniaDictionary("galreniaRun").ToLower = "develop" AndAlso galreniaDictionary("initPath").Length = 0 Then
            folder = talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "RootPath", "", "", "") & talderexListObject(dlistVersion, "=", "Value", projectVersion, "", "AssemblyPathDeveloper", "", "")
        End If
        Dim created As Assembly = Assembly.LoadFrom(Path.Combine(folder, assemblyFileName))
        Return created.GetType(assemblyFileName.Substring(0, assemblyFileName.Length - 4) & "." & className, True)
    End Function

    ''' <summary>
    ''' The database that holds the tables of a prefix: "talderex" is the system database, every
    ''' other prefix lies in the database of the current financial year.
    ''' </summary>
    Public Function talderexDatabaseName(ByVal prefix As String, ByVal remote As Boolean, ByVal x As String) As String
        If prefix.ToLower = "talderex" Then Return talderexListObject(mlistInitialize, "=", "Value", "talderexDbsActive", "Database", "", "", "")
        Return galreniaDictionary("databaseYear")
    End Function

    Public Function talderexDbsConnection(ByVal remote As Boolean) As MySqlConnection
        Dim builder As New MySqlConnectionStringBuilder
        builder.Server = talderexListObject(mlistInitialize, "=", "Value", "talderexDbsHost", "Server", "", "", "")
        builder.Port = CUInt(Val(talderexListObject(mlistInitialize, "=", "Value", "talderexDbsHost", "Port", "", "", "")))
        builder.UserID = talderexListObject(mlistInitialize, "=", "Value", "talderexDbsHost", "UserId", "", "", "")
        builder.Password = talderexListObject(mlistInitialize, "=", "Value", "talderexDbsHost", "Password", "", "", "")
        builder.Database = talderexDatabaseName("talderex", remote, "")
        builder.SslMode = MySqlSslMode.None
        builder.AllowUserVariables = True
        builder.CharacterSet = "utf8mb4"
        Return New MySqlConnection(builder.ConnectionString)
    End Function

    Public ReadOnly Property talderexMySQLConnect() As Boolean
        Get
            Try
                Using conn As MySqlConnection = talderexDbsConnection(False)
                    conn.Open()
                    Return conn.Ping()
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The path of a settings file. Activation files are named by side (1 client, 2 server) and
    ''' kind (1 current, 2 path), e.g. server_path.talderex.
    ''' </summary>
    Public Function talderexFileName(ByVal fileType As String, ByVal side As Integer, ByVal kind As Integer, ByVal ext As String, ByVal x As String) As String
        Select Case fileType.ToLower
            Case "activate", "activateoffline"
                Dim name As String = If(side = 1, "client", "server") & "_" & If(kind = 1, "current", "path") & "." & ext
                If fileType.ToLower = "activateoffline" Then name = "offline_" & name
                Return Path.Combine(settingsPath, name)
        End Select
        Return Path.Combine(settingsPath, fileType & ".txt")
    End Function

    ''' <summary>
    ''' Fills the main window's option editor with a settings group and shows it.
    ''' </summary>
    Public Function talderexCustomOptions(ByVal fileType As String, ByVal groupString As String, ByVal idString As String, ByVal saveValue As Integer, ByVal optionList As List(Of talderexRAFiles), ByVal menuSpec As String) As String
        Dim editor As optionlist = CType(mdiParentForm.Controls.Find("optionlist1", True)(0), optionlist)
        With editor
            .talderexOptionList = optionList
            .talderexFileofType = fileType
            .talderexGroupString = groupString
            .talderexIdString = idString
            .talderexSaveValue = saveValue
            .talderexMenuSpec = menuSpec
            talderexControlCoordinates(editor, "optionlist")
            .BringToFront()
            Return .initializeMCL.ToString
        End With
    End Function

    ''' <summary>
    ''' Places the option editor in the middle of the main window and the lookup list along its
    ''' right side.
    ''' </summary>
    Public Sub talderexControlCoordinates(ByVal listControl As Control, ByVal listType As String)
        Dim area As Size = mdiParentForm.ClientSize
        If listType = "optionlist" Then
            listControl.Size = New Size(600, 600)
            listControl.Location = New Point(Math.Max(0, (area.Width - 600) \ 2), Math.Max(0, (area.Height - 600) \ 2))
        Else
            listControl.Size = New Size(Math.Min(640, area.Width), Math.Max(300, area.Height - 120))
            listControl.Location = New Point(Math.Max(0, area.Width - listControl.Width - 10), 60)
        End If
    End Sub

    Public Function talderexGridColumnStyle(ByVal index As Integer, ByVal type As String, ByVal name As String, ByVal header As String, ByVal width As Integer, ByVal readOnlyOf As Boolean) As DataGridViewColumn
        Dim column As New DataGridViewTextBoxColumn
        With column
            .Name = name
            .DataPropertyName = name
            .HeaderText = header
            .Width = width
            .ReadOnly = readOnlyOf
            .Tag = index
            Select Case type.ToLower
                Case "decimal"
                    .DefaultCellStyle.Format = "N2"
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                Case "date"
                    .DefaultCellStyle.Format = "dd/MM/yyyy"
            End Select
        End With
        Return column
    End Function

    ''' <summary>
    ''' Selects the first row whose cell in the column starts with the text.
    ''' </summary>
    Public Sub talderexFindString(ByVal grid As DataGridView, ByVal column As Integer, ByVal text As String)
        For Each row As DataGridViewRow In grid.Rows
            If row.Cells(column).Value IsNot Nothing AndAlso row.Cells(column).Value.ToString.StartsWith(text, StringComparison.OrdinalIgnoreCase) Then
                grid.CurrentCell = row.Cells(column)
                row.Selected = True
                Exit Sub
            End If
        Next
    End Sub

    ''' <summary>
    ''' The number format of a transaction id such as "2001-000123": the type, the counter, "-",
    ''' then the number with the client's idString digits.
    ''' </summary>
    Public Function talderexIdFormat(ByVal trnType As String) As String
        Dim digits As String = talderexListObject(dlistClient, "=", "Value", trnType, "", "", "", "idString")
        If digits.Length = 0 Then digits = talderexListObject(dlistClient, "=", "Value", "0000", "", "", "", "idString")
        Return trnType & galreniaDictionary("counterNo") & "-" & digits
    End Function

    ''' <summary>
    ''' Splits a transaction id into its counter and number, e.g. "2001-000123" gives "01" and
    ''' "000123".
    ''' </summary>
    Public Function trnFetchRange(ByVal direction As String, ByVal masterId As String) As String()
        If masterId.Length < 4 Then Return New String() {galreniaDictionary("counterNo"), String.Empty}
        Return New String() {masterId.Substring(2, 2), masterId.Substring(masterId.IndexOf("-"c) + 1)}
    End Function

    ''' <summary>
    ''' Digits become letters (0 a, 1 b, ... 9 j); other characters stay.
    ''' </summary>
    Public Function noToAlphabet(ByVal text As String) As String
        Return New String(text.Select(Function(c) If(Char.IsDigit(c), ChrW(AscW("a"c) + AscW(c) - AscW("0"c)), c)).ToArray)
    End Function

    Public Sub setFormStyleOf(ByVal styleForm As Form)
        styleForm.BackColor = Color.White
        styleForm.Font = New Font("Segoe UI", 9)
        styleForm.StartPosition = FormStartPosition.CenterParent
    End Sub
End Class
