' Runs a form that activates, validates and reports this machine's configuration for a product.
' Submit checks the product's count record, loads the local system parameters and the product's
' activation record, and picks a new or an existing activation. It then extracts files by one of
' two routes, chosen by the connection check box. When cPnl later raises processFlagChanged with
' "downloaded", the licence server is created from the same activateDetail. Validate either writes
' an offline report file or runs a chain of checks that ends in a web call, and the client link
' sends the local parameters to a configured server.
Imports System.IO
Imports renriZa
Imports renriZa.renriZaVariables

Public Class galreniaActivate

    'global initalization varibles
    Dim sysD As galreniaSystemPara
    ''' <summary>
    ''' Scratch path that is reassigned before every file read or write, so its value carries no
    ''' meaning from one handler to the next.
    ''' </summary>
    Dim aPath As String
    Private WithEvents talderexGV As renriZaVariables
    ''' <summary>
    ''' Declared WithEvents so that cPnl_processFlagChanged can handle its processFlagChanged event.
    ''' </summary>
    Private WithEvents cPnl As cPanelClass
    Dim galreniaIStyle As galreniaInterfaceStyle 'renriZa
    Dim mdiFrmCall() As String            'renriZa
    Dim userSpec As talderexRAFiles           'renriZa
    Dim trnType As String                'renriZa
    ''' <summary>
    ''' systemDetail holds the local parameters and activateDetail holds the product's activation
    ''' record. Both are loaded in btnSubmit_Click before the verify and activate functions read
    ''' them, and activateDetail is used again when the download event arrives.
    ''' </summary>
    Private systemDetail, activateDetail As galreniaActivateItem
    Private WithEvents UDPcsClass As galreniaUDPClientServer

    ''' <summary>
    ''' Called by the main window through CreateInstance with the menu call, the user and the menu
    ''' entry.
    ''' </summary>
    Public Sub New(ByVal mdiFrmCall() As String, ByVal userSpec As talderexRAFiles, ByVal menuSpec As talderexRAFiles)
        InitializeComponent()
        Me.mdiFrmCall = mdiFrmCall
        Me.userSpec = userSpec
        talderexGV = New renriZaVariables
        sysD = New galreniaSystemPara
        cPnl = New cPanelClass
        galreniaIStyle = New galreniaInterfaceStyle
        UDPcsClass = New galreniaUDPClientServer
        ' Set up once here so that sendData in LLblActivateClient_Click needs no further
        ' preparation.
        UDPcsClass.initializeClientServer()
    End Sub

#Region "Activate"

    ''' <summary>
    ''' Reports its progress only through updateMessage and returns no status, so a failed step
    ''' shows as a message and the later steps of the same path are skipped.
    ''' </summary>
    Private Sub btnSubmit_Click(sender As Object, e As EventArgs) Handles btnSubmit.Click
        Try
            Dim mBool As Boolean = False
            ' The button stays disabled after the run; only LLblActivateServer_Click enables it
            ' again.
            btnSubmit.Enabled = False
            lblMessage.Text = ""
            updateMessage("Verifying Update status ................")
            ' Nothing is configured unless the count record for the entered product id reports
            ' "newentry".
            If verifyActivateFlag(chkboxConnection.Checked) Then
                updateMessage("verifying Configuration ................")
                ' The order matters here: verifyActivationNew and verifyActivationExisting both
                ' read systemDetail and activateDetail, so both must be loaded first.
                systemDetail = sysD.sysPara

                activateDetail = cPnl.galreniaActivateDetails(txtActivateProductId.Text, chkboxConnection.Checked)
                ' The new path is tried first. The existing path is tried only when the record
                ' does not hold the fixed placeholder values that mark a fresh entry.
                If verifyActivationNew() Then
                    updateMessage("Configuring as new  ................")
                    If activateNew() Then
                        mBool = True
                    Else
                        updateMessage("New Configuring Failed  ................")
                    End If
                ElseIf verifyActivationExisting() Then
                    updateMessage("Updating configuration ................")
                    If activateExisting() Then
                        mBool = True
                    Else
                        updateMessage("Configuration Update Failed ................")
                    End If
                Else
                    updateMessage("Cannot Configure  ................")
                End If

            Else
                updateMessage("Invalid configuration status................")
            End If
            ' Files are extracted only after a successful activation. Both routes are keyed by the
            ' product id, and the connection check box picks validateTptFile or validateDnlFile.
            If mBool = True Then     'extract files 
                updateMessage("Extracting new files ................")
                If chkboxConnection.Checked = True Then
                    If cPnl.validateTptFile(txtActivateProductId.Text) Then
                        updateMessage("Updating files ................")
                    Else
                        updateMessage("Error Extracting files ................")
                    End If
                Else
                    If cPnl.validateDnlFile(txtActivateProductId.Text) Then
                        updateMessage("Updating files ................")
                    Else
                        updateMessage("Error Extracting files ................")
                    End If
                End If

            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when activateDetail.prodNo equals the text box exactly and each of the six
    ''' other fields matches its fixed lowercase literal, ignoring case; for example, a sysFlag of
    ''' "ActivateNew" passes. If any of these fields is Nothing, ToLower throws, and the Catch
    ''' returns False.
    ''' </summary>
    Public Function verifyActivationNew() As Boolean
        'new activation new entry 
        Dim mBool As Boolean = False
        Try
            If activateDetail.prodNo = txtActivateProductId.Text Then
                If activateDetail.procId.ToLower = "dip" Then
                    If activateDetail.sigId.ToLower = "dis" Then
                        If activateDetail.basId.ToLower = "dib" Then
                            If activateDetail.sysFlag.ToLower = "activatenew" Then
                                If activateDetail.systemPath.ToLower = "path" Then
                                    If activateDetail.systemName.ToLower = "name" Then
                                        mBool = True
                                    End If
                                End If
                            End If
                        End If
                    End If

                End If
            End If
            Return mBool
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return mBool
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Checks that a machine already activated still matches the stored file, the server record and
    ''' the local parameters.
    ''' </summary>
    Public Function verifyActivationExisting() As Boolean
        'updated activated data
        Dim mBool As Boolean = False
        Try
            Dim mList As New List(Of galreniaActivateItem)
            'validate startupString 
            If galreniaDictionary("startupString").ToLower <> "invalid" Then
                ' This is the same activate file that btnValidate_Click reads, named through
                ' talderexFileName with the arguments 2, 2.
                aPath = talderexGV.talderexFileName("activate", 2, 2, "talderex", "")
                mList = galreniaActivateItem.systemParaRead(aPath)

                ' If no stored entry has this machine's system name, Find returns Nothing and
                ' reading mItem1.prodNo throws; the Catch then returns False.
                Dim mItem1 As galreniaActivateItem = mList.Find(Function(x As galreniaActivateItem) x.systemName = systemDetail.systemName)
                If txtActivateProductId.Text = mItem1.prodNo Then
                    If activateDetail.prodNo = mItem1.prodNo Then
                        ' Comparing the stored entry with both activateDetail and systemDetail
                        ' requires all three sources to agree on the five identifying fields.
                        If verifySystemDetails(mItem1, activateDetail) Then
                            If verifySystemDetails(mItem1, systemDetail) Then
                                ' activateNew writes "Activate" into this flag, so a machine that
                                ' was activated once passes here on its next run.
                                If activateDetail.sysFlag.ToLower = "activate" Then
                                    mBool = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            Return mBool
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return mBool
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Compares only procId, sigId, basId, systemName and systemPath with plain equality; prodNo,
    ''' tempId, regId and sysFlag play no part. Both arguments are ByRef but neither one is changed.
    ''' </summary>
    Public Function verifySystemDetails(ByRef sysDet1 As galreniaActivateItem, ByRef sysDet2 As galreniaActivateItem) As Boolean
        Dim mbool As Boolean = False
        Try
            If sysDet1.procId = sysDet2.procId Then
                If sysDet1.sigId = sysDet2.sigId Then
                    If sysDet1.basId = sysDet2.basId Then
                        If sysDet1.systemName = sysDet2.systemName Then
                            If sysDet1.systemPath = sysDet2.systemPath Then
                                mbool = True
                            End If
                        End If
                    End If
                End If
            End If
            Return mbool
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return mbool
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Fetches the count record for the entered product id through cPnl, passing the connection
    ''' flag on. Returns True only if prodNo matches the text box exactly and sysFlag is "newentry"
    ''' in any letter case.
    ''' </summary>
    Public Function verifyActivateFlag(ByVal connectionStatusOf As Boolean) As Boolean
        'updated activated data
        Dim mBool As Boolean = False
        Try
            Dim mitem As galreniaActivateItem
            mitem = cPnl.galreniaActivateCountDetails(txtActivateProductId.Text, connectionStatusOf)
            If mitem.prodNo = txtActivateProductId.Text Then
                If mitem.sysFlag.ToLower = "newentry" Then
                    mBool = True
                End If
            End If

            Return mBool
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return mBool
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Replaces the placeholder fields of activateDetail with the local identifiers, the root path
    ''' from the initialize list and this computer's name. It then records the result with
    ''' cPnl.ActivateProductNo.
    ''' </summary>
    Public Function activateNew() As Boolean
        Dim mBool As Boolean = False
        Try
            activateDetail.procId = systemDetail.procId
            activateDetail.basId = systemDetail.basId
            activateDetail.sigId = systemDetail.sigId
            activateDetail.tempId = systemDetail.tempId
            activateDetail.regId = systemDetail.regId
            ' A 14-digit stamp with the year first and a 24-hour clock, so sorting the strings
            ' also sorts the times.
            activateDetail.updateDate = Now.ToString("yyyyMMddHHmmss")
            activateDetail.systemPath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "RootPath", "", "", "")
            ' verifyActivationExisting looks for this flag, so the next Submit takes the existing
            ' path.
            activateDetail.sysFlag = "Activate"
            activateDetail.systemName = My.Computer.Name
            'save file first update in the server
            If chkboxConnection.Checked Then
                mBool = True
            Else
                If cPnl.ActivateProductNo(activateDetail, "ActivateNew") Then
                    mBool = True
                End If
            End If

            Return mBool

        Catch ex As Exception
            talderexErrorHandler(ex)
            Return mBool
        Finally

        End Try
    End Function

    ''' <summary>
    ''' Keeps the stored identifying fields, takes tempId and regId from the local parameters,
    ''' refreshes the stamp and raises the first two digits of sysTNo by one.
    ''' </summary>
    Public Function activateExisting() As Boolean
        Dim mBool As Boolean = False
        Try
            ' sysTNo must have at least four characters, or Substring throws and the Catch returns
            ' False. For example, "0312" gives Val("03") + 1 = 4, then "04" & "12" = "0412". A
            ' non-numeric prefix counts as 0 and gives "01", and "99" becomes "100", which makes
            ' the value one character longer.
            Dim tno As String = (Val(activateDetail.sysTNo.Substring(0, 2)) + 1).ToString("00")
            tno = tno & activateDetail.sysTNo.Substring(2, 2)
            activateDetail.tempId = systemDetail.tempId
            activateDetail.regId = systemDetail.regId
            activateDetail.updateDate = Now.ToString("yyyyMMddHHmmss")
            activateDetail.sysTNo = tno
            ' As in activateNew, ActivateProductNo is called only when the box is unchecked, here
            ' with mode "Activate".
            If chkboxConnection.Checked = False Then
                If cPnl.ActivateProductNo(activateDetail, "Activate") Then
                    mBool = True
                End If
            Else
                mBool = True
            End If

            Return mBool
        Catch ex As Exception
            talderexErrorHandler(ex)
            Return mBool
        Finally

        End Try

    End Function

    ''' <summary>
    ''' Finishes the Submit path after cPnl reports a change of its process flag.
    ''' </summary>
    Private Sub cPnl_processFlagChanged(mvalue As String) Handles cPnl.processFlagChanged
        'throughlisten to the process param after each change in process flag
        Try
            ' Only "downloaded", in any letter case, is acted on; all other values are ignored.
            Select Case mvalue.ToLower
                Case "downloaded"
                    ' Relies on the activateDetail left by the last Submit. If Submit has not run,
                    ' activateDetail is Nothing here.
                    If cPnl.createLisenceServer(activateDetail) Then
                        updateMessage("Updated Sucsessfully ................")
                    Else
                        updateMessage("incomplete Update ................")
                    End If


            End Select
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Prepares the activate panel; the Click handler does the work, while LinkClicked only marks
    ''' the link visited.
    ''' </summary>
    Private Sub LLblActivateServer_Click(sender As Object, e As EventArgs) Handles LLblActivateServer.Click
        Try
            btnSubmit.Enabled = True
            pnlHeading.Visible = True
            lblHeading.Visible = True
            pnlMessage.Visible = True
            pnlActivate.Visible = True
            pnlValidate.Visible = False

            ' An unconfigured machine ("invalid") must type a product id. Otherwise the id is
            ' prefilled from galreniaDictionary and hidden, and the button is relabelled "Run".
            Select Case galreniaDictionary("startupString").ToLower
                Case "invalid"
                    txtActivateProductId.Visible = True
                    lblPId.Visible = True
                    lblHeading.Text = "Configure Application"
                    txtActivateProductId.Text = ""
                Case Else
                    txtActivateProductId.Visible = False
                    lblPId.Visible = False
                    btnSubmit.Text = "Run"
                    txtActivateProductId.Text = galreniaDictionary("productId")
                    lblHeading.Text = "Reconfigure Application"
            End Select

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally


        End Try
    End Sub

    Private Sub LLblActivateServer_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LLblActivateServer.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Appends each message on a new line. Because Submit and Validate first clear the label to "",
    ''' their first message follows an empty line.
    ''' </summary>
    Private Sub updateMessage(txtMessage As String)

        Try
            lblMessage.Text = lblMessage.Text & vbCrLf & txtMessage
            ' The handlers run on the UI thread, so without Refresh the label would only repaint
            ' after the whole handler returns.
            lblMessage.Refresh()
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    Private Sub lblMsg_Click(sender As Object, e As EventArgs)
        Try
            ' Pings a fixed public host and reports only whether it answered.
            If My.Computer.Network.Ping("www.Google.com") = True Then
                MsgBox("Internet Connection Ok")
            Else
                MsgBox("No Internet Connection")
            End If
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

#End Region

#Region "Validate"

    ''' <summary>
    ''' Shows the validate panel and hides the activate panel; btnValidate_Click does the actual
    ''' work.
    ''' </summary>
    Private Sub LLblValidate_Click(sender As Object, e As EventArgs) Handles LLblValidate.Click
        Try
            btnValidate.Enabled = True
            pnlHeading.Visible = True
            lblHeading.Visible = True
            pnlMessage.Visible = True
            pnlValidate.Visible = True
            pnlActivate.Visible = False
            btnValidate.Text = "Run"
            lblHeading.Text = "Validating"
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Only marks the link visited; the panel switch is done in LLblValidate_Click.
    ''' </summary>
    Private Sub LLblValidate_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LLblValidate.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub


    ''' <summary>
    ''' Reads the stored activate list. With the connection box checked, it only writes an offline
    ''' report. Otherwise it checks the status through cPnl, validates the entries of several files
    ''' in a fixed order, and on success calls the validate-flag web address.
    ''' </summary>
    Private Sub btnValidate_Click(sender As Object, e As EventArgs) Handles btnValidate.Click
        Try
            Dim mbool As Boolean = True
            Dim mSystemDetail As galreniaActivateItem
            Dim actRegList As New List(Of galreniaActivateItem)
            Dim actSysList As New List(Of galreniaActivateItem)
            Dim actRestoreList As New List(Of galreniaActivateItem)
            Dim actLicList As IList(Of galreniaActivateItem)
            btnValidate.Enabled = False
            lblMessage.Text = ""
            updateMessage("Initializing ................")
            mSystemDetail = sysD.sysPara

            'Offline update con be updated to the server for validation 
            aPath = talderexGV.talderexFileName("activate", 2, 2, "talderex", "")
            ' This is the same file that verifyActivationExisting reads. A Nothing result sends
            ' the unchecked path to the "NewId" branch.
            actSysList = galreniaActivateItem.systemParaRead(aPath)
#Region "offline configuration write"

            ' In this branch no validation runs and no web call is made; only the report file is
            ' produced.
            If chkboxConnection.Checked Then
                aPath = talderexGV.talderexFileName("activateOffline", 2, 2, "talderex", "")
                ' Both letter cases of the extension are replaced, so the report never overwrites
                ' the real activate file.
                aPath = aPath.Replace(".TALDEREX", ".@#$").Replace(".talderex", ".@#$")
                Path.GetDirectoryName(aPath)
                If Not Directory.Exists(Path.GetDirectoryName(aPath)) Then
                    Directory.CreateDirectory(Path.GetDirectoryName(aPath))

                End If

                ' Deleting and recreating the file makes each run start empty; systemParaWrite
                ' then writes the stored list first.
                If File.Exists(aPath) Then
                    File.Delete(aPath)
                End If

                File.Create(aPath).Dispose()

                If Not actSysList Is Nothing Then

                    galreniaActivateItem.systemParaWrite(aPath, actSysList)
                End If

                Dim mStreamWriter As StreamWriter
                ' Opened with FileMode.Append so that the plain "name : value" block follows the
                ' list that was just written.
                mStreamWriter = New StreamWriter(File.Open(aPath, FileMode.Append))

                Using mStreamWriter
                    With mStreamWriter
                        .WriteLine("")
                        .WriteLine("")
                        .WriteLine("System Details")
                        .WriteLine("basId : " & mSystemDetail.basId)
                        .WriteLine("clientId : " & mSystemDetail.clientId)
                        .WriteLine("clientName : " & mSystemDetail.clientName)
                        .WriteLine("entryId : " & mSystemDetail.entryId)
                        .WriteLine("procId : " & mSystemDetail.procId)
                        .WriteLine("prodNo : " & mSystemDetail.prodNo)
                        .WriteLine("regId : " & mSystemDetail.regId)
                        .WriteLine("sigId : " & mSystemDetail.sigId)
                        .WriteLine("sysCNo : " & mSystemDetail.sysCNo)
                        .WriteLine("sysFlag : " & mSystemDetail.sysFlag)
                        .WriteLine("sysLNo : " & mSystemDetail.sysLNo)
                        .WriteLine("systemName : " & mSystemDetail.systemName)
                        .WriteLine("systemPath : " & mSystemDetail.systemPath)
                        .WriteLine("systemType : " & mSystemDetail.systemType)
                        .WriteLine("sysTNo : " & mSystemDetail.sysTNo)
                        .WriteLine("tempId : " & mSystemDetail.tempId)
                        .WriteLine("updateDate : " & mSystemDetail.updateDate)
                    End With
                End Using
                mStreamWriter.Close()
            Else
#End Region

                If Not actSysList Is Nothing Then
                    ' Finds this machine's entry. The first ";"-separated part of its clientId
                    ' goes through noToAlphabet to give the client name used in the file names
                    ' below.
                    Dim ActMini As galreniaActivateItem = actSysList.Find(Function(x As galreniaActivateItem) x.systemName = mSystemDetail.systemName)
                    Dim mClient As String = talderexGV.noToAlphabet(ActMini.clientId.Split(";")(0))
                    '1.system parameter validation
                    Dim mProdNo As String
                    If cPnl.validateClearProdNo(ActMini.prodNo) Then
                        ' The value from cPnl's default indexer is comma-separated, and its second
                        ' field must be exactly "NewEntry". Unlike verifyActivateFlag, this test
                        ' is case-sensitive.
                        mProdNo = cPnl(ActMini.prodNo)
                        If Not mProdNo Is Nothing Then
                            If mProdNo.Split(",")(1) = "NewEntry" Then
                                updateMessage("Validating step1 ................")
                                mSystemDetail.prodNo = ActMini.prodNo
                                ' In this branch the results of validateEntry are not used, so
                                ' mbool stays True once the status checks have passed.
                                cPnl.validateEntry(mSystemDetail)

                                updateMessage("Validating step2 ................")
                                'validate system files 
                                cPnl.validateEntry(actSysList(0))
                                ' Only the first two stored entries are validated. The list must
                                ' hold at least two, or the index throws and the Catch ends the
                                ' run.
                                cPnl.validateEntry(actSysList(1))

                                '2.Regsitry file validation 
                                aPath = talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actRegFile", "", "")
                                ' The configured value is "prefix,suffix", and the client name
                                ' goes between the two parts. For example, "reg,.talderex" with client
                                ' "abc" gives "regabc.talderex".
                                aPath = aPath.Split(",")(0) & mClient.ToLower & aPath.Split(",")(1)
                                actRegList = sysD.registryParaRead(aPath)
                                ' No registry file 
                                If actRegList.Count > 1 Then
                                    updateMessage("Validating step3 ................")
                                    cPnl.validateEntry(actRegList(0))
                                    cPnl.validateEntry(actRegList(1))
                                End If


                                '3.systemrestore file validation 
                                aPath = talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actSystemFile", "", "")
                                aPath = aPath.Split(",")(0) & mClient.ToLower & aPath.Split(",")(1)
                                ' The restore and licence files are looked up in
                                ' Environment.SystemDirectory, whereas the registry path is used
                                ' just as it was built.
                                aPath = Path.Combine(Environment.SystemDirectory, aPath)
                                actRestoreList = galreniaActivateItem.systemParaRead(aPath)
                                If actRestoreList.Count > 1 Then
                                    updateMessage("Validating step4 ................")
                                    cPnl.validateEntry(actRestoreList(0))
                                    cPnl.validateEntry(actRestoreList(1))
                                End If

                                '4 License file validation
                                'normal file permission 
                                aPath = talderexGV.talderexListObject(dlistVersion, "=", "Value", "FILES", "Activate", "actLicenceFile", "", "")
                                aPath = aPath.Split(",")(0) & mClient.ToLower & aPath.Split(",")(1)
                                aPath = Path.Combine(Environment.SystemDirectory, aPath)
                                actLicList = galreniaActivateItem.systemParaRead(aPath)
                                ' Every licence entry is validated, and the counter appears in the
                                ' message, for example "Validating step5- 0".
                                If actLicList.Count > 0 Then
                                    For cnt As Integer = 0 To actLicList.Count - 1
                                        updateMessage("Validating step5- " & cnt & " ................")
                                        cPnl.validateEntry(actLicList(cnt))
                                    Next
                                End If


                                '5 Temp config file validation 
                                aPath = talderexGV.talderexFileName("activate", 1, 2, "talderex", "")
                                actLicList = galreniaActivateItem.systemParaRead(aPath)
                                If actLicList.Count > 0 Then
                                    For cnt As Integer = 0 To actLicList.Count - 1
                                        updateMessage("Validating step6- " & cnt & " ................")
                                        cPnl.validateEntry(actLicList(cnt))
                                    Next
                                End If

                            Else
                                updateMessage("invalid Validate Status  ................")
                                mbool = False
                            End If
                        Else
                            updateMessage("invalid Validate Status  ................")
                            mbool = False
                        End If
                    Else
                        updateMessage("Validate Clear Failed ................")
                        mbool = False
                    End If
                Else
                    ' With no stored list the machine has never been activated, so its status is
                    ' looked up under the fixed key "NewId". Here the result of validateEntry does
                    ' count.
                    Dim mstring As String = cPnl("NewId")
                    If Not mstring = Nothing Then
                        If mstring.Split(",")(1) = "NewEntry" Then
                            updateMessage("Validating new step1 ................")
                            If cPnl.validateClearProdNo("NewId") Then
                                mSystemDetail.prodNo = "NewId"
                                If Not cPnl.validateEntry(mSystemDetail) Then
                                    mbool = False
                                    updateMessage("Validate New Faliled ................")
                                End If
                            Else
                                updateMessage("Validate Clear Failed ................")
                                mbool = False
                            End If
                        Else
                            updateMessage("invalid Validate Status (new)  ................")
                            mbool = False
                        End If
                    Else
                        updateMessage("invalid Validate Status (new)  ................")
                        mbool = False
                    End If
                End If

                ' Builds the address as ActivateFolder & "/" & validateFlagUpdate & "?prodNo=" &
                ' prodNo. For example, folder "A", page "B" and product "P1" give "A/B?prodNo=P1".
                If mbool = True Then
                    'update validate Flag ...galreniaUpdate
                    Dim mUrl As String = ""
                    mUrl = talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "ActivateFolder", "", "")
                    mUrl = mUrl & "/" & talderexGV.talderexListObject(dlistVersion, "=", "Value", "URL", "Activate", "validateFlagUpdate", "", "")
                    mUrl = mUrl & "?"
                    mUrl = mUrl & "prodNo" & "=" & mSystemDetail.prodNo
                    ' The response is not inspected, so "Validation Completed" is shown whatever
                    ' the call returns.
                    Dim mResult As String = cPnl.isaisrunWebFile(mUrl, "ISAISY20")

                    updateMessage("Validation Completed ..............")
                End If

            End If

        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

#End Region

#Region "connection"

    ''' <summary>
    ''' Sends the local system parameters to the server named under appServer/ServerName in the
    ''' initialize list.
    ''' </summary>
    Private Sub LLblActivateClient_Click(sender As Object, e As EventArgs) Handles LLblActivateClient.Click
        Try
            Dim mServer As String = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "appServer", "ServerName", "", "", "")
            systemDetail = sysD.sysPara

            ' The format is the computer name, "~ClientActivateRequest", then 17 pairs of the form
            ' value~value joined by commas. For example, procId "P" and sigId "S" begin
            ' "HOST~ClientActivateRequest,P~P,S~S". A comma or tilde inside a value is not
            ' escaped.
            Dim mMessage As String = My.Computer.Name & "~ClientActivateRequest," & systemDetail.procId & "~" & systemDetail.procId & _
                                                                            "," & systemDetail.sigId & "~" & systemDetail.sigId & _
                                                                            "," & systemDetail.basId & "~" & systemDetail.basId & _
                                                                            "," & systemDetail.tempId & "~" & systemDetail.tempId & _
                                                                            "," & systemDetail.regId & "~" & systemDetail.regId & _
                                                                            "," & systemDetail.sysCNo & "~" & systemDetail.sysCNo & _
                                                                            "," & systemDetail.sysLNo & "~" & systemDetail.sysLNo & _
                                                                            "," & systemDetail.sysTNo & "~" & systemDetail.sysTNo & _
                                                                            "," & systemDetail.sysFlag & "~" & systemDetail.sysFlag & _
                                                                            "," & systemDetail.prodNo & "~" & systemDetail.prodNo & _
                                                                           "," & systemDetail.clientName & "~" & systemDetail.clientName & _
                                                                           "," & systemDetail.clientId & "~" & systemDetail.clientId & _
                                                                           "," & systemDetail.updateDate & "~" & systemDetail.updateDate & _
                                                                           "," & systemDetail.systemName & "~" & systemDetail.systemName & _
                                                                           "," & systemDetail.systemPath & "~" & systemDetail.systemPath & _
                                                                            "," & systemDetail.systemType & "~" & systemDetail.systemType & _
                                                                            "," & systemDetail.entryId & "~" & systemDetail.entryId
            UDPcsClass.sendData(mMessage, mServer)
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try

    End Sub

    ''' <summary>
    ''' Only marks the link visited; the message is sent from LLblActivateClient_Click.
    ''' </summary>
    Private Sub LLblActivateClient_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LLblActivateClient.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

#End Region

    Private Sub lnklblClose_Click(sender As Object, e As EventArgs) Handles lnklblClose.Click
        Try
            Me.BeginInvoke(New MethodInvoker(AddressOf Me.Close)) 'after the link's mouse-up, which Mono runs on the closed form
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Only marks the link visited; closing is handled in lnklblClose_Click.
    ''' </summary>
    Private Sub lnklblClose_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lnklblClose.LinkClicked
        Try
            e.Link.Visited = True
        Catch ex As Exception
            talderexErrorHandler(ex)
        Finally

        End Try
    End Sub

End Class
