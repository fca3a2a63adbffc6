Imports System.IO
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' This machine's activation details, and the two activation lines (the server's and the client's)
''' kept in the registry under HKEY_CURRENT_USER\Software\&lt;name&gt;.
''' </summary>
Public Class galreniaSystemPara
    Dim talderexGV As New renriZaVariables

    ''' <summary>
    ''' This machine's ids, name and path. The ids are digests of facts about the machine, so they
    ''' stay the same from run to run on one machine: procId of the processors, sigId of the
    ''' machine id, basId of the board, tempId of the user and temporary folder, regId of the
    ''' operating system. systemPath is the RootPath setting, the path activateNew stores.
    ''' </summary>
    Public ReadOnly Property sysPara() As galreniaActivateItem
        Get
            Dim item As New galreniaActivateItem
            Dim cpuModel As String = String.Empty
            For Each line As String In readFact("/proc/cpuinfo").Split(vbLf)
                If line.StartsWith("model name") Then
                    cpuModel = line
                    Exit For
                End If
            Next
            Dim machineId As String = readFact("/etc/machine-id")
            If machineId.Length = 0 Then machineId = readFact("/var/lib/dbus/machine-id")
            If machineId.Length = 0 Then machineId = Environment.MachineName
            item.procId = idOf(Environment.ProcessorCount & ";" & Environment.Is64BitOperatingSystem & ";" & cpuModel)
            item.sigId = idOf(machineId)
            item.basId = idOf(readFact("/sys/class/dmi/id/board_vendor") & ";" & readFact("/sys/class/dmi/id/board_name") & ";" & readFact("/sys/class/dmi/id/product_name") & ";" & Environment.MachineName)
            item.tempId = idOf(Environment.UserName & ";" & Path.GetTempPath)
            item.regId = idOf(Environment.OSVersion.VersionString)
            item.systemName = My.Computer.Name
            item.systemPath = talderexGV.talderexListObject(mlistInitialize, "=", "Value", "talderexPath", "RootPath", "", "", "")
            Return item
        End Get
    End Property

    ''' <summary>
    ''' Reads the activation lines kept under the registry key, or Nothing when the key is absent.
    ''' </summary>
    Public Function registryParaRead(ByVal regPath As String) As List(Of galreniaActivateItem)
        Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("Software\" & regPath)
            If regKey Is Nothing Then Return Nothing
            Dim itemList As New List(Of galreniaActivateItem)
            Dim cnt As Integer = 0
            Do While regKey.GetValue(cnt.ToString) IsNot Nothing
                Dim fields() As String = regKey.GetValue(cnt.ToString)
                Dim item As New galreniaActivateItem
                item.procId = fields(0)
                item.sigId = fields(1)
                item.basId = fields(2)
                item.tempId = fields(3)
                item.regId = fields(4)
                item.sysCNo = fields(5)
                item.sysLNo = fields(6)
                item.sysTNo = fields(7)
                item.sysFlag = fields(8)
                item.prodNo = fields(9)
                item.clientName = fields(10)
                item.clientId = fields(11)
                item.updateDate = fields(12)
                item.systemName = fields(13)
                item.systemPath = fields(14)
                item.systemType = fields(15)
                item.entryId = fields(16)
                itemList.Add(item)
                cnt += 1
            Loop
            Return itemList
        End Using
    End Function

    ''' <summary>
    ''' Adds an activation line under the registry key. first starts a fresh list.
    ''' </summary>
    Public Sub registryParaWrite(ByVal item As galreniaActivateItem, ByVal regPath As String, ByVal first As Boolean)
        If first Then Registry.CurrentUser.DeleteSubKeyTree("Software\" & regPath, False)
        Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\" & regPath)
            Dim fields() As String = {item.procId, item.sigId, item.basId, item.tempId, item.regId, item.sysCNo, item.sysLNo, item.sysTNo, item.sysFlag, item.prodNo, item.clientName, item.clientId, item.updateDate, item.systemName, item.systemPath, item.systemType, item.entryId}
            For cnt As Integer = 0 To fields.Length - 1
                If fields(cnt) Is Nothing Then fields(cnt) = String.Empty
            Next
            regKey.SetValue(regKey.ValueCount.ToString, fields, RegistryValueKind.MultiString)
        End Using
    End Sub

    Private Function readFact(ByVal factPath As String) As String
        Try
            If File.Exists(factPath) Then Return File.ReadAllText(factPath).Trim
        Catch ex As Exception
            ' An unreadable fact counts as empty.
        End Try
        Return String.Empty
    End Function

    Private Function idOf(ByVal fact As String) As String
        Using sha As SHA256 = SHA256.Create
            Dim digest() As Byte = sha.ComputeHash(Encoding.UTF8.GetBytes(fact))
            Return BitConverter.ToString(digest, 0, 8).Replace("-", "")
        End Using
    End Function
End Class
