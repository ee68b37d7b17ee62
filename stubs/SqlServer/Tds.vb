' Part of the SQL Server stand-in: reading RPC requests and writing TDS tokens and values.
Imports System.IO
Imports System.Text

''' <summary>
''' The SQL type of a parameter or column: the TDS type byte and its maximum length.
''' </summary>
Public Class SqlType
    Public TypeByte As Byte
    Public MaxLength As Integer

    Public Sub New(ByVal typeByte As Byte, ByVal maxLength As Integer)
        Me.TypeByte = typeByte
        Me.MaxLength = maxLength
    End Sub

    ''' <summary>
    ''' varchar, as the columns that no parameter typed are sent.
    ''' </summary>
    Public Shared ReadOnly VarChar As New SqlType(&HA7, 8000)
    Public Shared ReadOnly Int As New SqlType(&H26, 4)
End Class

Public Class Parameter
    Public Name As String
    Public IsOutput As Boolean
    Public Type As SqlType
    Public Value As Object
End Class

''' <summary>
''' An RPC request: ALL_HEADERS, the procedure name, option flags, then the parameters.
''' </summary>
Public Class RpcRequest
    Public ProcedureName As String
    Public Parameters As New List(Of Parameter)

    Public Sub New(ByVal message As Byte())
        Dim r As New BinaryReader(New MemoryStream(message))
        r.BaseStream.Position = r.ReadInt32()
        Dim nameLength As Integer = r.ReadUInt16()
        If nameLength = &HFFFF Then
            ' A call by procedure id becomes a name of "#" and the id, which matches no procedure
            ' in Database.Execute, so it gets the not-found error, whereas SQL Server runs the
            ' built-in procedure with that id.
            ProcedureName = "#" & r.ReadUInt16()
        Else
            ProcedureName = Encoding.Unicode.GetString(r.ReadBytes(nameLength * 2))
        End If
        r.ReadUInt16()
        ' A byte of 0x80 or more ends the parameters, so of an RPC request that batches several
        ' calls only the first is run, whereas SQL Server runs each of them.
        While r.BaseStream.Position < message.Length AndAlso message(CInt(r.BaseStream.Position)) < &H80
            Dim p As New Parameter()
            p.Name = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            p.IsOutput = (r.ReadByte() And 1) = 1
            Dim typeByte As Byte = r.ReadByte()
            Select Case typeByte
                Case &HA7, &HE7, &HA5, &HAD
                    p.Type = New SqlType(typeByte, r.ReadUInt16())
                    If typeByte = &HA7 OrElse typeByte = &HE7 Then r.ReadBytes(5)
                    p.Value = ReadVariableValue(r, p.Type)
                Case Else
                    p.Type = New SqlType(typeByte, r.ReadByte())
                    Dim bytes As Byte() = r.ReadBytes(r.ReadByte())
                    If bytes.Length > 0 Then p.Value = DecodeFixed(typeByte, bytes)
            End Select
            ' nvarchar parameters are turned into varchar, so output parameters come back as
            ' varchar, while SQL Server returns them with their declared type.
            If p.Type.TypeByte = &HE7 Then p.Type = SqlType.VarChar
            Parameters.Add(p)
        End While
    End Sub

    Private Shared Function ReadVariableValue(ByVal r As BinaryReader, ByVal type As SqlType) As Object
        Dim bytes As Byte()
        If type.MaxLength = &HFFFF Then
            If r.ReadUInt64() = &HFFFFFFFFFFFFFFFFUL Then Return Nothing
            Dim chunks As New MemoryStream()
            Do
                Dim chunkLength As Integer = r.ReadInt32()
                If chunkLength = 0 Then Exit Do
                chunks.Write(r.ReadBytes(chunkLength), 0, chunkLength)
            Loop
            bytes = chunks.ToArray()
        Else
            Dim length As Integer = r.ReadUInt16()
            If length = &HFFFF Then Return Nothing
            bytes = r.ReadBytes(length)
        End If
        Select Case type.TypeByte
            Case &HA7 : Return Encoding.Latin1.GetString(bytes)
            Case &HE7 : Return Encoding.Unicode.GetString(bytes)
            Case Else : Return bytes
        End Select
    End Function

    Private Shared Function DecodeFixed(ByVal typeByte As Byte, ByVal b As Byte()) As Object
        Select Case typeByte
            Case &H68 : Return b(0) <> 0
            Case &H6D : Return If(b.Length = 4, CDbl(BitConverter.ToSingle(b, 0)), BitConverter.ToDouble(b, 0))
            Case &H6F
                If b.Length = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(Math.Round(BitConverter.ToInt32(b, 4) * 10 / 3.0))
            Case Else
                Select Case b.Length
                    Case 1 : Return CInt(b(0))
                    Case 2 : Return CInt(BitConverter.ToInt16(b, 0))
                    Case 4 : Return BitConverter.ToInt32(b, 0)
                    Case Else : Return BitConverter.ToInt64(b, 0)
                End Select
        End Select
    End Function
End Class

''' <summary>
''' Little-endian writer for TDS tokens.
''' </summary>
Public Class TokenWriter
    Inherits BinaryWriter

    ''' <summary>
    ''' LCID 0x0409 with sort id 52: SQL_Latin1_General_CP1_CI_AS, code page 1252.
    ''' </summary>
    Public Shared ReadOnly Collation As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Public Sub New()
        MyBase.New(New MemoryStream())
    End Sub

    Public Function ToArray() As Byte()
        Flush()
        Return CType(BaseStream, MemoryStream).ToArray()
    End Function

    Public Sub WriteBVarchar(ByVal s As String)
        Write(CByte(s.Length))
        Write(Encoding.Unicode.GetBytes(s))
    End Sub

    Public Sub WriteUsVarchar(ByVal s As String)
        Write(CUShort(s.Length))
        Write(Encoding.Unicode.GetBytes(s))
    End Sub

    ''' <summary>
    ''' A token with a two-byte length before its body.
    ''' </summary>
    Public Sub WriteToken(ByVal token As Byte, ByVal body As TokenWriter)
        Dim bytes As Byte() = body.ToArray()
        Write(token)
        Write(CUShort(bytes.Length))
        Write(bytes)
    End Sub

    Public Sub WriteTypeInfo(ByVal type As SqlType)
        Write(type.TypeByte)
        If type.TypeByte = &HA7 Then
            Write(CUShort(type.MaxLength))
            ' Every varchar goes out with this one collation, whereas SQL Server sends each
            ' column's own.
            Write(Collation)
        Else
            Write(CByte(type.MaxLength))
        End If
    End Sub

    ''' <summary>
    ''' Writes a value in the form of its type; one that does not convert goes as NULL.
    ''' </summary>
    Public Sub WriteValue(ByVal type As SqlType, ByVal value As Object)
        Dim bytes As Byte() = Nothing
        ' A value that does not convert is sent as NULL here, where SQL Server raises a conversion
        ' error instead.
        Try
            If value IsNot Nothing Then bytes = Encode(type, value)
        Catch ex As Exception When TypeOf ex Is FormatException OrElse TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
        End Try
        If type.TypeByte = &HA7 Then
            Write(If(bytes Is Nothing, &HFFFFUS, CUShort(bytes.Length)))
        Else
            Write(If(bytes Is Nothing, CByte(0), CByte(bytes.Length)))
        End If
        If bytes IsNot Nothing Then Write(bytes)
    End Sub

    Private Shared Function Encode(ByVal type As SqlType, ByVal value As Object) As Byte()
        Dim culture As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
        Select Case type.TypeByte
            Case &HA7
                If TypeOf value Is Date Then Return Encoding.Latin1.GetBytes(CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff"))
                Return Encoding.Latin1.GetBytes(Convert.ToString(value, culture))
            Case &H68 : Return New Byte() {If(Convert.ToBoolean(value, culture), CByte(1), CByte(0))}
            Case &H6D : Return BitConverter.GetBytes(Convert.ToDouble(value, culture))
            Case &H6F
                Dim d As Date = Convert.ToDateTime(value, culture)
                Dim days As Integer = (d.Date - New Date(1900, 1, 1)).Days
                Dim ticks As Integer = CInt(Math.Round(d.TimeOfDay.TotalMilliseconds * 0.3))
                If ticks >= 25920000 Then days += 1 : ticks = 0
                Return BitConverter.GetBytes(days).Concat(BitConverter.GetBytes(ticks)).ToArray()
            Case Else
                If type.MaxLength = 8 Then Return BitConverter.GetBytes(Convert.ToInt64(value, culture))
                Return BitConverter.GetBytes(Convert.ToInt32(value, culture))
        End Select
    End Function
End Class
