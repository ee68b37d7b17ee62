Imports System.IO

''' <summary>
''' Run settings. Loadparameters fills only ApplicationID, Filepfad, MailAdresseOK and
''' MailAdresseNOK; every other property stays Nothing unless it is assigned elsewhere.
''' </summary>
Public Class ClsParameters
    ''' <summary>
    ''' Backs ApplicationID, which Loadparameters fills from the first line of parameters.cfg.
    ''' </summary>
    Private m_applicationid As String
    Private m_pathCold As String
    Private m_paramfilebin As String
    ''' <summary>
    ''' Backs Filepfad, despite the field name. Loadparameters fills it from the second line of the
    ''' config, so it holds one text value.
    ''' </summary>
    Private m_files As String
    Private m_paramfiletxt As String
    Private m_filedtostart As String
    Private m_FileColdReturn As String
    Private m_FileNeu As String
    Private m_FileUpdate As String
    Private m_FileReturnCode As String
    Private m_FileGeneration As String
    ''' <summary>
    ''' The generation count is kept as a String, and nothing in this class converts it. A consumer
    ''' that needs a number must parse it and also handle Nothing, since Loadparameters never sets
    ''' it.
    ''' </summary>
    Private m_AnzahlGenerationen As String
    Private m_Bankname As String
    Private m_Printerdriver As String
    Private m_printtype As String
    Private m_PathTif As String
    Private m_AMSDriveLetter As String
    Private m_amsServer As String
    Private m_amsroot As String
    Private m_Schema As String
    ''' <summary>
    ''' The OK and NOK addresses come from the third and fourth config lines. They are two separate
    ''' values, and neither falls back to the other.
    ''' </summary>
    Private m_MailadresseOK As String
    Private m_MailadresseNOK As String
    Private m_pathtemp As String
    Private m_cmddatei As String
    Private m_copystat As String

    ''' <summary>
    ''' Like every property here, this is a plain get/set with no validation. A later Loadparameters
    ''' call overwrites whatever value a caller assigned.
    ''' </summary>
    Public Property ApplicationID() As String
        Get
            Return m_applicationid
        End Get
        Set(ByVal value As String)
            m_applicationid = value
        End Set
    End Property

    Public Property PathColdDateien() As String
        Get
            Return m_pathCold
        End Get
        Set(ByVal Value As String)
            m_pathCold = Value
        End Set

    End Property
    Public Property ParameterFileBin() As String
        Get
            Return m_paramfilebin
        End Get
        Set(ByVal Value As String)
            m_paramfilebin = Value
        End Set

    End Property

    ''' <summary>
    ''' The public name Filepfad maps to m_files. Search for both names when tracing where the value
    ''' is used.
    ''' </summary>
    Public Property Filepfad() As String
        Get
            Return m_files
        End Get
        Set(ByVal Value As String)
            m_files = Value
        End Set

    End Property
    Public Property ParameterFileTxt() As String
        Get
            Return m_paramfiletxt
        End Get
        Set(ByVal Value As String)
            m_paramfiletxt = Value
        End Set

    End Property

    Public Property FileDtoStart() As String
        Get
            Return m_filedtostart
        End Get
        Set(ByVal Value As String)
            m_filedtostart = Value
        End Set

    End Property
    Public Property FileColdReturn() As String
        Get
            Return m_FileColdReturn
        End Get
        Set(ByVal Value As String)
            m_FileColdReturn = Value
        End Set

    End Property
    Public Property FileNeu() As String
        Get
            Return m_FileNeu
        End Get
        Set(ByVal Value As String)
            m_FileNeu = Value
        End Set

    End Property
    Public Property FileUpdate() As String
        Get
            Return m_FileUpdate
        End Get
        Set(ByVal Value As String)
            m_FileUpdate = Value
        End Set

    End Property

    Public Property FileReturnCode() As String
        Get
            Return m_FileReturnCode
        End Get
        Set(ByVal Value As String)
            m_FileReturnCode = Value
        End Set

    End Property
    Public Property FileGeneration() As String
        Get
            Return m_FileGeneration
        End Get
        Set(ByVal Value As String)
            m_FileGeneration = Value
        End Set

    End Property
    ''' <summary>
    ''' A caller may assign any text here, including non-numeric text. No range or format check
    ''' exists.
    ''' </summary>
    Public Property AnzahlGenerationen() As String
        Get
            Return m_AnzahlGenerationen
        End Get
        Set(ByVal Value As String)
            m_AnzahlGenerationen = Value
        End Set

    End Property
    Public Property Bankname() As String
        Get
            Return m_Bankname
        End Get
        Set(ByVal Value As String)
            m_Bankname = Value
        End Set

    End Property

    Public Property PrinterDriver() As String
        Get
            Return m_Printerdriver
        End Get
        Set(ByVal Value As String)
            m_Printerdriver = Value
        End Set

    End Property


    Public Property Printtype() As String
        Get
            Return m_printtype
        End Get
        Set(ByVal value As String)
            m_printtype = value
        End Set
    End Property

    Public Property PathTif() As String
        Get
            Return m_PathTif
        End Get
        Set(ByVal value As String)
            m_PathTif = value
        End Set
    End Property
    Public Property AMSDriveLetter() As String
        Get
            Return m_AMSDriveLetter
        End Get
        Set(ByVal value As String)
            m_AMSDriveLetter = value
        End Set
    End Property
    Public Property AMSServer() As String
        Get
            Return m_amsServer
        End Get
        Set(ByVal value As String)
            m_amsServer = value
        End Set
    End Property
    Public Property AMSRoot() As String
        Get
            Return m_amsroot
        End Get
        Set(ByVal value As String)
            m_amsroot = value
        End Set
    End Property

    Public Property Schema() As String
        Get
            Return m_Schema
        End Get
        Set(ByVal Value As String)
            m_Schema = Value
        End Set

    End Property
    ''' <summary>
    ''' Loadparameters sets this only after ApplicationID and Filepfad have already been assigned
    ''' successfully.
    ''' </summary>
    Public Property MailAdresseOK() As String
        Get
            Return m_MailadresseOK
        End Get
        Set(ByVal Value As String)
            m_MailadresseOK = Value
        End Set

    End Property
    Public Property MailAdresseNOK() As String
        Get
            Return m_MailadresseNOK
        End Get
        Set(ByVal Value As String)
            m_MailadresseNOK = Value
        End Set

    End Property

    Public Property PathTemp() As String
        Get
            Return m_pathtemp
        End Get
        Set(ByVal Value As String)
            m_pathtemp = Value
        End Set

    End Property
    Public Property CMDDatei() As String
        Get
            Return m_cmddatei
        End Get
        Set(ByVal Value As String)
            m_cmddatei = Value
        End Set

    End Property
    Public Property CMDCopyStat() As String
        Get
            Return m_copystat
        End Get
        Set(ByVal Value As String)
            m_copystat = Value
        End Set

    End Property



    ''' <summary>
    ''' Returns "" on success or the exception message on failure, and never throws. Callers must
    ''' test the returned string. Args(1) is joined directly to "parameters.cfg", so it must end
    ''' with a path separator, e.g. "D:\run\" gives "D:\run\parameters.cfg".
    ''' </summary>
    Public Function Loadparameters() As String


        ' Every failure, whether the file cannot be opened or a line cannot be parsed, ends in the
        ' Catch branch. This is why the function reports errors only through its return value.
        Try

            ' File.OpenText throws if the folder or file is missing. That exception becomes the
            ' returned message, and no property is changed.
            oread = File.OpenText(Args(1) & "parameters.cfg")
            ' Lines are matched by position, not by key. The text before "=" is ignored, so
            ' swapping two lines in the file silently swaps the values. Lines after the fourth are
            ' never read.
            ApplicationID = ParamValue(oread.ReadLine())
            Filepfad = ParamValue(oread.ReadLine())
            MailAdresseOK = ParamValue(oread.ReadLine())
            ' Assignments happen one at a time, so a failure leaves a partial load. For example,
            ' if the third line lacks "=", ApplicationID and Filepfad are updated but both mail
            ' addresses keep their previous values.
            MailAdresseNOK = ParamValue(oread.ReadLine())

            ' The empty string is the only success signal. Callers compare against "" rather than
            ' checking for Nothing.
            Return ""
        Catch ex As Exception
            ' Only the message text is passed back. The exception type and stack trace are not
            ' returned, so callers cannot tell a missing file from a malformed line except by
            ' reading the text.
            Return ex.Message
        Finally
            ' Runs on both the success and failure paths, so the reader is closed even when a
            ' parse error interrupts the reads. The Nothing check skips Close when no reader is
            ' referenced.
            If oread IsNot Nothing Then oread.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns the text between the first and second "=". For example, "ApplicationID=12" gives
    ''' "12" and "a=b=c" gives "b". A line without "=", or a missing line, leaves no second element,
    ''' and the resulting index error is returned by Loadparameters as its message.
    ''' </summary>
    Private Function ParamValue(ByVal sinput As String) As String
        Dim sArray() As String
        ' Split does not trim anything. "ApplicationID = 12" yields " 12" with a leading space,
        ' and a trailing space or tab on the line is also kept in the value.
        sArray = Split(sinput, "=")
        ' Only index 1 is returned, so everything after a second "=" is dropped. For example, a
        ' value such as "x=y" written as "Key=x=y" comes back as "x".
        Return sArray(1)

    End Function

End Class
