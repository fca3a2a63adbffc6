''' <summary>
''' Tests talderexListObject on a three-item list: "=" reads a field from the first match or returns
''' every match as a new list, "-" removes the first match or all matches, and "+" writes a field on
''' every match. Empty filter arguments match anything, so each call narrows the rows by the filters
''' that are filled in.
''' </summary>
Public Class ListObjectTests
    Private ReadOnly gv As New renriZaVariables

    ''' <summary>
    ''' The first and third items share fldId "a" and fldType "Barcode" but sit in different groups,
    ''' so one filter picks two rows and a second filter narrows them to one.
    ''' </summary>
    Private Function sample() As List(Of talderexRAFiles)
        Return New List(Of talderexRAFiles) From {
            New talderexRAFiles With {.fldGroup = "Inventory", .fldType = "Barcode", .fldId = "a", .fldDescription = "one", .fldValue = "ENABLE"},
            New talderexRAFiles With {.fldGroup = "Inventory", .fldType = "PartNumber", .fldId = "b", .fldDescription = "two", .fldValue = "DISABLE"},
            New talderexRAFiles With {.fldGroup = "Other", .fldType = "Barcode", .fldId = "a", .fldDescription = "three", .fldValue = "X"}}
    End Function

    <Fact>
    Public Sub readsFirstMatchOrEmptyAndListsEveryMatch()
        Dim items = sample()
        ' Group "Inventory" plus type "Barcode" leaves only the first item.
        Assert.Equal("ENABLE", gv.talderexListObject(items, "=", "Value", "Inventory", "", "", "", "Barcode"))
        ' Id "a" matches the first and third items, and value "X" leaves only the third.
        Assert.Equal("three", gv.talderexListObject(items, "=", "Description", "", "a", "", "X", ""))
        ' With no match the read gives an empty string rather than Nothing.
        Assert.Equal(String.Empty, gv.talderexListObject(items, "=", "Value", "Missing", ""))
        Dim found As List(Of talderexRAFiles) = gv.talderexListObject(items, "=", "List", "", "a")
        Assert.Equal(2, found.Count)
        ' The source still has three items after the result is cleared, so "List" builds a
        ' separate list.
        found.Clear()
        Assert.Equal(3, items.Count)
    End Sub

    <Fact>
    Public Sub removesEveryMatchOrTheFirst()
        Dim items = sample()
        ' "Item" removes only the first Barcode match and returns its value.
        Assert.Equal("ENABLE", gv.talderexListObject(items, "-", "Item", "", "", "", "", "Barcode"))
        Assert.Equal(2, items.Count)
        ' "List" removes the one Barcode item still left and returns 1.
        Assert.Equal(1, gv.talderexListObject(items, "-", "List", "", "", "", "", "Barcode"))
        Assert.Equal("b", items.Single.fldId)
    End Sub

    <Fact>
    Public Sub writesTheNamedFieldOnEveryMatch()
        Dim items = sample()
        ' The text after ";" is the new value; it is returned, and both id "a" items get it.
        Assert.Equal("X:FAV#", gv.talderexListObject(items, "+", "Description;X:FAV#", "", "a", "", "", ""))
        Assert.Equal(2, items.Where(Function(x) x.fldDescription = "X:FAV#").Count)
        ' Group and id together target only the second item.
        gv.talderexListObject(items, "+", "Value;new", "Inventory", "b", "", "", "")
        Assert.Equal("new", items(1).fldValue)
    End Sub
End Class
