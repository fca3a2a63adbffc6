Imports System.Windows.Forms
Imports MySql.Data.MySqlClient

Public Class talderexDataAdapter
    Private talderexGV As New renriZaVariables
    Private _terminalOrServer As String

    ''' <summary>
    ''' Default property, so an instance indexed with a table name returns this DELETE command
    ''' unexecuted. The text is "DELETE FROM &lt;database&gt;.&lt;table&gt;", plus " WHERE " and
    ''' whereStr copied verbatim when whereStr is not empty. With an empty whereStr there is no
    ''' WHERE clause, so running the command removes every row. Example: ("abc_items", "id = 5")
    ''' gives "DELETE FROM &lt;database for abc&gt;.abc_items WHERE id = 5".
    ''' </summary>
    Default Public ReadOnly Property talderexDADelete(ByVal tableStr As String, Optional ByVal whereStr As String = "") As MySqlCommand
        Get
            Dim talderexDACmd As New MySqlCommand
            Dim talderexDbsCnnct As MySqlConnection
            Dim talderexDACmdStr As String = String.Empty
            Dim databaseName As String

            ' The connection is requested before the Try block, so an exception here skips the
            ' handler below and reaches the caller.
            talderexDbsCnnct = talderexGV.talderexDbsConnection(False)

            Try
                ' The text before the first underscore picks the database. A table name with no
                ' underscore passes the whole name, because Split then returns a one-element
                ' array.
                databaseName = talderexGV.talderexDatabaseName(tableStr.Split("_"c)(0), False, "")
                With talderexDACmd
                    talderexDACmdStr = "DELETE FROM " & databaseName & "." & tableStr
                    If whereStr.Length > 0 Then talderexDACmdStr = talderexDACmdStr & " WHERE " & whereStr
                    .CommandText = talderexDACmdStr
                    .CommandType = CommandType.Text
                    .Connection = talderexDbsCnnct
                End With

            Catch ex As Exception
                ' On failure the shared handler receives the exception and the command is still
                ' returned, possibly without CommandText or Connection set.
                renriZaVariables.talderexErrorHandler(ex)
            Finally

            End Try
            Return talderexDACmd
        End Get
    End Property

    ''' <summary>
    ''' Builds a SELECT with no parameters in SQL clause order. WHERE, GROUP BY and ORDER BY are
    ''' each added only when their argument is non-empty, and all arguments are inserted as written.
    ''' Example: ("id,amt", "abc_items", "amt &gt; 0", "", "id") gives "select id,amt FROM
    ''' &lt;database&gt;.abc_items WHERE amt &gt; 0 ORDER BY id".
    ''' </summary>
    Public ReadOnly Property talderexDASelectCriteria(ByVal fieldStr As String, ByVal tableStr As String, _
                                                Optional ByVal whereStr As String = "", _
                                                Optional ByVal groupbyStr As String = "", _
                                                Optional ByVal orderbyStr As String = "") As MySqlCommand
        Get
            Dim returnCmd As New MySqlCommand
            Dim talderexDbsCnnct As MySqlConnection
            Dim dacmdstr As String = String.Empty
            Dim databaseName As String

            ' As in the DELETE builder, a failure obtaining the connection is not caught by this
            ' property's handler.
            talderexDbsCnnct = talderexGV.talderexDbsConnection(False)

            Try
                databaseName = talderexGV.talderexDatabaseName(tableStr.Split("_"c)(0), False, "")
                With returnCmd
                    dacmdstr = ""
                    dacmdstr = dacmdstr & "select " & fieldStr
                    dacmdstr = dacmdstr & " FROM " & databaseName & "." & tableStr
                    If whereStr.Length > 0 Then dacmdstr = dacmdstr & " WHERE " & whereStr
                    If groupbyStr.Length > 0 Then dacmdstr = dacmdstr & " GROUP BY " & groupbyStr
                    If orderbyStr.Length > 0 Then dacmdstr = dacmdstr & " ORDER BY " & orderbyStr
                    .CommandText = dacmdstr
                    .CommandType = CommandType.Text
                    .Connection = talderexDbsCnnct
                End With
            Catch ex As Exception
                ' Unlike the DELETE and adapter builders, errors here are shown in a message box
                ' and not passed to the shared handler. The command is returned either way.
                MessageBox.Show(ex.Message)
            End Try

            Return returnCmd
        End Get
    End Property

    ''' <summary>
    ''' Returns a parameterised SELECT * for one record positioned relative to masteridString,
    ''' chosen by fetchDirection. The key column is the first name in the table's update metadata.
    ''' Positional moves are limited to the "counter" that masteridString belongs to.
    ''' </summary>
    Public ReadOnly Property talderexDASelect(ByVal masteridString As String, _
                                         ByVal tblName As String, _
                                         Optional ByVal fetchDirection As String = "" _
                                         ) As MySqlCommand
        Get
            Dim returnCmd As New MySqlCommand
            Dim talderexDbsCnnct As MySqlConnection
            Dim talderexDACmdStr As String = String.Empty
            Dim databaseName As String
            Dim currentCounter As String

            talderexDbsCnnct = talderexGV.talderexDbsConnection(False)

            Try
                databaseName = talderexGV.talderexDatabaseName(tblName.Split("_"c)(0), False, "")
                Dim fieldList() As String = talderexGV.trnFetchRange(fetchDirection, masteridString)

                Dim fieldname() As String

                ' The key column list comes from the mlistDBupdate metadata, looked up by the text
                ' after the first underscore and by the full table name, then split on commas.
                ' Only element 0 is used below. A table name without an underscore makes index (1)
                ' throw, and the Catch below reports it.
                fieldname = talderexGV.talderexListObject(renriZaVariables.mlistDBupdate, "=", "Value", tblName.Split("_"c)(1), tblName, "", "", "").ToString.Split(","c)
                ' Counter number read from the initialisation metadata. Only the "C=" and "Cx"
                ' branches use it.
                Dim counternumber As String = talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "talderexPath", "CounterNo", "", "", "").Trim
                currentCounter = String.Empty
                ' The counter is characters 3–4 of the id (zero-based index 2, length 2). For
                ' example, "AB07123" gives "07". Ids shorter than four characters fall back to the
                ' shared dictionary's "counterNo" entry.
                If masteridString.Length >= 4 Then
                    currentCounter = masteridString.Substring(2, 2)
                Else
                    currentCounter = renriZaVariables.galreniaDictionary("counterNo")
                End If

                With returnCmd
                    talderexDACmdStr = ""
                    talderexDACmdStr = talderexDACmdStr & "SELECT * FROM " & databaseName & "." & tblName

                    ' Any other fetchDirection, including the default "", adds no WHERE clause or
                    ' parameter, so the command selects every row of the table.
                    Select Case fetchDirection
                        ' First record: the smallest key whose mcounter column equals the current
                        ' counter.
                        Case "<<"
                            talderexDACmdStr = talderexDACmdStr & " WHERE mcounter = @mcounter"
                            talderexDACmdStr = talderexDACmdStr & " ORDER BY " & fieldname(0) & " ASC limit 1"
                            .Parameters.AddWithValue("@mcounter", currentCounter)
                        ' Last record: the row whose key equals the maximum key among rows whose
                        ' key characters 3–4 equal the counter. This branch filters on the key
                        ' text, not on the mcounter column. MySQL SUBSTRING is 1-based, so (3, 2)
                        ' matches the same characters as Substring(2, 2) above.
                        Case ">>"
                            talderexDACmdStr = talderexDACmdStr & " WHERE " & fieldname(0) & " = (SELECT MAX(" & fieldname(0) & ") "
                            talderexDACmdStr = talderexDACmdStr & "FROM " & databaseName & "." & tblName & " WHERE SUBSTRING(" & fieldname(0) & ", 3, 2) = @mcounter)"
                            .Parameters.AddWithValue("@mcounter", currentCounter)
                        ' Previous record: fetchDirection itself becomes the comparison operator.
                        ' For id "AB07123" the text is "... WHERE key<@masterid AND mcounter =
                        ' @mcounter ORDER BY key DESC limit 1", with @mcounter = "07". This yields
                        ' the nearest lower key in the same counter.
                        Case "<"
                            talderexDACmdStr = talderexDACmdStr & " WHERE " & fieldname(0) & fetchDirection & "@masterid"
                            talderexDACmdStr = talderexDACmdStr & " AND mcounter = @mcounter"
                            talderexDACmdStr = talderexDACmdStr & " ORDER BY " & fieldname(0) & " DESC limit 1"
                            .Parameters.AddWithValue("@masterid", masteridString)
                            .Parameters.AddWithValue("@mcounter", currentCounter)
                        ' Next record: the same shape as "<", but with ">" and ascending order, so
                        ' the nearest higher key in the same counter is returned.
                        Case ">"
                            talderexDACmdStr = talderexDACmdStr & " WHERE " & fieldname(0) & fetchDirection & "@masterid"
                            talderexDACmdStr = talderexDACmdStr & " AND mcounter = @mcounter"
                            talderexDACmdStr = talderexDACmdStr & " ORDER BY " & fieldname(0) & " ASC limit 1"
                            .Parameters.AddWithValue("@masterid", masteridString)
                            .Parameters.AddWithValue("@mcounter", currentCounter)
                        ' Exact record: matches the key only, with no counter restriction.
                        Case "="
                            talderexDACmdStr = talderexDACmdStr & " WHERE " & fieldname(0) & fetchDirection & "@masterid"
                            .Parameters.AddWithValue("@masterid", masteridString)
                        ' "C=" and "Cx" split rows on whether the last two characters of
                        ' mupdateflag equal the configured counter number. A negative position in
                        ' MySQL substring counts from the end of the string.
                        Case "C="
                            talderexDACmdStr = talderexDACmdStr & " WHERE substring(mupdateflag,-2) = @counterno"
                            .Parameters.AddWithValue("@counterno", counternumber)
                        Case "Cx"
                            talderexDACmdStr = talderexDACmdStr & " WHERE substring(mupdateflag,-2) <> @counterno"
                            .Parameters.AddWithValue("@counterno", counternumber)

                    End Select

                    '"<<" first record
                    '">>" last record
                    '"<" previous record
                    '">" next record
                    '"=" exact record

                    .CommandText = talderexDACmdStr
                    .CommandType = CommandType.Text
                    .Connection = talderexDbsCnnct
                End With

            Catch ex As Exception
                ' The command is still returned after an error, possibly with some parameters
                ' already added and no CommandText.
                MessageBox.Show(ex.Message)
            End Try

            Return returnCmd
        End Get
    End Property


    ''' <summary>
    ''' Builds a MySqlDataAdapter with INSERT, DELETE and UPDATE commands generated from the table's
    ''' field metadata. No SelectCommand is set here. Each metadata entry's fldValue is a comma list
    ''' read as name, type, size and key flag, where "True" marks a key column. Each parameter maps
    ''' to the DataRow column with the same name, so a DataTable's column names must match these
    ''' field names.
    ''' </summary>
    Public ReadOnly Property talderexDA(ByVal tblName As String) As MySqlDataAdapter
        Get
            Dim returnDA As New MySqlDataAdapter
            Dim talderexDACmdStr As String = String.Empty
            Dim talderexDbsCnnct As MySqlConnection

            Dim databaseName As String
            Dim fieldList As List(Of talderexRAFiles)
            Dim fieldname() As String

            talderexDbsCnnct = talderexGV.talderexDbsConnection(False)

            Try
                databaseName = talderexGV.talderexDatabaseName(tblName.Split("_"c)(0), False, "")
                ' Field metadata is taken from dlistDBupdate as a list of talderexRAFiles, one
                ' entry per column, in the order the statements list them.
                fieldList = talderexGV.talderexListObject(renriZaVariables.dlistDBupdate, "=", "List", tblName.Split("_"c)(1), tblName, "", "", "")

                With returnDA
                    'INSERT
                    talderexDACmdStr = ""
                    ' INSERT lists every field with "@i" parameters. For fields
                    ' "id,VarChar,10,True" and "amt,Decimal,12,False" the result is "insert into
                    ' <db>.<table> (id,amt) values (@iid,@iamt)". Each Remove strips the trailing
                    ' comma.
                    talderexDACmdStr = "insert into " & databaseName & "." & tblName & " ("
                    For talderexI = 0 To fieldList.Count - 1
                        fieldname = fieldList(talderexI).fldValue.Split(","c)
                        talderexDACmdStr = talderexDACmdStr & fieldname(0) & ","
                    Next
                    talderexDACmdStr = talderexDACmdStr.Remove(talderexDACmdStr.Length - 1) & ") values ("
                    For talderexI = 0 To fieldList.Count - 1
                        fieldname = fieldList(talderexI).fldValue.Split(","c)
                        talderexDACmdStr = talderexDACmdStr & "@i" & fieldname(0) & ","
                    Next
                    talderexDACmdStr = talderexDACmdStr.Remove(talderexDACmdStr.Length - 1) & ")"
                    .InsertCommand = New MySqlCommand

                    With .InsertCommand
                        .CommandText = talderexDACmdStr
                        .Connection = talderexDbsCnnct
                        .CommandType = CommandType.Text
                        For talderexI = 0 To fieldList.Count - 1
                            fieldname = fieldList(talderexI).fldValue.Split(","c)
                            ' Key columns read the row's Original version and support only
                            ' VarChar, Text, Int64 and Date. Non-key columns also support Time and
                            ' Decimal and read the current version. A type not listed adds no
                            ' parameter for its placeholder.
                            If fieldname(3) = "True" Then
                                Select Case fieldname(1)
                                    Case "VarChar"
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.VarChar, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                    Case "Text"
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.Text, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                    Case "Int64"
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.Int64, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                    Case "Date"
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.Date, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                End Select
                            Else
                                Select Case fieldname(1)
                                    Case "VarChar"
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.VarChar, CInt(Val(fieldname(2))), fieldname(0))
                                    Case "Text"
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.Text, CInt(Val(fieldname(2))), fieldname(0))
                                    Case "Date"
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.Date, CInt(Val(fieldname(2))), fieldname(0))
                                    Case "Time"
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.Time, CInt(Val(fieldname(2))), fieldname(0))
                                    Case "Decimal"
                                        ' The Decimal size goes through Val, then "#0.00"
                                        ' formatting, then CInt. For example, "12" becomes "12.00"
                                        ' and then 12, and "10.6" becomes "10.60" and then 11.
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.Decimal, CInt(Format(Val(fieldname(2)), "#0.00")), fieldname(0))
                                    Case "Int64"
                                        .Parameters.Add("@i" & fieldname(0), MySqlDbType.Int64, CInt(Val(fieldname(2))), fieldname(0))
                                End Select
                            End If
                        Next
                    End With

                    'DELETE
                    talderexDACmdStr = "DELETE FROM " & databaseName & "." & tblName & " WHERE "
                    ' The DELETE condition joins only key columns with " and ", and Remove(Length
                    ' - 5) strips the final " and ". For keys id and line the text is "DELETE FROM
                    ' <db>.<table> WHERE id = @did and line = @dline".
                    For talderexI = 0 To fieldList.Count - 1
                        fieldname = fieldList(talderexI).fldValue.Split(","c)
                        If fieldname(3) = "True" Then
                            talderexDACmdStr = talderexDACmdStr & fieldname(0) & " = @d" & fieldname(0) & " and "
                        End If
                    Next
                    talderexDACmdStr = talderexDACmdStr.Remove(talderexDACmdStr.Length - 5)

                    .DeleteCommand = New MySqlCommand
                    With .DeleteCommand
                        .CommandText = talderexDACmdStr
                        .CommandType = CommandType.Text
                        .Connection = talderexDbsCnnct
                        ' Delete parameters read Original values, so a row is matched by the key
                        ' values it was loaded with, even if they were edited before deletion.
                        For talderexI = 0 To fieldList.Count - 1
                            fieldname = fieldList(talderexI).fldValue.Split(","c)
                            If fieldname(3) = "True" Then
                                Select Case fieldname(1)
                                    Case "VarChar"
                                        .Parameters.Add("@d" & fieldname(0), MySqlDbType.VarChar, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                    Case "Text"
                                        .Parameters.Add("@d" & fieldname(0), MySqlDbType.Text, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                    Case "Int64"
                                        .Parameters.Add("@d" & fieldname(0), MySqlDbType.Int64, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                    Case "Date"
                                        .Parameters.Add("@d" & fieldname(0), MySqlDbType.Date, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                End Select
                            End If
                        Next
                    End With

                    talderexDACmdStr = ""
                    ' SET assigns every field from its "@u" parameter. The WHERE clause then
                    ' reuses the same "@u" names for key columns, so each key has one parameter
                    ' serving both places.
                    talderexDACmdStr = "UPDATE " & databaseName & "." & tblName & " SET "
                    For talderexI = 0 To fieldList.Count - 1
                        fieldname = fieldList(talderexI).fldValue.Split(","c)
                        talderexDACmdStr = talderexDACmdStr & fieldname(0) & " = @u" & fieldname(0) & ","
                    Next
                    talderexDACmdStr = talderexDACmdStr.Remove(talderexDACmdStr.Length - 1)
                    talderexDACmdStr = talderexDACmdStr & " WHERE "
                    For talderexI = 0 To fieldList.Count - 1
                        fieldname = fieldList(talderexI).fldValue.Split(","c)
                        If fieldname(3) = "True" Then
                            talderexDACmdStr = talderexDACmdStr & fieldname(0) & " = @u" & fieldname(0) & " and "
                        End If
                    Next
                    ' Strips the trailing " and " from the key condition. Example: "UPDATE
                    ' <db>.<table> SET id = @uid,amt = @uamt WHERE id = @uid".
                    talderexDACmdStr = talderexDACmdStr.Remove(talderexDACmdStr.Length - 5)

                    .UpdateCommand = New MySqlCommand
                    With .UpdateCommand
                        .CommandText = talderexDACmdStr
                        .Connection = talderexDbsCnnct
                        .CommandType = CommandType.Text
                        For talderexI = 0 To fieldList.Count - 1
                            fieldname = fieldList(talderexI).fldValue.Split(","c)
                            ' Because a key's single "@u" parameter reads the Original version,
                            ' SET writes each key's original value back. The WHERE clause matches
                            ' on it, so an edited key value is not written. Non-key columns take
                            ' current values.
                            If fieldname(3) = "True" Then
                                Select Case fieldname(1)
                                    Case "VarChar"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.VarChar, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                    Case "Text"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.Text, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                    Case "Int64"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.Int64, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                    Case "Date"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.Date, CInt(Val(fieldname(2))), fieldname(0)).SourceVersion = DataRowVersion.Original
                                End Select
                            Else
                                Select Case fieldname(1)
                                    Case "VarChar"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.VarChar, CInt(Val(fieldname(2))), fieldname(0))
                                    Case "Text"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.Text, CInt(Val(fieldname(2))), fieldname(0))
                                    Case "Date"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.Date, CInt(Val(fieldname(2))), fieldname(0))
                                    Case "Time"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.Time, CInt(Val(fieldname(2))), fieldname(0))
                                    Case "Decimal"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.Decimal, CInt(Format(Val(fieldname(2)), "#0.00")), fieldname(0))
                                    Case "Int64"
                                        .Parameters.Add("@u" & fieldname(0), MySqlDbType.Int64, CInt(Val(fieldname(2))), fieldname(0))
                                End Select
                            End If
                        Next
                    End With

                End With

            Catch ex As Exception
                ' Errors go to the shared handler, and the adapter is returned with whichever
                ' commands were already assigned.
                renriZaVariables.talderexErrorHandler(ex)
            Finally
            End Try
            Return returnDA
        End Get
    End Property


End Class
