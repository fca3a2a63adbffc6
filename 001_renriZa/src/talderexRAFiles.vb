Imports System.IO
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' One settings entry. The settings files hold one entry a line, its five fields separated by tabs
''' in the order group, type, id, description, value.
''' </summary>
<Serializable()> _
Public Class talderexRAFiles
    Public Property fldGroup As String = String.Empty
    Public Property fldType As String = String.Empty
    Public Property fldId As String = String.Empty
    Public Property fldDescription As String = String.Empty
    Public Property fldValue As String = String.Empty

    Public Shared Function talderexStreamRead(ByVal filePath As String) As List(Of talderexRAFiles)
        Dim result As New List(Of talderexRAFiles)
        For Each line As String In File.ReadAllLines(filePath)
            ' Blank or whitespace-only lines are skipped, so they add no entry.
            If line.Trim.Length = 0 Then Continue For
            ' Four tabs are appended so that even a short line splits into at least five parts.
            ' For example, "Menu<tab>Main" gives group "Menu", type "Main" and an empty id,
            ' description and value. Any parts after the fifth are ignored.
            Dim parts() As String = (line & vbTab & vbTab & vbTab & vbTab).Split(vbTab)
            result.Add(New talderexRAFiles With {.fldGroup = parts(0), .fldType = parts(1), .fldId = parts(2), .fldDescription = parts(3), .fldValue = parts(4)})
        Next
        Return result
    End Function

    Public Shared Sub talderexStreamWrite(ByVal filePath As String, ByVal itemList As List(Of talderexRAFiles))
        ' Fields are written in the same order that talderexStreamRead reads them. A field that
        ' holds a tab or a line break would not read back the same.
        File.WriteAllLines(filePath, itemList.Select(Function(x) String.Join(vbTab, x.fldGroup, x.fldType, x.fldId, x.fldDescription, x.fldValue)))
    End Sub

    ''' <summary>
    ''' Makes a deep copy through a binary serialize and deserialize round trip. T and everything it
    ''' references must be Serializable, as this class is, or Serialize throws.
    ''' </summary>
    Public Shared Function talderexStreamCopy(Of T)(ByVal itemList As List(Of T)) As List(Of T)
        Using ms As New MemoryStream
            Dim bf As New BinaryFormatter
            bf.Serialize(ms, itemList)
            ' Rewinds the stream so Deserialize reads from the start of what was just written.
            ms.Position = 0
            Return CType(bf.Deserialize(ms), List(Of T))
        End Using
    End Function
End Class
