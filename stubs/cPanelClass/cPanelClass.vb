' Stand-in for the client of the product maker's licence web server, which can't be had here. It
' makes no network call and answers every request as a server that refuses: checks give False,
' records come back flagged "Refused" (so no activation or validation step accepts them), and
' text replies carry "Refused". It is compiled into vallaDex (see vallaDex.vbproj).

''' <summary>
''' Licence server client that always refuses.
''' </summary>
Public Class cPanelClass
    Private Const refusedText As String = "Refused"

    'raised when the server reports a new process state; a refusing server has none
    Public Event processFlagChanged(ByVal mvalue As String)

    ''' <summary>
    ''' The server's reply for a product number: "prodNo,Refused".
    ''' </summary>
    Default Public ReadOnly Property prodNoStatus(ByVal prodNo As String) As String
        Get
            Return prodNo & "," & refusedText
        End Get
    End Property

    Public Function galreniaActivateDetails(ByVal prodNo As String, ByVal connectionStatusOf As Boolean) As galreniaActivateItem
        Return refusedItem()
    End Function

    Public Function galreniaActivateCountDetails(ByVal prodNo As String, ByVal connectionStatusOf As Boolean) As galreniaActivateItem
        Return refusedItem()
    End Function

    Public Function ActivateProductNo(ByVal activateItem As galreniaActivateItem, ByVal processFlag As String) As Boolean
        Return False
    End Function

    Public Function validateTptFile(ByVal prodNo As String) As Boolean
        Return False
    End Function

    Public Function validateDnlFile(ByVal prodNo As String) As Boolean
        Return False
    End Function

    Public Function createLisenceServer(ByVal activateItem As galreniaActivateItem) As Boolean
        Return False
    End Function

    Public Function validateClearProdNo(ByVal prodNo As String) As Boolean
        Return False
    End Function

    Public Function validateEntry(ByVal activateItem As galreniaActivateItem) As Boolean
        Return False
    End Function

    Public Function isaisrunWebFile(ByVal url As String, ByVal key As String) As String
        Return refusedText
    End Function

    ''' <summary>
    ''' A record that no check accepts: every field empty and sysFlag "Refused".
    ''' </summary>
    Private Function refusedItem() As galreniaActivateItem
        Dim item As New galreniaActivateItem
        With item
            .procId = String.Empty
            .sigId = String.Empty
            .basId = String.Empty
            .tempId = String.Empty
            .regId = String.Empty
            .sysCNo = String.Empty
            .sysLNo = String.Empty
            .sysTNo = String.Empty
            .sysFlag = refusedText
            .prodNo = String.Empty
            .clientName = String.Empty
            .clientId = String.Empty
            .updateDate = String.Empty
            .systemName = String.Empty
            .systemPath = String.Empty
            .systemType = String.Empty
            .entryId = String.Empty
        End With
        Return item
    End Function
End Class
