Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' One activation line: a machine's ids, its licence numbers and flags, and its name and path.
''' The activation files hold a list of these lines in binary form.
''' </summary>
<Serializable()> _
Public Class galreniaActivateItem
    Public procId As String
    Public sigId As String
    Public basId As String
    Public tempId As String
    Public regId As String
    Public sysCNo As String
    Public sysLNo As String
    Public sysTNo As String
    Public sysFlag As String
    Public prodNo As String
    Public clientName As String
    Public clientId As String
    Public updateDate As String
    Public systemName As String
    Public systemPath As String
    Public systemType As String
    Public entryId As String

    ''' <summary>
    ''' Reads the list stored in an activation file, or Nothing when the file does not exist.
    ''' </summary>
    Public Shared Function systemParaRead(ByVal filePath As String) As List(Of galreniaActivateItem)
        If Not File.Exists(filePath) Then Return Nothing
        Using fs As FileStream = File.OpenRead(filePath)
            Dim bf As New BinaryFormatter
            bf.Binder = New Version1ToVersion2DeserializationBinder
            Return CType(bf.Deserialize(fs), List(Of galreniaActivateItem))
        End Using
    End Function

    ''' <summary>
    ''' Writes the list to an activation file, replacing what it held.
    ''' </summary>
    Public Shared Sub systemParaWrite(ByVal filePath As String, ByVal itemList As List(Of galreniaActivateItem))
        Using fs As FileStream = File.Create(filePath)
            Dim bf As New BinaryFormatter
            bf.Serialize(fs, itemList)
        End Using
    End Sub
End Class
