' Stand-in for SQL Server, which cannot be had here. It speaks the part of the TDS protocol that
' System.Data.SqlClient uses (PRELOGIN without encryption, LOGIN7, SQL batch, RPC) on 127.0.0.1
' and runs the program's stored procedures against tables kept in memory (see Database.vb).
' Start: dotnet SqlServer.dll [port, default 1433] [folder of .csv files to load]
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text

Module Program
    Private Const PacketSize As Integer = 4096

    Sub Main(ByVal args As String())
        Dim port As Integer = If(args.Length > 0, CInt(args(0)), 1433)
        If args.Length > 1 Then Database.LoadFolder(args(1))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:" & port)
        Do
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Threading.Thread(Sub() Serve(client))
            worker.IsBackground = True
            worker.Start()
        Loop
    End Sub

    ''' <summary>
    ''' Answers one connection's messages until the client closes it.
    ''' </summary>
    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Do
                    Dim messageType As Byte
                    Dim message As Byte() = ReadMessage(stream, messageType)
                    If message Is Nothing Then Exit Do
                    Select Case messageType
                        Case &H12 ' PRELOGIN
                            SendMessage(stream, PreloginResponse())
                        Case &H10 ' LOGIN7
                            SendMessage(stream, LoginResponse(message))
                        Case &H3 ' RPC
                            SendMessage(stream, Database.Execute(New RpcRequest(message)))
                        Case &H6 ' attention
                            SendMessage(stream, Done(&HFD, &H20, 0, 0))
                        Case Else ' SQL batch and anything else: done, nothing returned
                            SendMessage(stream, Done(&HFD, 0, 0, 0))
                    End Select
                Loop
            End Using
        Catch ex As IOException
        Catch ex As Exception
            Console.WriteLine("connection failed: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the packets of one message up to the one marked end of message.
    ''' </summary>
    Private Function ReadMessage(ByVal stream As Stream, ByRef messageType As Byte) As Byte()
        Dim message As New MemoryStream()
        Do
            Dim header As Byte() = ReadExactly(stream, 8)
            If header Is Nothing Then Return Nothing
            messageType = header(0)
            Dim length As Integer = header(2) * 256 + header(3)
            Dim body As Byte() = ReadExactly(stream, length - 8)
            If body Is Nothing Then Return Nothing
            message.Write(body, 0, body.Length)
            If (header(1) And 1) = 1 Then Return message.ToArray()
        Loop
    End Function

    Private Function ReadExactly(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim buffer(count - 1) As Byte
        Dim read As Integer = 0
        While read < count
            Dim n As Integer = stream.Read(buffer, read, count - read)
            If n = 0 Then Return Nothing
            read += n
        End While
        Return buffer
    End Function

    ''' <summary>
    ''' Sends a tabular result (type 4) in packets of the negotiated size.
    ''' </summary>
    Private Sub SendMessage(ByVal stream As Stream, ByVal payload As Byte())
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(PacketSize - 8, payload.Length - offset)
            Dim last As Boolean = offset + size >= payload.Length
            Dim packet(size + 7) As Byte
            packet(0) = 4
            packet(1) = If(last, CByte(1), CByte(0))
            packet(2) = CByte((size + 8) >> 8)
            packet(3) = CByte((size + 8) And &HFF)
            packet(5) = 52
            packet(6) = packetId
            Array.Copy(payload, offset, packet, 8, size)
            stream.Write(packet, 0, packet.Length)
            offset += size
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
        stream.Flush()
    End Sub

    ''' <summary>
    ''' VERSION, ENCRYPTION (2: not supported, so nothing is encrypted), INSTOPT and MARS.
    ''' </summary>
    Private Function PreloginResponse() As Byte()
        Dim header As Byte() = {0, 0, 21, 0, 6, 1, 0, 27, 0, 1, 2, 0, 28, 0, 1, 4, 0, 29, 0, 1, &HFF}
        Dim data As Byte() = {16, 0, 0, 0, 0, 0, 2, 0, 0}
        Return header.Concat(data).ToArray()
    End Function

    ''' <summary>
    ''' Accepts any user: ENVCHANGE for the database, the collation and the packet size, LOGINACK
    ''' for TDS 7.4, DONE.
    ''' </summary>
    Private Function LoginResponse(ByVal login As Byte()) As Byte()
        Dim databaseOffset As Integer = BitConverter.ToUInt16(login, 68)
        Dim databaseLength As Integer = BitConverter.ToUInt16(login, 70)
        Dim database As String = Encoding.Unicode.GetString(login, databaseOffset, databaseLength * 2)
        If database = "" Then database = "master"
        Dim w As New TokenWriter()
        Dim env As New TokenWriter()
        env.Write(CByte(1)) : env.WriteBVarchar(database) : env.WriteBVarchar("master")
        w.WriteToken(&HE3, env)
        env = New TokenWriter()
        env.Write(CByte(7)) : env.Write(CByte(5)) : env.Write(TokenWriter.Collation) : env.Write(CByte(0))
        w.WriteToken(&HE3, env)
        env = New TokenWriter()
        env.Write(CByte(4)) : env.WriteBVarchar(PacketSize.ToString()) : env.WriteBVarchar(PacketSize.ToString())
        w.WriteToken(&HE3, env)
        Dim ack As New TokenWriter()
        ack.Write(CByte(1)) : ack.Write(New Byte() {&H74, 0, 0, 4})
        ack.WriteBVarchar("SQL Server stand-in") : ack.Write(New Byte() {16, 0, 0, 0})
        w.WriteToken(&HAD, ack)
        w.Write(Done(&HFD, 0, 0, 0))
        Return w.ToArray()
    End Function

    ''' <summary>
    ''' A DONE, DONEPROC or DONEINPROC token.
    ''' </summary>
    Public Function Done(ByVal token As Byte, ByVal status As Integer, ByVal command As Integer, ByVal rowCount As Long) As Byte()
        Dim w As New TokenWriter()
        w.Write(token) : w.Write(CUShort(status)) : w.Write(CUShort(command)) : w.Write(rowCount)
        Return w.ToArray()
    End Function
End Module
