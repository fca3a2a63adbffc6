Imports System.IO

''' <summary>
''' Keeps the activation state for a server and its clients. Each record is a galreniaActivateItem,
''' read from activation files or a registry path, compared field by field with this machine's own
''' details, and turned into a comma-and-tilde string and back so it can be exchanged between server
''' and client.
''' </summary>
Public Class activateMethods
    ''' <summary>
    ''' Shared lookup instance that the methods below use for database names, list values, file
    ''' names and the noToAlphabet conversion.
    ''' </summary>
    Private talderexGV As New renriZa.renriZaVariables

    ''' <summary>
    ''' Looks up a settings row keyed by the first five characters of prodNo. It then sums the rows
    ''' dated on or after that row's defvalue date across the transaction tables chosen by the
    ''' current versionName, and returns True once the sum reaches defcount. On success it also
    ''' stores InternalFlag and InternalValue in galreniaDictionary. An unknown version or any
    ''' exception gives False.
    ''' </summary>
    Public Function internalCheck(prodNo As String) As Boolean
        Dim talderexDB As New renriZa.talderexDatabaseTools
        Dim result As Boolean = False
        Try
            Dim dbName As String
            Dim dtbl As New DataTable
            ' The settings table is qualified with the database name resolved for "talderex", so
            ' the query below reads it as database.table.
            dbName = talderexGV.talderexDatabaseName("talderex", False, "")
            Dim tblSetting As String = dbName & "." & talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", "0000", "Internal", "TableSettings", "", "")
            ' Substring(0, 5) below needs at least five characters, so a shorter product number
            ' ends the process before the query runs.
            If prodNo.Length < 5 Then Environment.Exit(0)
            ' Only the first five characters form the key, and single quotes are doubled so the
            ' value stays inside the SQL literal.
            dtbl = talderexDB.GetListTable("SELECT * FROM " & tblSetting & " WHERE defid = '" & prodNo.Substring(0, 5).Replace("'", "''") & "'", 1, False)
            ' A missing or empty result table takes the Else branch, which ends the process
            ' instead of returning False.
            If Not (dtbl Is Nothing OrElse dtbl.Rows.Count <= 0) Then
                Dim tableToCheck As String = String.Empty, sqlTransactionDate As String
                Dim trnType As String() = Nothing
                ' defvalue is converted implicitly from text to Date. Text that is not a date
                ' throws here, and the catch returns False.
                Dim transactDate As Date = dtbl.Rows(0)("defvalue").ToString
                Dim tCount As Integer = 0
                ' Both sides are lowercased, so the version code matches regardless of case. Each
                ' code selects its own list of transaction-type codes, and a code not listed
                ' returns False without counting anything.
                Select Case renriZa.renriZaVariables.galreniaDictionary("versionName").ToLower
                    Case "AM".ToLower, "SV".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "95", "97", "J1", "J2", "J4"}
                    Case "CQ".ToLower
                        trnType = New String() {"40"}
                    Case "DC".ToLower
                        trnType = New String() {"79", "80", "C3", "C4", "C5"}
                    Case "DN".ToLower
                        trnType = New String() {"33"}
                    Case "IT".ToLower
                        trnType = New String() {"65", "66", "67"}
                    Case "MC".ToLower
                        trnType = New String() {"40", "41", "42", "57", "63", "64", "J7", "J8"}
                    Case "MF".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "76", "77", "78"}
                    Case "OP".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "70"}
                    Case "PT".ToLower
                        trnType = New String() {"22", "23", "40", "41", "42", "57", "87", "88", "93"}
                    Case "RT".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "75"}
                    Case "SR".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "40", "41", "42"}
                    Case "ST".ToLower
                        trnType = New String() {"40", "41", "42", "57", "83", "84", "85", "86"}
                    Case "TL".ToLower
                        trnType = New String() {"36", "40", "41", "42"}
                    Case "TR".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "40", "41", "42"}
                    Case "TS".ToLower
                        trnType = New String() {"40", "41", "42", "58", "59", "81", "82"}
                    Case "TT".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "71"}
                    Case "TX".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "68", "69", "89", "90", "91", "92"}
                    Case "ZB".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "40", "41", "42", "72", "73", "74"}
                    Case "XX".ToLower
                        trnType = New String() {"20", "21", "22", "23", "24", "33", "40", "41", "42", "58", "59", "68", "69", "70", "71", "72", "73", "74", "75", "76", "77", "78", "81", "82", "83", "84", "85", "86", "87", "88", "89", "90", "91", "92", "93", "97", "J1", "J2", "J4", "J7", "J8"}
                    Case Else
                        Return result
                End Select
                'Check using dtTransaction
                sqlTransactionDate = "mdate >= '" & Format(transactDate, "yyyy-MM-dd") & "'"

                ' SkipTrntype is a comma-separated list of codes to leave out of the count. Trim
                ' applies to the whole string only, so entries are matched exactly as written
                ' between the commas.
                Dim excTrnType As String() = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistClient, "=", "Value", "0000", "", "", "", "SkipTrntype").ToString.Trim.Split(",")
                For Each trn As String In trnType
                    ' The TableMaster entry for each code gives a table name. The text before its
                    ' first underscore selects the database, so a name "abc_trn" becomes
                    ' "<database for abc>.abc_trn".
                    tableToCheck = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistInfoplus, "=", "Value", trn, "", "TableMaster", "", "")
                    tableToCheck = talderexGV.talderexDatabaseName(tableToCheck.Split("_")(0), False, "") & "." & tableToCheck
                    ' The table name is resolved for every code, but only codes not in the skip
                    ' list add their COUNT(*) of rows matching the date filter.
                    If Not excTrnType.Contains(trn) Then tCount += talderexDB.talderexScalarDataValue("COUNT(*)", tableToCheck, sqlTransactionDate, False)
                Next
                ' tCount is compared with the defcount text by numeric conversion. For example,
                ' 120 against "100" succeeds, while a non-numeric defcount throws and the catch
                ' returns False.
                If tCount >= dtbl.Rows(0)("defcount").ToString Then
                    result = True
                    renriZa.renriZaVariables.galreniaDictionary("InternalFlag") = result
                    renriZa.renriZaVariables.galreniaDictionary("InternalValue") = dtbl.Rows(0)("deftype").ToString

                    ' Only the deftype values "0001" through "0010" are kept. Any other value is
                    ' stored as "INVALID", while InternalFlag stays True.
                    Select Case renriZa.renriZaVariables.galreniaDictionary("InternalValue")
                        Case "0001", "0002", "0003", "0004", "0005", "0006", "0007", "0008", "0009", "0010"
                            'go next
                        Case Else
                            renriZa.renriZaVariables.galreniaDictionary("InternalValue") = "INVALID"
                    End Select
                End If
            Else
                Environment.Exit(0)
            End If
            ' Reaching here without passing the threshold returns False and leaves
            ' galreniaDictionary unchanged.
            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Builds the wire format: a first segment systemName~processFlag, then seventeen
    ''' comma-separated segments, each holding the server value, a tilde and the client value, from
    ''' procId to entryId. For example, "PC1~Flag,p1~p2,..." is produced. arrayTOitemList reads the
    ''' segments back by the same position, so the order must stay identical in both methods. A
    ''' value that itself contains "," or "~" would shift the fields.
    ''' </summary>
    Public Function itemTOstring(_systemName As String, _processFlag As String, _itemSrv As galreniaActivateItem, _itemCli As galreniaActivateItem) As String
        Dim result As String = Nothing
        Try
            result = _systemName & "~" & _processFlag &
                "," & _itemSrv.procId & "~" & _itemCli.procId &
                "," & _itemSrv.sigId & "~" & _itemCli.sigId &
                "," & _itemSrv.basId & "~" & _itemCli.basId &
                "," & _itemSrv.tempId & "~" & _itemCli.tempId &
                "," & _itemSrv.regId & "~" & _itemCli.regId &
                "," & _itemSrv.sysCNo & "~" & _itemCli.sysCNo &
                "," & _itemSrv.sysLNo & "~" & _itemCli.sysLNo &
                "," & _itemSrv.sysTNo & "~" & _itemCli.sysTNo &
                "," & _itemSrv.sysFlag & "~" & _itemCli.sysFlag &
                "," & _itemSrv.prodNo & "~" & _itemCli.prodNo &
                "," & _itemSrv.clientName & "~" & _itemCli.clientName &
                "," & _itemSrv.clientId & "~" & _itemCli.clientId &
                "," & _itemSrv.updateDate & "~" & _itemCli.updateDate &
                "," & _itemSrv.systemName & "~" & _itemCli.systemName &
                "," & _itemSrv.systemPath & "~" & _itemCli.systemPath &
                "," & _itemSrv.systemType & "~" & _itemCli.systemType &
                "," & _itemSrv.entryId & "~" & _itemCli.entryId
            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Parses the string built by itemTOstring. Element 0 is skipped; elements 1 to 17 are split on
    ''' "~", with the left part going to the first item and the right part to the second. Fewer than
    ''' eighteen segments, or a segment without "~", throws an index error, which is caught and
    ''' returns Nothing.
    ''' </summary>
    Public Function arrayTOitemList(_itemArray As String) As List(Of galreniaActivateItem)
        Dim result_ As Object = Nothing
        Try
            Dim itemList As New List(Of galreniaActivateItem)
            Dim itemLine As New galreniaActivateItem
            Dim itemSrv As New galreniaActivateItem
            ' Splitting on comma gives element 0 as the systemName~processFlag header, which is
            ' not stored in either item.
            Dim itemArray() As String = _itemArray.ToString.Split(",")
            itemSrv.procId = itemArray(1).Split("~")(0)
            itemSrv.sigId = itemArray(2).ToString.Split("~")(0)
            itemSrv.basId = itemArray(3).ToString.Split("~")(0)
            itemSrv.tempId = itemArray(4).ToString.Split("~")(0)
            itemSrv.regId = itemArray(5).ToString.Split("~")(0)
            itemSrv.sysCNo = itemArray(6).ToString.Split("~")(0)
            itemSrv.sysLNo = itemArray(7).ToString.Split("~")(0)
            itemSrv.sysTNo = itemArray(8).ToString.Split("~")(0)
            itemSrv.sysFlag = itemArray(9).ToString.Split("~")(0)
            itemSrv.prodNo = itemArray(10).ToString.Split("~")(0)
            itemSrv.clientName = itemArray(11).ToString.Split("~")(0)
            itemSrv.clientId = itemArray(12).ToString.Split("~")(0)
            itemSrv.updateDate = itemArray(13).ToString.Split("~")(0)
            itemSrv.systemName = itemArray(14).ToString.Split("~")(0)
            itemSrv.systemPath = itemArray(15).ToString.Split("~")(0)
            itemSrv.systemType = itemArray(16).ToString.Split("~")(0)
            itemSrv.entryId = itemArray(17).ToString.Split("~")(0)

            itemLine.procId = itemArray(1).ToString.Split("~")(1)
            itemLine.sigId = itemArray(2).ToString.Split("~")(1)
            itemLine.basId = itemArray(3).ToString.Split("~")(1)
            itemLine.tempId = itemArray(4).ToString.Split("~")(1)
            itemLine.regId = itemArray(5).ToString.Split("~")(1)
            itemLine.sysCNo = itemArray(6).ToString.Split("~")(1)
            itemLine.sysLNo = itemArray(7).ToString.Split("~")(1)
            itemLine.sysTNo = itemArray(8).ToString.Split("~")(1)
            itemLine.sysFlag = itemArray(9).ToString.Split("~")(1)
            itemLine.prodNo = itemArray(10).ToString.Split("~")(1)
            itemLine.clientName = itemArray(11).ToString.Split("~")(1)
            itemLine.clientId = itemArray(12).ToString.Split("~")(1)
            itemLine.updateDate = itemArray(13).ToString.Split("~")(1)
            itemLine.systemName = itemArray(14).ToString.Split("~")(1)
            itemLine.systemPath = itemArray(15).ToString.Split("~")(1)
            itemLine.systemType = itemArray(16).ToString.Split("~")(1)
            itemLine.entryId = itemArray(17).ToString.Split("~")(1)

            ' The server item is added first and the client item second. Callers rely on this,
            ' using index 0 for the server and index 1 for the client.
            itemList.Add(itemSrv)
            itemList.Add(itemLine)

            result_ = itemList

            Return result_
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result_
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns True only when all seven fields procId, sigId, basId, tempId, regId, systemName and
    ''' systemPath are equal. Counters, flags, prodNo, client fields, updateDate, systemType and
    ''' entryId are not compared, so lines written at different times still match. Neither argument
    ''' is modified despite ByRef.
    ''' </summary>
    Public Function verifySystemDetail(ByRef sysDet1 As galreniaActivateItem, ByRef sysDet2 As galreniaActivateItem) As Boolean
        Dim result As Boolean = False
        Try
            If sysDet1.procId = sysDet2.procId Then
                If sysDet1.sigId = sysDet2.sigId Then
                    If sysDet1.basId = sysDet2.basId Then
                        If sysDet1.tempId = sysDet2.tempId Then
                            If sysDet1.regId = sysDet2.regId Then
                                If sysDet1.systemName = sysDet2.systemName Then
                                    If sysDet1.systemPath = sysDet2.systemPath Then
                                        result = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Applies the same check as verifySystemDetail on five fields, leaving out tempId and regId. A
    ''' client line therefore still matches a returning machine whose tempId or regId has changed.
    ''' </summary>
    Public Function verifyExistingActivate(ByRef sysDet1 As galreniaActivateItem, ByRef sysDet2 As galreniaActivateItem) As Boolean
        Dim result As Boolean = False
        Try
            If sysDet1.procId = sysDet2.procId Then
                If sysDet1.sigId = sysDet2.sigId Then
                    If sysDet1.basId = sysDet2.basId Then
                        If sysDet1.systemName = sysDet2.systemName Then
                            If sysDet1.systemPath = sysDet2.systemPath Then
                                result = True
                            End If
                        End If
                    End If
                End If
            End If
            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

    ''' <summary>
    ''' True only when all seven identifying fields hold exactly the fixed literals below.
    ''' ClientActivateRequest uses it to pick a CLIENT line when no existing line matches. The catch
    ''' has no handler, so an exception falls through to return False.
    ''' </summary>
    Public Function verifyNewActivate(ByRef sysDet1 As galreniaActivateItem) As Boolean
        Dim result As Boolean = False
        Try
            If sysDet1.procId = "dip" Then
                If sysDet1.sigId = "dis" Then
                    If sysDet1.basId = "dib" Then
                        If sysDet1.tempId = "dit" Then
                            If sysDet1.regId = "dir" Then
                                If sysDet1.systemName = "name" Then
                                    If sysDet1.systemPath = "path" Then
                                        result = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return result
        Catch ex As Exception

        Finally

        End Try
        Return result
    End Function

    ''' <summary>
    ''' Merges two lines into a new CLIENT line. The machine-identifying fields (procId to regId,
    ''' systemPath, systemName) come from cliDet, and the licence fields (counters, flag, prodNo,
    ''' client name and id) come from srvDet. updateDate is the current time as 14 digits, for
    ''' example 20240131154502, and entryId is the value passed in.
    ''' </summary>
    Public Function createSystemLinesClientFiles(ByRef srvDet As galreniaActivateItem, ByRef cliDet As galreniaActivateItem, entryId As String) As galreniaActivateItem
        Try
            Dim clientItem As New galreniaActivateItem
            clientItem.procId = cliDet.procId
            clientItem.sigId = cliDet.sigId
            clientItem.basId = cliDet.basId
            clientItem.tempId = cliDet.tempId
            clientItem.regId = cliDet.regId
            clientItem.sysCNo = srvDet.sysCNo
            clientItem.sysLNo = srvDet.sysLNo
            clientItem.sysTNo = srvDet.sysTNo
            clientItem.sysFlag = srvDet.sysFlag
            clientItem.prodNo = srvDet.prodNo
            clientItem.clientName = srvDet.clientName
            clientItem.clientId = srvDet.clientId
            clientItem.updateDate = Now.ToString("yyyyMMddHHmmss")
            clientItem.systemPath = cliDet.systemPath
            clientItem.systemName = cliDet.systemName
            clientItem.systemType = "CLIENT"
            clientItem.entryId = entryId
            Return clientItem
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Delegates to galreniaSystemPara.registryParaRead and returns Nothing if that call throws.
    ''' </summary>
    Public Function registryTOlist(_regPath As String) As List(Of galreniaActivateItem)
        Dim result As List(Of galreniaActivateItem) = Nothing
        Try
            Dim isds As New galreniaSystemPara
            result = isds.registryParaRead(_regPath)
            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Returns whatever systemParaRead returns, including Nothing. If the read throws, the empty
    ''' list created above is returned instead, and callers that only test for Nothing treat that
    ''' empty list as found.
    ''' </summary>
    Public Function fileTOlist(_filePath As String) As List(Of galreniaActivateItem)
        Dim itemList As New List(Of galreniaActivateItem)
        Dim result As List(Of galreniaActivateItem) = itemList
        Try
            result = galreniaActivateItem.systemParaRead(_filePath)
            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Always returns Nothing; a write error goes to the error handler and is not reported to the
    ''' caller.
    ''' </summary>
    Public Function listTOfile(_filePath As String, _itemList As List(Of galreniaActivateItem)) As Object
        Try
            galreniaActivateItem.systemParaWrite(_filePath, _itemList)
            Return Nothing
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try
    End Function

    ''' <summary>
    ''' This machine's own details are taken from sysPara of a new galreniaSystemPara. Every
    ''' validation below compares records against this line.
    ''' </summary>
    Public Function itemSystemDetail() As galreniaActivateItem
        Try
            Dim isds As New galreniaSystemPara
            Dim itemOne As New galreniaActivateItem
            itemOne = isds.sysPara
            Return itemOne
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try
    End Function

    ''' <summary>
    ''' List.Find returns the first line whose systemName equals the argument, or Nothing when none
    ''' does. A Nothing list throws, and the catch also returns Nothing.
    ''' </summary>
    Public Function systemLineFromList(itemList As List(Of galreniaActivateItem), systemName As String) As galreniaActivateItem
        Try
            Dim itemOne As New galreniaActivateItem
            itemOne = itemList.Find(Function(x) x.systemName = systemName)
            Return itemOne
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try
    End Function
    ''' <summary>
    ''' Returns prodNo of the first line in the activate file selected by (2, 2). An empty list
    ''' throws on index 0 and the catch returns Nothing. An empty string is returned only when
    ''' fileTOlist gives back Nothing.
    ''' </summary>
    Public Function productNo() As String
        Try
            Dim result As String = String.Empty
            Dim dbPath As String
            Dim itemList As New List(Of galreniaActivateItem)
            dbPath = talderexGV.talderexFileName("activate", 2, 2, "talderex", "")
            If Not dbPath Is Nothing Then itemList = fileTOlist(dbPath)
            If Not itemList Is Nothing Then result = itemList(0).prodNo
            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return Nothing
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Runs the activation checks as a chain in which each stage runs only if the previous one left
    ''' validateServer True. It returns the label of the last stage passed: "Invalid", "PathFileOk",
    ''' "AllFilesOk", "ValidateClientWithServer" or "ServerOk".
    ''' </summary>
    Public Function INFOsaisValidation() As String
        Dim result As String = String.Empty
        Try
            Dim filePath As String = ""
            Dim serverList As New List(Of galreniaActivateItem)
            Dim clientListTemplate As New List(Of galreniaActivateItem)
            Dim serverListReg As New List(Of galreniaActivateItem)
            Dim clientListLicence As New List(Of galreniaActivateItem)
            Dim clientList As New List(Of galreniaActivateItem)
            Dim sysDetail As New galreniaActivateItem
            Dim clientId As String = ""
            Dim actStep As String = "Invalid"
            Dim validateServer As Boolean = False
            Dim sysLine As galreniaActivateItem

            sysDetail = itemSystemDetail()

            'to check system info
            'step 1 validate Server Info
            filePath = talderexGV.talderexFileName("activate", 2, 2, "talderex", "") 'server_path.talderex
            serverList = fileTOlist(filePath)
            If Not serverList Is Nothing Then 'STEP 2 validate Server 
                sysLine = systemLineFromList(serverList, sysDetail.systemName)
                If Not sysLine Is Nothing Then
                    ' clientId is the first ";"-separated part of the line's clientId, passed
                    ' through noToAlphabet. It becomes part of the registry, system and licence
                    ' file names built below, and productId is also stored for other code.
                    clientId = talderexGV.noToAlphabet(sysLine.clientId.Split(";")(0))
                    renriZa.renriZaVariables.galreniaDictionary("productId") = sysLine.prodNo
                    validateServer = True
                    actStep = "PathFileOk"
                End If
            End If
            If validateServer = True Then 'STEP 4 validate Server Detail
                validateServer = False
                filePath = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actRegFile", "", "") 'ACT_REGISTRY_FILE
                ' The configured value is a prefix and a suffix separated by a comma, with the
                ' lowercased clientId placed between them. For example, "pre,.ext" with clientId
                ' "abc" gives "preabc.ext". This registry path is not combined with the system
                ' directory.
                filePath = filePath.Split(",")(0) & clientId.ToLower & filePath.Split(",")(1)
                serverListReg = registryTOlist(filePath)
                If Not serverListReg Is Nothing Then validateServer = True
            End If
            If validateServer = True Then
                validateServer = False
                filePath = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actSystemFile", "", "") 'ACT_SYSTEM_FILE
                filePath = filePath.Split(",")(0) & clientId.ToLower & filePath.Split(",")(1)
                ' The system-file and licence-file names are placed under
                ' Environment.SystemDirectory.
                filePath = Path.Combine(Environment.SystemDirectory, filePath)
                clientListTemplate = fileTOlist(filePath)
                If Not clientListTemplate Is Nothing Then
                    validateServer = True
                    actStep = "AllFilesOk"
                End If
            End If
            ' Steps 5a to 5c require this machine's line to be present, by systemName, in the
            ' server file, the client template and the registry list, and to match sysDetail on
            ' the seven compared fields.
            If validateServer = True Then 'STEP 5a validate Server Lines
                validateServer = False
                If Not serverList Is Nothing Then
                    sysLine = systemLineFromList(serverList, sysDetail.systemName)
                    If Not sysLine Is Nothing Then
                        If verifySystemDetail(sysDetail, sysLine) Then validateServer = True
                    End If
                End If
            End If

            If validateServer = True Then 'STEP 5b validate Client Lines
                validateServer = False
                If Not serverList Is Nothing Then
                    sysLine = systemLineFromList(clientListTemplate, sysDetail.systemName)
                    If Not sysLine Is Nothing Then
                        If verifySystemDetail(sysDetail, sysLine) Then validateServer = True
                    End If
                End If
            End If

            If validateServer = True Then 'STEP 5c validate Registry Lines
                validateServer = False
                If Not serverList Is Nothing Then
                    sysLine = systemLineFromList(serverListReg, sysDetail.systemName)
                    If Not sysLine Is Nothing Then
                        If verifySystemDetail(sysDetail, sysLine) Then validateServer = True
                    End If
                End If
            End If
            ' Reaching this label means all three sources hold a line matching this machine.
            If validateServer = True Then actStep = "ValidateClientWithServer"
            If validateServer = True Then 'STEP 5d validate Server & Client Lines
                validateServer = False
                If verifySystemDetail(serverList(0), serverList(1)) Then validateServer = True
            End If
            If validateServer = True Then 'STEP 5e validate Client & Reg Lines
                validateServer = False
                If verifySystemDetail(clientListTemplate(0), clientListTemplate(1)) Then validateServer = True
            End If
            If validateServer = True Then 'STEP 5f validate Server & Reg Lines
                validateServer = False
                If verifySystemDetail(serverListReg(0), serverListReg(1)) Then validateServer = True
            End If
            ' Each licence line is paired by index with the line of the current client file at the
            ' same position, and all of them must match. The loop stops at the first mismatch.
            ' Empty lists leave the result False, and a client file shorter than the licence file
            ' throws on indexing.
            If validateServer = True Then 'STEP 5g validate Server & Licence & ClientStatus
                validateServer = False
                filePath = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actLicenceFile", "", "") 'ACT_LICENCE_FILE
                filePath = filePath.Split(",")(0) & clientId.ToLower & filePath.Split(",")(1)
                filePath = Path.Combine(Environment.SystemDirectory, filePath)
                clientListLicence = fileTOlist(filePath)
                filePath = talderexGV.talderexFileName("activate", 1, 2, "talderex", "")
                clientList = fileTOlist(filePath)
                If Not clientList Is Nothing Then
                    If clientList.Count > 0 Then
                        If clientListLicence IsNot Nothing Then
                            If clientListLicence.Count > 0 Then
                                For i = 0 To clientListLicence.Count - 1
                                    If Not verifySystemDetail(clientListLicence(i), clientList(i)) Then
                                        validateServer = False
                                        Exit For
                                    Else
                                        validateServer = True
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
            End If
            If validateServer = True Then actStep = "ServerOk"

            result = actStep
            Return result

        Catch ex As Exception
            ' result is assigned only after the chain finishes, so an exception returns
            ' String.Empty rather than the last stage reached.
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Resolves clientId from galreniaDictionary("clientName") and reads that client's licence
    ''' file. It then requires the file to have at least two lines and to hold lines, found by the
    ''' received server and client system names, that match each received item. A licence list of
    ''' Nothing throws on Count and returns False.
    ''' </summary>
    Public Function ValidateClientWithServerRequest(recString As String) As Boolean
        Dim result As Boolean = False
        Try
            Dim filePath As String = ""
            Dim recItemList As List(Of galreniaActivateItem)
            Dim clientId As String = talderexGV.noToAlphabet(renriZa.renriZaVariables.galreniaDictionary("clientName"))
            Dim clientListLicence As List(Of galreniaActivateItem)

            filePath = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actLicenceFile", "", "") 'ACT_LICENCE_FILE
            filePath = filePath.Split(",")(0) & clientId.ToLower & filePath.Split(",")(1)
            filePath = Path.Combine(Environment.SystemDirectory, filePath)
            clientListLicence = fileTOlist(filePath)

            recItemList = arrayTOitemList(recString)

            If clientListLicence.Count > 1 Then
                Dim itemServer As galreniaActivateItem = systemLineFromList(clientListLicence, recItemList(0).systemName)
                Dim itemClient As galreniaActivateItem = systemLineFromList(clientListLicence, recItemList(1).systemName)
                If Not itemServer Is Nothing Then
                    If Not itemClient Is Nothing Then
                        If verifySystemDetail(itemServer, recItemList(0)) Then
                            If verifySystemDetail(itemClient, recItemList(1)) Then
                                result = True
                            End If
                        End If
                    End If
                End If
            End If

            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Handles a client's activation request. It picks a CLIENT line in the licence file, replaces
    ''' it with a merged line for the requesting machine, and writes both the licence file and the
    ''' current client file. It replies with a string tagged "ProceedClientActivation", which the
    ''' client passes to ProceedClientActivation.
    ''' </summary>
    Public Function ClientActivateRequest(recString As String) As String
        Dim result As String = "ClientCannotActivate"
        Try
            Dim filePath As String = ""
            Dim dbTime As String
            Dim clientId As String = talderexGV.noToAlphabet(renriZa.renriZaVariables.galreniaDictionary("clientName"))
            Dim clientListLicence As New List(Of galreniaActivateItem)
            Dim clientList As New List(Of galreniaActivateItem)
            Dim recItemList As New List(Of galreniaActivateItem)
            Dim clientItem As New galreniaActivateItem
            Dim procItem As New galreniaActivateItem

            recItemList = arrayTOitemList(recString)

            filePath = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actLicenceFile", "", "") 'ACT_LICENCE_FILE
            filePath = filePath.Split(",")(0) & clientId.ToLower & filePath.Split(",")(1)
            filePath = Path.Combine(Environment.SystemDirectory, filePath)
            Dim idx As Integer = 0
            Dim gotOne As Boolean = False
            clientListLicence = fileTOlist(filePath)
            ' A CLIENT line matching the requester on five fields is preferred. There is no Exit
            ' For, so when several lines match, the last one wins. A line with the fixed literals
            ' is used only if no line matches.
            If clientListLicence IsNot Nothing AndAlso clientListLicence.Count > 1 Then
                For i = 0 To clientListLicence.Count - 1
                    If clientListLicence(i).systemType = "CLIENT" Then
                        If verifyExistingActivate(clientListLicence(i), recItemList(1)) Then
                            idx = i
                            gotOne = True
                        End If
                    End If
                Next

                If gotOne = False Then
                    For i = 0 To clientListLicence.Count - 1
                        If clientListLicence(i).systemType = "CLIENT" Then
                            If verifyNewActivate(clientListLicence(i)) Then
                                idx = i
                                gotOne = True
                            End If
                        End If
                    Next
                End If
            End If
            If gotOne = True Then
                procItem = clientListLicence(0)
                ' The replaced line keeps its own entryId in the licence file.
                dbTime = clientListLicence(idx).entryId
                clientItem = createSystemLinesClientFiles(clientListLicence(0), recItemList(1), dbTime)
                clientListLicence(idx) = clientItem

                'if success, write to cent file
                galreniaActivateItem.systemParaWrite(filePath, clientListLicence)
                'if success, update to current file
                filePath = talderexGV.talderexFileName("activate", 1, 2, "talderex", "")
                ' The same index is replaced in the current client file. The merged item is given
                ' that file's own entryId after the licence file is written, so each file keeps
                ' its own entryId, and the reply carries the client file's value. If this file has
                ' fewer lines than idx, the licence file has already been written when the
                ' exception returns "ClientCannotActivate".
                clientList = galreniaActivateItem.systemParaRead(filePath)
                clientItem.entryId = clientList(idx).entryId
                clientList(idx) = clientItem
                galreniaActivateItem.systemParaWrite(filePath, clientList)

                Dim clientName As String
                ' The reply's first field is the text before "~" in the request's header segment.
                clientName = recString.Split(",")(0).ToString.ToString.Split("~")(0)
                result = itemTOstring(clientName, "ProceedClientActivation", procItem, clientItem)
            Else
                ' The refusal is prefixed with this computer's name and a tilde.
                result = My.Computer.Name & "~" & "ClientCannotActivate"
            End If

            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Runs on a machine whose systemType is not SERVER. It writes the received server/client pair
    ''' to the client's system file, the server_current and server_path files, and the registry
    ''' path. Later INFOsaisValidation runs read the system file and server_path back.
    ''' </summary>
    Public Function ProceedClientActivation(recString As String) As String
        Dim result As String = "ClientNotActivated"
        Try
            'to check system info
            If Not renriZa.renriZaVariables.galreniaDictionary("systemType") = "SERVER" Then
                Dim filePath As String = ""
                Dim clientId As String = ""
                Dim recItemList As New List(Of galreniaActivateItem)

                recItemList = arrayTOitemList(recString)
                ' clientId is the part of the server line's clientId before ";", lowercased and
                ' then passed through noToAlphabet. Because it becomes part of a file name, a
                ' Nothing value or one with invalid file-name characters returns
                ' "ClientNotActivated" before anything is written.
                clientId = recItemList(0).clientId.Split(";")(0).ToLower
                clientId = talderexGV.noToAlphabet(clientId)
                If clientId Is Nothing OrElse clientId.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Return result

                filePath = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actSystemFile", "", "") 'ACT_SYSTEM_FILE
                filePath = filePath.Split(",")(0) & clientId & filePath.Split(",")(1)
                filePath = Path.Combine(Environment.SystemDirectory, filePath)
                ' The same two-line list goes to all three files, in server, client order, so
                ' index 0 and index 1 carry the same meaning as in arrayTOitemList.
                galreniaActivateItem.systemParaWrite(filePath, recItemList)

                filePath = talderexGV.talderexFileName("activate", 2, 1, "talderex", "") 'server_current.talderex
                galreniaActivateItem.systemParaWrite(filePath, recItemList)

                filePath = talderexGV.talderexFileName("activate", 2, 2, "talderex", "") 'server_path.talderex
                galreniaActivateItem.systemParaWrite(filePath, recItemList)

                filePath = talderexGV.talderexListObject(renriZa.renriZaVariables.dlistVersion, "=", "Value", "FILES", "Activate", "actRegFile", "", "") 'ACT_REGISTRY_FILE
                filePath = filePath.Split(",")(0) & clientId.ToLower & filePath.Split(",")(1)

                Dim sysdetail As New galreniaSystemPara
                ' The server item is written with True and the client item with False, to the same
                ' registry path, in that order.
                sysdetail.registryParaWrite(recItemList(0), filePath, True)
                sysdetail.registryParaWrite(recItemList(1), filePath, False)


                ' "ClientActivated" is returned only after all file and registry writes complete.
                ' An exception partway through returns "ClientNotActivated" with any earlier
                ' writes left in place.
                result = "ClientActivated"
            Else
                result = "ClientNotActivated"
            End If

            Return result
        Catch ex As Exception
            renriZa.renriZaVariables.talderexErrorHandler(ex)
            Return result
        Finally

        End Try
    End Function

End Class
