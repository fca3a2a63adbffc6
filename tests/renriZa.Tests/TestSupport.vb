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
        Return target.GetType.GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(target)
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
End Module
