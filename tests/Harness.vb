Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports EDKB01.edokadb

''' <summary>
''' One run of the built program as a user starts it: a temporary folder with the settings in cfg/,
''' the delivered files in files/, and the SQL Server stand-in on a free port of 127.0.0.1 loaded
''' with the shipped data (and any seed tables a test writes first).
''' </summary>
Public Class ProgramRun
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "edkb01-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly Files As String = Path.Combine(Root, "files") & Path.DirectorySeparatorChar
    Public ReadOnly Data As String = Path.Combine(Root, "data")
    Private ReadOnly m_config As String = Path.Combine(Root, "cfg") & Path.DirectorySeparatorChar
    Private ReadOnly m_port As Integer
    Private m_server As Process

    Public Sub New()
        Directory.CreateDirectory(Files)
        Directory.CreateDirectory(m_config)
        Directory.CreateDirectory(Data)
        For Each csv As String In Directory.GetFiles(Path.Combine(AppContext.BaseDirectory, "data"), "*.csv")
            File.Copy(csv, Path.Combine(Data, Path.GetFileName(csv)))
        Next
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        m_port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        For Each name As String In {"edokaconn", "edokazvconn", "edokauvmconn", "edokablconn", "journaleconn"}
            File.WriteAllText(m_config & name & ".cfg", ConnectionString & vbCrLf)
        Next
        File.WriteAllText(m_config & "parameters.cfg", "ApplicationID=4" & vbCrLf & "Filepfad=" & Files & vbCrLf & "MailAdresseOK=ok@example.org" & vbCrLf & "MailAdresseNOK=nok@example.org" & vbCrLf)
    End Sub

    Public ReadOnly Property ConnectionString As String
        Get
            Return "Data Source=tcp:127.0.0.1," & m_port & ";Initial Catalog=edoka;User ID=edkb01;Password=edkb01"
        End Get
    End Property

    ''' <summary>
    ''' Runs EDKB01 with the config folder and the given arguments and returns its output; the
    ''' stand-in starts with the first run.
    ''' </summary>
    Public Function Start(ByVal ParamArray args As String()) As String
        If m_server Is Nothing Then
            m_server = Launch("SqlServer.dll", m_port.ToString(), Data)
            For attempt As Integer = 1 To 100
                Try
                    Using client As New TcpClient("127.0.0.1", m_port)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Threading.Thread.Sleep(100)
                End Try
            Next
        End If
        Return StartBare({m_config}.Concat(args).ToArray())
    End Function

    ''' <summary>
    ''' Runs EDKB01 with exactly the given arguments, no settings folder added.
    ''' </summary>
    Public Shared Function StartBare(ByVal ParamArray args As String()) As String
        Using program As Process = Launch("EDKB01.dll", args)
            Dim output As String = program.StandardOutput.ReadToEnd()
            program.WaitForExit()
            Return output
        End Using
    End Function

    Private Shared Function Launch(ByVal dll As String, ByVal ParamArray args As String()) As Process
        Dim info As New ProcessStartInfo("dotnet")
        info.ArgumentList.Add(Path.Combine(AppContext.BaseDirectory, dll))
        For Each arg As String In args
            info.ArgumentList.Add(arg)
        Next
        info.RedirectStandardOutput = True
        info.UseShellExecute = False
        Return Process.Start(info)
    End Function

    ''' <summary>
    ''' Writes a delivered file: lines ending in CR LF, single-byte characters.
    ''' </summary>
    Public Sub WriteFile(ByVal name As String, ByVal ParamArray lines As String())
        File.WriteAllText(Path.Combine(Files, name), String.Concat(lines.Select(Function(l) l & vbCrLf)), Text.Encoding.Latin1)
    End Sub

    ''' <summary>
    ''' An index line: each field written {"value"}.
    ''' </summary>
    Public Shared Function IndexLine(ByVal ParamArray fields As String()) As String
        Return String.Concat(fields.Select(Function(f) "{""" & f & """}"))
    End Function

    ''' <summary>
    ''' Reads a table back through one of the program's data classes.
    ''' </summary>
    Public Function SelectAll(ByVal data As clsDBInteractionBase) As DataTable
        Return Connected(data).SelectAll()
    End Function

    Public Function Connected(Of T As clsDBInteractionBase)(ByVal data As T) As T
        Dim provider As New clsConnectionProvider()
        provider.sConnectionString = ConnectionString
        data.cpMainConnectionProvider = provider
        Return data
    End Function

    ''' <summary>
    ''' The row's values of the given columns as text.
    ''' </summary>
    Public Shared Function Fields(ByVal row As DataRow, ByVal ParamArray columns As String()) As String()
        Return columns.Select(Function(c) row(c).ToString()).ToArray()
    End Function

    Public Function Renamed(ByVal suffix As String) As Boolean
        Return Directory.GetFiles(Files, "*" & suffix).Any(Function(f) Text.RegularExpressions.Regex.IsMatch(Path.GetFileName(f), "^\d{14}" & suffix & "$"))
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If m_server IsNot Nothing Then
            m_server.Kill()
            m_server.WaitForExit()
            m_server.Dispose()
        End If
        Directory.Delete(Root, True)
    End Sub
End Class
