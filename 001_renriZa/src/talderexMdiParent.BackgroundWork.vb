' Runs the MDI parent's long jobs (bulk posting, trial balance posting, backup, restore and
' database-file execution) on a BackgroundWorker, and manages the tabbed child forms. DoWork picks
' the job from mdiFrmCall(0), creates the worker class by reflection from talderexGV and invokes a
' method chosen by name, passing generalStringVar where an argument is needed. ProgressChanged and
' RunWorkerCompleted drive the status strip fields declared here, and the text a job returns
' becomes its final status message. The tab handlers share _hotTabIndex: MouseMove records the tab
' under the pointer and the close menu items act relative to it. Close-this and close-all-but
' never touch index 0, and close-all keeps the page named tabHome.
Imports System.IO
Imports System.ComponentModel
Imports System.Threading
Partial Public Class talderexMdiParent
    Inherits System.Windows.Forms.Form

#Region ":: Status Strip"
    ''' <summary>
    ''' Text of the current job, set from the shared dictionary during progress and from the job's
    ''' result at completion.
    ''' </summary>
    Public WithEvents tsbStatus As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Percentage bar fed by ProgressChanged and reset to 0 when the worker finishes.
    ''' </summary>
    Public WithEvents tsbPg As System.Windows.Forms.ToolStripProgressBar
    ''' <summary>
    ''' Shows the same percentage as text, so 40 becomes "40%", and is emptied on completion.
    ''' </summary>
    Public WithEvents pgText As System.Windows.Forms.ToolStripStatusLabel
#End Region

#Region ":: Background Worker Events"


    ''' <summary>
    ''' Runs on the worker thread, so mdiFrmCall(0) and generalStringVar must already hold the job's
    ''' inputs when the worker starts. Any exception goes to talderexErrorHandler and leaves
    ''' e.Result unset. This includes a TargetInvocationException wrapping one thrown by an invoked
    ''' method, and a NullReferenceException when GetMethod finds no method of that name.
    ''' </summary>
    Private Sub bw_DoWork(sender As System.Object, e As System.ComponentModel.DoWorkEventArgs) Handles bw.DoWork
        'Start background workers - thread.
        Try

            Dim talderexClassObject As Type
            Dim talderexObject As Object
            Dim tolog As String
            ' Stays empty when no case matches, so an unknown job code completes with a blank
            ' status.
            tolog = String.Empty

            Select Case mdiFrmCall(0)
                Case "0030", "0031", "0035", "6801", "SR01", "J001" 'Bulk Posting
                    ' The Type comes from talderexGV and is built with its parameterless
                    ' constructor; every posting method below is looked up on it by name.
                    talderexClassObject = talderexGV("6519", "galreniaPostingMethods")
                    talderexObject = Activator.CreateInstance(talderexClassObject)


                    Dim dbAccountsDefault As String
                    Dim talderexDbTools As New talderexDatabaseTools
                    Dim spPostSetting As String = Nothing
                    ' Looks up the defaults table name in dlistRalviria, then qualifies it with a
                    ' database name derived from the text before its first underscore. For a value
                    ' like abc_defaults, the result is the talderexDatabaseName result for abc, a
                    ' dot, then abc_defaults.
                    dbAccountsDefault = talderexGV.talderexListObject(renriZaVariables.dlistRalviria, "=", "Value", "0034", "", "TableDefaults", "", "")
                    dbAccountsDefault = talderexGV.talderexDatabaseName(dbAccountsDefault.Split("_"c)(0), False, "") & "." & dbAccountsDefault
                    Select Case mdiFrmCall(0)
                        Case "0030"
                            ' The setting must equal "ENABLE" exactly, case included; any other
                            ' value, or none, falls back to the in-code posting method. The same
                            ' pattern repeats for each posting code below, each with its own
                            ' description text.
                            spPostSetting = talderexDbTools.talderexScalarDataValue("fldvalue", dbAccountsDefault, "fldgroup = '0034' AND flddescription = 'Accounts Bulk Post SP'", False)
                            If spPostSetting = "ENABLE" Then
                                tolog = talderexClassObject.GetMethod("spAccountsPost").Invoke(talderexObject, {"pcurrent"})
                            Else
                                tolog = talderexClassObject.GetMethod("bulkPostingAccounts").Invoke(talderexObject, Nothing)
                            End If
                        Case "0031"
                            spPostSetting = talderexDbTools.talderexScalarDataValue("fldvalue", dbAccountsDefault, "fldgroup = '0034' AND flddescription = 'Inventory Bulk Post SP'", False)
                            If spPostSetting = "ENABLE" Then
                                tolog = talderexClassObject.GetMethod("spInventoryPost").Invoke(talderexObject, {"pcurrent"})
                            Else
                                tolog = talderexClassObject.GetMethod("bulkPostingInventory").Invoke(talderexObject, Nothing)
                            End If
                        Case "0035" 'Trial Balancing
                            spPostSetting = talderexDbTools.talderexScalarDataValue("fldvalue", dbAccountsDefault, "fldgroup = '0034' AND flddescription = 'Trial Balance Post SP'", False)
                            If spPostSetting = "ENABLE" Then
                                tolog = talderexClassObject.GetMethod("spTrialPost").Invoke(talderexObject, {"pcurrent"})
                            Else
                                ' Only the in-code trial posting takes generalStringVar; the
                                ' stored-procedure variants all receive "pcurrent".
                                tolog = talderexClassObject.GetMethod("trialPostingAccounts").Invoke(talderexObject, {generalStringVar})
                            End If
                        Case "6801"
                            spPostSetting = talderexDbTools.talderexScalarDataValue("fldvalue", dbAccountsDefault, "fldgroup = '0034' AND flddescription = 'Textile Bulk Post SP'", False)
                            If spPostSetting = "ENABLE" Then
                                tolog = talderexClassObject.GetMethod("spTextilePost").Invoke(talderexObject, {"pcurrent"})
                            Else
                                tolog = talderexClassObject.GetMethod("bulkPostingBooking").Invoke(talderexObject, Nothing)
                            End If
                        Case "SR01"
                            spPostSetting = talderexDbTools.talderexScalarDataValue("fldvalue", dbAccountsDefault, "fldgroup = '0034' AND flddescription = 'Serial Bulk Post SP'", False)
                            If spPostSetting = "ENABLE" Then
                                tolog = talderexClassObject.GetMethod("spSerialPost").Invoke(talderexObject, {"pcurrent"})
                            Else
                                tolog = talderexClassObject.GetMethod("bulkPostingSerial").Invoke(talderexObject, Nothing)
                            End If
                        Case "J001"
                            spPostSetting = talderexDbTools.talderexScalarDataValue("fldvalue", dbAccountsDefault, "fldgroup = '0034' AND flddescription = 'Service Bulk Post SP'", False)
                            If spPostSetting = "ENABLE" Then
                                ' J001 has no fallback: unless the setting is "ENABLE", no method
                                ' runs and tolog stays empty.
                                tolog = talderexClassObject.GetMethod("spServicePost").Invoke(talderexObject, {"pcurrent"})
                            End If
                    End Select

                Case "0032", "0033", "0039" 'S - tools BackUp
                    ' Backup, restore and file execution share one tools class, created the same
                    ' way as the posting class.
                    talderexClassObject = talderexGV("6516", "galreniaToolsMethods")
                    talderexObject = Activator.CreateInstance(talderexClassObject)

                    Select Case mdiFrmCall(0)
                        Case "0032" 'S - Tools Data Backup
                            ' Only the first comma-separated field picks the mode, and it is
                            ' lowercased and compared with lowercased literals, so "Dump,..."
                            ' selects the dump backup. The whole string is still passed on, and an
                            ' unrecognized mode runs nothing.
                            Select Case generalStringVar.Split(","c)(0).ToLower
                                Case "ENCRYPT".ToLower 'AISBrain (Encryption) Backup
                                    ' The encrypted backup takes a second parameter, passed as
                                    ' Nothing.
                                    tolog = talderexClassObject.GetMethod("talderexBackUpAllDatabases").Invoke(talderexObject, {generalStringVar, Nothing})

                                Case "SECURE".ToLower 'Backup the Database in a Separated folder
                                    tolog = talderexClassObject.GetMethod("talderexBackUpCopyFolder").Invoke(talderexObject, {generalStringVar})

                                Case "DUMP".ToLower 'Backup the Database in a Dump File
                                    tolog = talderexClassObject.GetMethod("talderexBackUpDump").Invoke(talderexObject, {generalStringVar})

                            End Select

                        Case "0033" 'S - Tools Data Restore
                            tolog = talderexClassObject.GetMethod("talderexRestoreAllDatabases").Invoke(talderexObject, {generalStringVar})
                        Case "0039" 'S - Tools Execute Database File
                            tolog = talderexClassObject.GetMethod("talderexExecuteFile").Invoke(talderexObject, {generalStringVar})
                    End Select
            End Select
            ' Every job's text becomes the status shown when the work completes.
            e.Result = tolog


        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try

    End Sub

    ''' <summary>
    ''' Raised on the thread that started the worker, so the status strip can be updated directly. A
    ''' percentage outside the bar's Minimum to Maximum range makes the Value assignment throw, and
    ''' the error handler runs before either label changes.
    ''' </summary>
    Private Sub bw_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bw.ProgressChanged
        'Change Status
        Try
            'Update progress bar
            tsbPg.Value = e.ProgressPercentage
            pgText.Text = e.ProgressPercentage & "%"
            ' The message text is read from the shared dictionary entry "statusString", not from
            ' e.UserState.
            tsbStatus.Text = renriZaVariables.galreniaDictionary("statusString")

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Reading e.Result would throw if DoWork had let an exception escape; its catch-all keeps
    ''' e.Error empty, so a failed job arrives here with Result as Nothing.
    ''' </summary>
    Private Sub bw_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bw.RunWorkerCompleted
        'Change Status
        Try
            tsbPg.Value = 0
            pgText.Text = String.Empty
            ' Nothing comes from a failed job, which clears the status.
            If Not e.Result Is Nothing Then
                ' A result of exactly "TRUE" shows no text; any other string is shown as the
                ' status.
                If e.Result = "TRUE" Then 'Encrypted
                    tsbStatus.Text = String.Empty
                Else
                    tsbStatus.Text = e.Result
                End If
            Else
                tsbStatus.Text = String.Empty
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
#End Region

#Region "Tab Forms"
    ''' <summary>
    ''' Records which tab the pointer is over so the context menu items know their target. It is
    ''' reset to -1 first, so a pointer over the control but off every tab leaves -1.
    ''' </summary>
    Private Sub TabForms_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles TabForms.MouseMove
        Try

            _hotTabIndex = -1

            Dim tc As TabControlEx = DirectCast(sender, TabControlEx)
            Dim idx As Integer
            For idx = 0 To tc.TabPages.Count - 1
                If tc.GetTabRect(idx).Contains(e.Location) Then
                    _hotTabIndex = idx
                    Exit For
                End If
            Next
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub CloseAllButToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CloseAllButToolStripMenuItem.Click
        Try

            Dim idx As Integer
            ' Walks backwards because disposing a page removes it from TabPages and would shift
            ' later indexes. Index 0 is never reached, so it survives along with the hot tab.
            For idx = TabForms.TabPages.Count - 1 To 1 Step -1
                If (idx <> _hotTabIndex) Then

                    Dim tpage As TabPage = TabForms.TabPages(idx)
                    ' Each page's Tag holds its child form, which is disposed together with the
                    ' page.
                    Dim frm As Form = DirectCast(tpage.Tag, Form)
                    frm.Dispose()
                    tpage.Dispose()

                End If
            Next

            ' Relies on the hot tab having been at index 1 or later, so that it now sits at index
            ' 1. With _hotTabIndex at 0 or -1, only index 0 remains and this lookup raises, which
            ' goes to the error handler.
            TabForms.SelectedTab = TabForms.TabPages(1)
            Dim myF As Form
            myF = TabForms.SelectedTab.Tag
            ' Activates the remaining child form so it receives focus.
            myF.Select()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub CloseAllToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CloseAllToolStripMenuItem.Click
        Try
            For Each t As TabPage In TabForms.TabPages
                ' The home page is kept by name rather than by index, unlike the other close
                ' items.
                If t.Name <> "tabHome" Then
                    Dim frm As Form = DirectCast(t.Tag, Form)
                    frm.Dispose()
                    t.Dispose()
                End If
            Next

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

    Private Sub CloseThisToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CloseThisToolStripMenuItem.Click
        Try
            Dim idx As Integer
            ' Starts at 1, so the first tab cannot be closed this way; a _hotTabIndex of -1
            ' matches nothing and closes nothing.
            For idx = 1 To TabForms.TabPages.Count - 1
                If idx = _hotTabIndex Then
                    Dim tpage As TabPage = TabForms.TabPages(idx)
                    Dim frm As Form = DirectCast(tpage.Tag, Form)
                    frm.Dispose()
                    tpage.Dispose()
                End If
            Next
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Set the width of the loading panel
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub talderexMdiParent_Shown(sender As Object, e As System.EventArgs)
        Try
            ' Me.Width is the form's outer width, borders included.
            pnlLoading.Width = Me.Width

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    ''' <summary>
    ''' show Website
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub pnlipLogo_Click(sender As System.Object, e As System.EventArgs) Handles pnlipLogo.Click
        Try
            Dim m_sWebsite As String = "http://www.vendor-site.example/" 'strWebSite
            ' Process.Start with an address hands it to the system's default handler; a failure to
            ' launch goes to the error handler.
            System.Diagnostics.Process.Start(m_sWebsite)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub lnklblralviriaerp_Click(sender As System.Object, e As System.EventArgs) Handles lnklblralviriaerp.Click
        Try
            Dim m_sWebsite As String = "http://www.vendor-site.example/" 'strWebSite
            ' Same action as the logo click.
            System.Diagnostics.Process.Start(m_sWebsite)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

End Class
