Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports System.Collections.Generic


Public Class ClientHandle
    Private clientSocket As TcpClient
    Private clientAuth As Boolean = False
    Private gotClient As Boolean = True
    Private up2date As Boolean = False
    Private myID As String
    Private loading As Boolean = False
    Dim hBuffer As List(Of Byte)
    Private myHistory As List(Of Byte)
    Private nStream As NetworkStream
    Private clNo As String
    Private servRef As LocalServer
    Private sendSession As Boolean = False

    Delegate Sub clientStatusEventHandler(sts As String)
    Public Event clientStatus As clientStatusEventHandler

    Public ReadOnly Property connected As Boolean
        Get
            Return gotClient
        End Get
    End Property
    Public ReadOnly Property cid As String
        Get
            Return myID
        End Get
    End Property
    Public ReadOnly Property hasLatest As Boolean
        Get
            Return up2date
        End Get
    End Property

    Public Sub New(nuSocket As TcpClient, ByRef lsr As LocalServer)
        clientSocket = nuSocket
        servRef = lsr
        hBuffer = New List(Of Byte)
        myHistory = New List(Of Byte)
    End Sub

    Public Sub startClient(clNum As String)
        myID = uniqid()
        clNo = clNum
        nStream = clientSocket.GetStream

        Dim sT As Threading.Thread = New Threading.Thread(AddressOf doChat)
        sT.Start()
    End Sub

    Public Sub stopClient()
        gotClient = False
        If nStream IsNot Nothing Then nStream.Close()
        If clientSocket IsNot Nothing Then clientSocket.Close()
    End Sub

    Public Sub resetSteno()
        If sendSession Then up2date = False
    End Sub

    Public Sub loadHistory(data() As Byte)
        If Not clientAuth Then Exit Sub

        loading = True
        up2date = True
        Dim msg As String = "abcd1234"
        If sendSession Then msg = servRef.stenoSessionID
        msg &= "<" & servRef.stenoProtocol & ">"
        Dim sndBuff As Byte() = Encoding.UTF8.GetBytes(msg)

        Try
            nStream.Write(sndBuff, 0, sndBuff.Length)
            nStream.Flush()
        Catch ex As Exception
            stopClient()
            loading = False
            Exit Sub
        End Try


        If data.Length > 0 Then
            For Each bts As Byte In data
                myHistory.Add(bts)
            Next
            Dim stn As New Threading.Thread(AddressOf notify)
            stn.Start()
        Else
            loading = False
        End If
    End Sub

    Private Sub notify()
        Dim buffSize As Integer = 1024
        Dim ender As Byte() = {&H20, &H8}

        Dim unRead As Boolean = False
        Try
            While myHistory.Count > 0
                If buffSize > myHistory.Count Then buffSize = myHistory.Count

                If myHistory(buffSize - 1) > 192 Then
                    buffSize += 1
                    unRead = True
                End If

                Dim plc As Byte() = myHistory.GetRange(0, buffSize).ToArray()

                nStream.Write(plc, 0, plc.Length)
                nStream.Flush()
                Thread.Sleep(100)

                myHistory.RemoveRange(0, buffSize)

                If unRead Then
                    buffSize -= 1
                    unRead = False
                End If
            End While
        Catch ex As Exception
            gotClient = False
            Exit Sub
        End Try

        SyncLock hBuffer
            If hBuffer.Count > 0 Then
                buffSize = 1024
                Try
                    While hBuffer.Count > 0
                        If buffSize > hBuffer.Count Then buffSize = hBuffer.Count
                        Dim data As Byte() = hBuffer.GetRange(0, buffSize).ToArray()
                        nStream.Write(data, 0, data.Length)
                        nStream.Flush()
                        Thread.Sleep(50)
                        hBuffer.RemoveRange(0, buffSize)
                        buffSize = 1024
                    End While
                Catch ex As Exception
                    gotClient = False
                End Try
            End If
            Try
                If gotClient Then nStream.Write(ender, 0, 2)
            Catch ex As Exception
                gotClient = False
            End Try
            loading = False
        End SyncLock
    End Sub

    Public Sub receiveData(data() As Byte)
        If Not clientAuth Then Exit Sub
        SyncLock hBuffer
            If loading Then
                hBuffer.AddRange(data)
                Exit Sub
            Else
                Try
                    nStream.Write(data, 0, data.Length)
                    nStream.Flush()
                Catch ex As Exception
                    stopClient()
                End Try
            End If
        End SyncLock
    End Sub

    Private Sub doChat()
        Dim chatBuffer() As Byte = New Byte(clientSocket.ReceiveBufferSize) {}
        Dim request As Integer

        While (gotClient)
            Try
                request = nStream.Read(chatBuffer, 0, clientSocket.ReceiveBufferSize)
                Dim sRequest As String = Encoding.ASCII.GetString(chatBuffer, 0, request)


                If sRequest.IndexOf("policy-file-req") > -1 Then
                    Dim info As String
                    gotClient = False
                    info = servRef.policy
                    Dim inBytes As Byte() = Encoding.ASCII.GetBytes(info)
                    nStream.Write(inBytes, 0, inBytes.Length)
                    nStream.Flush()
                    clientSocket.Close()
                    Exit Try
                End If

                If sRequest.IndexOf("pass_") > -1 Then
                    Dim clMsg As String = "pass_" & servRef.password
                    Dim prtIdx As Integer = sRequest.IndexOf("<MARKUP_")


                    If prtIdx < 0 Then
                        prtIdx = sRequest.IndexOf(vbNullChar)
                    Else
                        sendSession = True
                    End If


                    Dim clPwd As String

                    If prtIdx > -1 Then
                        clPwd = sRequest.Substring(0, prtIdx)
                    Else
                        Dim clpRaw As String = sRequest.Replace(vbNullChar, " ")
                        clPwd = clpRaw.Trim()
                    End If


                    If clPwd = clMsg Then
                        Dim info As String

                        info = myID & " - client accepted."
                        clientAuth = True

                        RaiseEvent clientStatus(info)
                        Exit Try
                    Else
                        Dim info As String
                        Dim inBytes As Byte()

                        gotClient = False
                        info = myID & " - Invalid password sent."

                        RaiseEvent clientStatus(info)
                        inBytes = Encoding.ASCII.GetBytes(info)

                        nStream.Write(inBytes, 0, inBytes.Length)
                        nStream.Flush()
                        stopClient()

                        Exit Try
                    End If
                End If


                If sRequest.IndexOf("lientInfo") > -1 Then

                    Exit Try
                End If

                Dim invMsg As String

                gotClient = False
                invMsg = myID & " - " & sRequest
                RaiseEvent clientStatus(invMsg)

                invMsg = "Invalid request from " & invMsg
                Dim invBytes As Byte() = Encoding.ASCII.GetBytes(invMsg)
                nStream.Write(invBytes, 0, invBytes.Length)
                nStream.Flush()

                stopClient()
            Catch ex As Exception
                stopClient()
                RaiseEvent clientStatus("Closed socket, client " & clNo)
            End Try

            Array.Clear(chatBuffer, 0, chatBuffer.Length)
            Thread.Sleep(50)
        End While

    End Sub

    Public Function uniqid() As String
        Dim sVal As String
        Dim iVal As Integer
        sVal = Guid.NewGuid().ToString()

        iVal = sVal.GetHashCode()
        uniqid = iVal.ToString("x")
    End Function
End Class
