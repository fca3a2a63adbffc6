Imports System.IO
Imports System.Reflection

''' <summary>
''' Gives each test a copy of the shipped settings in a folder of its own, loaded into
''' renriZaVariables, and reaches the main window's private parts.
''' </summary>
Public Module TestSupport
    Public ReadOnly binPath As String = Path.GetDirectoryName(GetType(TestSupport).Assembly.Location)

    Public Function freshSettings() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "renriZa-" & Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(folder)
        For Each f In Directory.GetFiles(Path.Combine(binPath, "settings"))
            File.Copy(f, Path.Combine(folder, Path.GetFileName(f)))
        Next
        Environment.CurrentDirectory = binPath
        renriZaVariables.settingsPath = folder
        renriZaVariables.talderexLoadSettings()
        Return folder
    End Function

    Public Function field(ByVal target As Object, ByVal name As String) As Object
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim found = target.GetType.GetField(name, flags)
        ' A WithEvents field is reached through the property the compiler makes for it.
        If found Is Nothing Then Return target.GetType.GetProperty(name, flags).GetValue(target)
        Return found.GetValue(target)
    End Function

    Public Function invoke(ByVal target As Object, ByVal name As String, ParamArray args() As Object) As Object
        Return target.GetType.GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Function

    Public Sub pump(Optional ByVal times As Integer = 20)
        For i = 1 To times
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    ''' <summary>
    ''' A main window as Sub Main creates it, shown so its start runs.
    ''' </summary>
    Public Function startMainWindow() As talderexMdiParent
        renriZaVariables.mdiParentForm = New talderexMdiParent
        renriZaVariables.mdiParentForm.Show()
        pump()
        Return renriZaVariables.mdiParentForm
    End Function

    ''' <summary>
    ''' Runs the action while a timer answers the modal dialogs it opens: message boxes are closed
    ''' and their texts returned; any other dialog goes to the handler, which returns True once done.
    ''' </summary>
    Public Function answering(ByVal action As Action, Optional ByVal handler As Func(Of Form, Boolean) = Nothing) As List(Of String)
        Dim messages As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim ticker As New Timer With {.Interval = 100}
        AddHandler ticker.Tick, Sub()
                                    For Each dialog As Form In Application.OpenForms.Cast(Of Form).ToList
                                        If Not dialog.Modal OrElse handled.Contains(dialog) Then Continue For
                                        If dialog.GetType.Name = "MessageBoxForm" Then
                                            messages.Add(CStr(field(dialog, "msgbox_text")))
                                            handled.Add(dialog)
                                            dialog.Close()
                                        ElseIf handler IsNot Nothing AndAlso handler(dialog) Then
                                            handled.Add(dialog)
                                        End If
                                    Next
                                End Sub
        ticker.Start()
        Try
            action()
        Finally
            ticker.Stop()
            ticker.Dispose()
        End Try
        Return messages
    End Function

    ''' <summary>
    ''' A handler that types the text into an InputBox and presses OK.
    ''' </summary>
    Public Function typing(ByVal text As String) As Func(Of Form, Boolean)
        Return Function(dialog)
                   Dim box = dialog.Controls.OfType(Of TextBox).FirstOrDefault
                   If box Is Nothing Then Return False
                   box.Text = text
                   CType(dialog.AcceptButton, Button).PerformClick()
                   Return True
               End Function
    End Function

    ''' <summary>
    ''' A handler for the Login dialog that tries each "user/password" pair in turn, then cancels.
    ''' </summary>
    Public Function loginAs(ParamArray attempts() As String) As Func(Of Form, Boolean)
        Dim tried As Integer = 0
        Return Function(dialog)
                   If Not TypeOf dialog Is talderexMessage OrElse Application.OpenForms.Cast(Of Form).Any(Function(f) f.GetType.Name = "MessageBoxForm") Then Return False
                   If tried = attempts.Length Then
                       Dim cancel = CType(dialog.Controls.Find("btnCancel", True)(0), Button)
                       cancel.Focus()
                       dialog.BeginInvoke(New Action(AddressOf cancel.PerformClick))
                       Return True
                   End If
                   Dim userBox = dialog.Controls.Find("loginTxt_1", True)(0), passwordBox = dialog.Controls.Find("loginTxt_2", True)(0)
                   Dim yes = CType(dialog.Controls.Find("btnYes", True)(0), Button)
                   userBox.Text = attempts(tried).Split("/"c)(0)
                   passwordBox.Text = attempts(tried).Split("/"c)(1)
                   tried += 1
                   userBox.Focus() : passwordBox.Focus() : yes.Focus()
                   ' Posted, so the timer's tick has returned before a message box can open.
                   dialog.BeginInvoke(New Action(AddressOf yes.PerformClick))
                   Return False
               End Function
    End Function

    ''' <summary>
    ''' Clicks a menu entry of the main window as a user does, by its form code.
    ''' </summary>
    Public Sub clickMenu(ByVal window As talderexMdiParent, ByVal formCode As String)
        Dim entry = CType(field(window, "menulist"), List(Of talderexRAFiles)).First(Function(x) x.fldValue.Split(","c).Length > 2 AndAlso x.fldValue.Split(","c)(2) = formCode)
        window.ClickHandler(New Label With {.Tag = entry}, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' The main window past the licence check, with the seed's admin logged in through menu 0036.
    ''' </summary>
    Public Function loggedInWindow() As talderexMdiParent
        freshSettings()
        Dim window = startMainWindow()
        answering(Sub() window.ClickHandler(New Label With {.Tag = New talderexRAFiles With {.fldId = "Login", .fldValue = "0,Enable,0036,"}}, EventArgs.Empty), loginAs("admin/admin123"))
        window.setClientDtails()
        pump()
        Return window
    End Function

    ''' <summary>
    ''' Loads the shipped schema and seed again, for tests that change data.
    ''' </summary>
    Public Sub loadSchema()
        Dim info As New Diagnostics.ProcessStartInfo("mariadb") With {.UseShellExecute = False, .RedirectStandardInput = True}
        Using p As Diagnostics.Process = Diagnostics.Process.Start(info)
            p.StandardInput.Write(File.ReadAllText(Path.Combine(binPath, "sql", "schema.sql")))
            p.StandardInput.Close()
            p.WaitForExit()
            Assert.Equal(0, p.ExitCode)
        End Using
    End Sub

    ''' <summary>
    ''' The first value a query gives, with @v set to the value.
    ''' </summary>
    Public Function sql(ByVal text As String, Optional ByVal value As String = "") As String
        Using conn As MySql.Data.MySqlClient.MySqlConnection = New renriZaVariables().talderexDbsConnection(False)
            conn.Open()
            Using cmd As New MySql.Data.MySqlClient.MySqlCommand(text, conn)
                cmd.Parameters.AddWithValue("@v", value)
                Return Convert.ToString(cmd.ExecuteScalar)
            End Using
        End Using
    End Function
End Module
