Imports System.Text
Imports System.Threading
Imports System.Net
Imports System.Net.Sockets

Public Class galreniaUDPClientServer
    ''' <summary>
    ''' Used to read the port from the settings list and to look up the type whose methods handle
    ''' activation messages.
    ''' </summary>
    Dim talderexGV As New renriZaVariables
    ''' <summary>
    ''' Shared across instances, so a port read by one instance is used by all of them. It stays at
    ''' 11000 until initializeClientServer reads the configured value.
    ''' </summary>
    Private Shared portNo As Integer = 11000
    Private receivingClient As UdpClient
    Private sendingClient As UdpClient
    Private receivingThread As Thread
    Private closing As Boolean = False
    'custom server response customevent declaration
    Public Event galreniaUDPResponse(ByVal ValidateFlagOf As String)

    Public Sub initializeClientServer()
        Try
            ' Val gives 0 when the configured text does not begin with a number.
            portNo = Val(talderexGV.talderexListObject(renriZaVariables.mlistInitialize, "=", "Value", "appServer", "PortNo", "", "", ""))
            InitializeSender()
            InitializeReceiver()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub InitializeReceiver()
        Try
            ' The receiver listens on the same port number that sendData sends to, so peers
            ' running this class hear each other on it.
            receivingClient = New UdpClient(portNo)
            Dim receivingThread As Thread = New Thread(New ThreadStart(AddressOf [Receiver]))
            ' As a background thread, it does not keep the process alive once the foreground
            ' threads end.
            receivingThread.IsBackground = True
            receivingThread.Start()
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub InitializeSender()
        Try
            ' Port 0 lets the system pick a free local port, which leaves the fixed port to the
            ' receiver. Broadcast is enabled so that a broadcast address can be a target.
            sendingClient = New UdpClient(0)
            sendingClient.EnableBroadcast = True
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub
    Public Sub UDPCSClose()

    End Sub
    Public Sub sendData(ByVal sendStr As String, ByVal sendAddress As String)
        Try
            ' Each send closes the previous client and builds a new one, so every message goes out
            ' from a new socket. The null check covers a first call made before initialization.
            sendingClient?.Close()
            InitializeSender()
            sendingClient.Connect(sendAddress, portNo)
            ' ASCII encoding turns any character outside its range into '?'.
            Dim sendBytes As Byte() = Encoding.ASCII.GetBytes(sendStr)
            sendingClient.Send(sendBytes, sendBytes.Length)
        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub [Receiver]()
        Try
            ' Receive fills this endpoint with the sender's address, but replies are addressed to
            ' the host name carried in the message instead.
            Dim endPoint As New IPEndPoint(IPAddress.Any, 0)
            Do
                ' Receive blocks until a datagram arrives. Each datagram is decoded and handled on
                ' this thread before the next one is read.
                Dim receivedBytes As Byte() = receivingClient.Receive(endPoint)
                Dim receivedData As String = Encoding.ASCII.GetString(receivedBytes)
                processUDPRequest(receivedData)
                ' The flag is checked only after a message has been handled, so a blocked Receive
                ' is not interrupted by it.
                If closing Then
                    Return
                End If
            Loop While True
        Catch ex As Exception
            ' Any error, including one from Receive, ends the loop, so no further messages are
            ' read after it is reported.
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try
    End Sub

    Private Sub processUDPRequest(ByVal recString As String)
        Try
            ' The handler type is looked up at run time and a new instance is made for every
            ' message. Its methods are then called by name through reflection.
            Dim recActive As Type = talderexGV.talderexSwitch("6517", "activateMethods")
            Dim recActiveObj As Object = Activator.CreateInstance(recActive)
            Dim serverResponse As Object
            Dim clientResponse As Object
            ' Messages take the form "host~Header,...". For example, "PC1~ClientActivateRequest,a"
            ' gives host "PC1" and header "ClientActivateRequest". A first field without "~" makes
            ' the index (1) throw, and that error is reported.
            Dim recStrArr As String() = recString.Split(",")
            Dim msgHeader As String = recStrArr(0).ToString.Split("~")(1)
            ' Headers not listed here are ignored, and no reply is sent.
            If msgHeader = "ClientActivateRequest" Then
                ' Only a machine whose systemType is SERVER answers activation requests. The reply
                ' goes back to the host named in the message.
                If renriZaVariables.galreniaDictionary.Item("systemType") = "SERVER" Then
                    serverResponse = recActive.GetMethod("ClientActivateRequest").Invoke(recActiveObj, New Object() {(recString)})
                    sendData(serverResponse, recStrArr(0).ToString.Split("~")(0))
                Else
                    ' The message box runs on the receiving thread, so no more datagrams are read
                    ' until it is closed.
                    MessageBox.Show("Not a Server!", renriZaVariables.galreniaDictionary.Item("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                End If
            ElseIf msgHeader = "ClientCannotActivate" Then
                MessageBox.Show("Cannot Activate Client!", renriZaVariables.galreniaDictionary.Item("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
            ElseIf msgHeader = "ProceedClientActivation" Then
                If renriZaVariables.galreniaDictionary.Item("systemType") <> "SERVER" Then
                    ' Only non-server machines carry out the activation step that comes back from
                    ' the server.
                    clientResponse = recActive.GetMethod("ProceedClientActivation").Invoke(recActiveObj, New Object() {(recString)})
                Else
                    MessageBox.Show("Server System", renriZaVariables.galreniaDictionary.Item("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            ElseIf msgHeader = "ClientNotActivated" Then
                MessageBox.Show("Client Not Activated", renriZaVariables.galreniaDictionary.Item("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf msgHeader = "ClientActivated" Then
                MessageBox.Show("Client Activated", renriZaVariables.galreniaDictionary.Item("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf msgHeader = "ValidateClientWithServerRequest" Then
                If renriZaVariables.galreniaDictionary.Item("systemType") = "SERVER" Then
                    Dim validateStatus As Boolean
                    ' Invoke returns Object, and the assignment converts it to Boolean.
                    validateStatus = recActive.GetMethod("ValidateClientWithServerRequest").Invoke(recActiveObj, New Object() {(recString)})
                    If validateStatus Then
                        Dim serverValidationOKMsg As String
                        ' The reply starts with this machine's name, in the same "host~Header"
                        ' form that incoming messages are split on.
                        serverValidationOKMsg = My.Computer.Name & "~ValidateClientWithServerOK"
                        sendData(serverValidationOKMsg, recStrArr(0).ToString.Split("~")(0))
                    Else
                        Dim serverValidationNotOKMsg As String
                        serverValidationNotOKMsg = My.Computer.Name & "~ValidateClientWithServerNotOK"
                        sendData(serverValidationNotOKMsg, recStrArr(0).ToString.Split("~")(0))
                    End If
                End If
            ElseIf msgHeader = "ValidateClientWithServerOK" Then
                'flag this to complete record check on call line
                RaiseEvent galreniaUDPResponse("ValidateClientWithServerOK")
            ElseIf msgHeader = "ValidateClientWithServerNotOK" Then
                MessageBox.Show("Validation with Server Failed!", renriZaVariables.galreniaDictionary.Item("messageTitle"), MessageBoxButtons.OK, MessageBoxIcon.Stop)
                ' The event is raised on the receiving thread after the message box closes, so
                ' handlers that touch controls run off the UI thread.
                RaiseEvent galreniaUDPResponse("ValidateClientWithServerNotOK")
            End If

        Catch ex As Exception
            renriZaVariables.talderexErrorHandler(ex)
        Finally
        End Try

    End Sub


End Class
