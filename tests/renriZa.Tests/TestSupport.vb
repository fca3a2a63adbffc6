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
End Module
