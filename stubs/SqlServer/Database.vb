' Part of the SQL Server stand-in: the tables in memory and the stored procedures, found by name.
' dbo.[pr_<table>_<Insert|Update|Delete|SelectOne|SelectAll>] works on <table>; a column is named
' after its parameter without "@" and one type prefix (blob, da, s, i, b, f).
Imports System.IO

Public Class Column
    Public Name As String
    Public Type As SqlType
End Class

Public Class Table
    Public Columns As New List(Of Column)
    Public Rows As New List(Of Dictionary(Of String, Object))
    Public NextNumber As Integer

    Public Function FindColumn(ByVal name As String) As Column
        Return Columns.Find(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' A column keeps the type of the parameter that first wrote it.
    ''' </summary>
    Public Sub EnsureColumn(ByVal name As String, ByVal type As SqlType)
        Dim c As Column = FindColumn(name)
        If c Is Nothing Then
            ' Here a column gets its type from the first CSV value or parameter that writes it,
            ' whereas a SQL Server table has its column types fixed when it is created.
            Columns.Add(New Column With {.Name = name, .Type = type})
        ElseIf c.Type Is Nothing Then
            c.Type = type
        End If
    End Sub

    ''' <summary>
    ''' Writes a parameter's value into the row, under the column named after the parameter.
    ''' </summary>
    Public Sub SetValue(ByVal row As Dictionary(Of String, Object), ByVal p As Parameter)
        EnsureColumn(ColumnName(p.Name), p.Type)
        row(ColumnName(p.Name)) = p.Value
    End Sub
End Class

Public Module Database
    ''' <summary>
    ''' Tables live only in this process's memory and are lost when it ends, unlike SQL Server,
    ''' which keeps them in its database files.
    ''' </summary>
    Private ReadOnly Tables As New Dictionary(Of String, Table)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Operations As String() = {"Insert", "Update", "Delete", "SelectOne", "SelectAll"}
    Private ReadOnly TypePrefixes As String() = {"blob", "da", "s", "i", "b", "f"}

    ''' <summary>
    ''' The columns that Update finds its row by; any other table uses its first input parameter.
    ''' </summary>
    Private ReadOnly Keys As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase) From {
        {"Applikation", {"applikationnr"}},
        {"_host_dokument", {"partnernr_inhaber", "dokumenttypnr"}}}

    ''' <summary>
    ''' Loads each .csv file of the folder as a table: first line the column names, ";" between
    ''' values, a whole number stored as int, an empty value as NULL, anything else as varchar.
    ''' </summary>
    Public Sub LoadFolder(ByVal folder As String)
        For Each file As String In Directory.GetFiles(folder, "*.csv")
            Dim lines As String() = IO.File.ReadAllLines(file)
            Dim t As Table = GetTable(Path.GetFileNameWithoutExtension(file))
            Dim names As String() = lines(0).Split(";"c)
            For Each name As String In names
                t.EnsureColumn(name, Nothing)
            Next
            For Each line As String In lines.Skip(1).Where(Function(l) l.Trim() <> "")
                Dim values As String() = line.Split(";"c)
                Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
                For i As Integer = 0 To names.Length - 1
                    Dim text As String = If(i < values.Length, values(i), "")
                    Dim number As Integer
                    If text = "" Then
                        row(names(i)) = Nothing
                    ElseIf Integer.TryParse(text, number) Then
                        row(names(i)) = number
                        t.EnsureColumn(names(i), SqlType.Int)
                    Else
                        row(names(i)) = text
                        t.EnsureColumn(names(i), SqlType.VarChar)
                    End If
                Next
                t.Rows.Add(row)
            Next
        Next
    End Sub

    Private Function GetTable(ByVal name As String) As Table
        If Not Tables.ContainsKey(name) Then Tables(name) = New Table()
        Return Tables(name)
    End Function

    Public Function ColumnName(ByVal parameterName As String) As String
        Dim name As String = parameterName.TrimStart("@"c)
        For Each prefix As String In TypePrefixes
            If name.Length > prefix.Length AndAlso name.StartsWith(prefix, StringComparison.Ordinal) Then Return name.Substring(prefix.Length)
        Next
        Return name
    End Function

    ''' <summary>
    ''' Runs one RPC request and returns its tokens: a result set, the output parameters as
    ''' RETURNVALUE, RETURNSTATUS and DONEPROC; an unknown procedure gives an ERROR token.
    ''' </summary>
    Public Function Execute(ByVal request As RpcRequest) As Byte()
        Dim name As String = request.ProcedureName.Replace("[", "").Replace("]", "")
        If name.StartsWith("dbo.", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(4)
        Dim generated As Boolean = name.StartsWith("pr_", StringComparison.OrdinalIgnoreCase)
        If generated OrElse name.StartsWith("sp_", StringComparison.OrdinalIgnoreCase) Then name = name.Substring(3)
        Dim inputs As List(Of Parameter) = request.Parameters.FindAll(Function(p) Not p.IsOutput)
        Dim w As New TokenWriter()
        Dim affected As Integer = 0
        ' One lock serializes every procedure call across all connections, while SQL Server runs
        ' requests of different connections at the same time and locks only what they touch.
        SyncLock Tables
            Dim separator As Integer = name.LastIndexOf("_"c)
            Dim operation As String = If(separator > 0, name.Substring(separator + 1), "")
            If name.Equals("edex_bl_check_vipartner", StringComparison.OrdinalIgnoreCase) Then
                Dim partner As Dictionary(Of String, Object) = GetTable("edex_bl_vipartner").Rows.Find(Function(r) ValuesEqual(Value(r, "nrpar00"), inputs(0).Value))
                SetOutput(request, "@OK", If(partner Is Nothing, 1, 0))
                SetOutput(request, "@MANR", If(partner Is Nothing, 0, Value(partner, "manr")))
            ElseIf name.Equals("edex_bl_hdmail", StringComparison.OrdinalIgnoreCase) Then
                affected = Insert(GetTable("edex_bl_hdmail"), request, inputs)
            ElseIf generated AndAlso Array.Exists(Operations, Function(o) o.Equals(operation, StringComparison.OrdinalIgnoreCase)) Then
                Dim tableName As String = name.Substring(0, separator)
                Dim t As Table = GetTable(tableName)
                Select Case operation.ToLowerInvariant()
                    Case "insert"
                        affected = Insert(t, request, inputs)
                    Case "selectone"
                        affected = WriteResultSet(w, t, t.Rows.FindAll(Function(r) Matches(r, inputs)))
                    Case "selectall"
                        affected = WriteResultSet(w, t, t.Rows)
                    Case "delete"
                        affected = t.Rows.RemoveAll(Function(r) Matches(r, inputs))
                    Case "update"
                        Dim keyNames As String() = If(Keys.ContainsKey(tableName), Keys(tableName), {ColumnName(inputs(0).Name)})
                        Dim keyInputs As List(Of Parameter) = inputs.FindAll(Function(p) keyNames.Contains(ColumnName(p.Name), StringComparer.OrdinalIgnoreCase))
                        For Each row As Dictionary(Of String, Object) In t.Rows.FindAll(Function(r) Matches(r, keyInputs))
                            For Each p As Parameter In inputs.Except(keyInputs)
                                t.SetValue(row, p)
                            Next
                            affected += 1
                        Next
                End Select
            Else
                Console.WriteLine(request.ProcedureName & ": could not find stored procedure")
                Dim e As New TokenWriter()
                e.Write(2812) : e.Write(CByte(62)) : e.Write(CByte(16))
                e.WriteUsVarchar("Could not find stored procedure '" & request.ProcedureName & "'.")
                e.WriteBVarchar("SqlServerStandIn") : e.WriteBVarchar("") : e.Write(1)
                w.WriteToken(&HAA, e)
                w.Write(Program.Done(&HFE, 2, 0, 0))
                Return w.ToArray()
            End If
        End SyncLock
        SetOutput(request, "@iErrorCode", 0)
        Console.WriteLine(request.ProcedureName & " " & String.Join(", ", request.Parameters.Select(Function(p) p.Name & "=" & If(p.Value Is Nothing, "NULL", p.Value.ToString()))) & " -> " & affected & " rows")
        Dim ordinal As Integer = 0
        For Each p As Parameter In request.Parameters
            If p.IsOutput Then
                w.Write(CByte(&HAC)) : w.Write(CUShort(ordinal)) : w.WriteBVarchar(p.Name) : w.Write(CByte(1))
                w.Write(0) : w.Write(CUShort(1)) : w.WriteTypeInfo(p.Type) : w.WriteValue(p.Type, p.Value)
            End If
            ordinal += 1
        Next
        w.Write(CByte(&H79)) : w.Write(0)
        w.Write(Program.Done(&HFE, 0, 0, 0))
        Return w.ToArray()
    End Function

    ''' <summary>
    ''' A new row from the input parameters; every other output parameter but @iErrorCode gets the
    ''' table's next running number, which is stored in the row too.
    ''' </summary>
    Private Function Insert(ByVal t As Table, ByVal request As RpcRequest, ByVal inputs As List(Of Parameter)) As Integer
        Dim row As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
        For Each p As Parameter In inputs
            t.SetValue(row, p)
        Next
        For Each p As Parameter In request.Parameters.FindAll(Function(o) o.IsOutput AndAlso Not o.Name.Equals("@iErrorCode", StringComparison.OrdinalIgnoreCase))
            t.NextNumber += 1
            p.Value = t.NextNumber
            t.SetValue(row, p)
        Next
        t.Rows.Add(row)
        Return 1
    End Function

    Private Function WriteResultSet(ByVal w As TokenWriter, ByVal t As Table, ByVal rows As List(Of Dictionary(Of String, Object))) As Integer
        If t.Columns.Count = 0 Then Return 0
        w.Write(CByte(&H81)) : w.Write(CUShort(t.Columns.Count))
        For Each c As Column In t.Columns
            w.Write(0) : w.Write(CUShort(1)) : w.WriteTypeInfo(If(c.Type, SqlType.VarChar)) : w.WriteBVarchar(c.Name)
        Next
        For Each row As Dictionary(Of String, Object) In rows
            w.Write(CByte(&HD1))
            For Each c As Column In t.Columns
                w.WriteValue(If(c.Type, SqlType.VarChar), Value(row, c.Name))
            Next
        Next
        w.Write(Program.Done(&HFF, &H11, &HC1, rows.Count))
        Return rows.Count
    End Function

    Private Function Value(ByVal row As Dictionary(Of String, Object), ByVal column As String) As Object
        Dim v As Object = Nothing
        row.TryGetValue(column, v)
        Return v
    End Function

    Private Sub SetOutput(ByVal request As RpcRequest, ByVal name As String, ByVal v As Object)
        Dim p As Parameter = request.Parameters.Find(Function(o) o.IsOutput AndAlso o.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
        If p IsNot Nothing Then p.Value = v
    End Sub

    ''' <summary>
    ''' True when the row's columns equal every given parameter; NULL equals nothing.
    ''' </summary>
    Private Function Matches(ByVal row As Dictionary(Of String, Object), ByVal parameters As List(Of Parameter)) As Boolean
        Return parameters.All(Function(p) ValuesEqual(Value(row, ColumnName(p.Name)), p.Value))
    End Function

    Private Function ValuesEqual(ByVal a As Object, ByVal b As Object) As Boolean
        If a Is Nothing OrElse b Is Nothing Then Return False
        If TypeOf a Is String OrElse TypeOf b Is String Then
            Return String.Equals(Convert.ToString(a).TrimEnd(), Convert.ToString(b).TrimEnd(), StringComparison.OrdinalIgnoreCase)
        End If
        Return a.Equals(b) OrElse (IsNumeric(a) AndAlso IsNumeric(b) AndAlso CDbl(a) = CDbl(b))
    End Function
End Module
