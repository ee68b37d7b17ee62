' Shared program-wide state kept in a module: the command-line arguments, one connection provider
' and one connection string per database, error and warning counters starting at zero, a
' parameters object, and the current document identifiers and key.
Option Strict Off
Option Explicit On
Imports System.IO
Imports System.Reflection
Module Globals
    'Globale Variablen
    Public Applikationsdaten As DataTable
    Public AppldataRow As Integer
    ''' <summary>
    ''' Element 0 of this array is the program's own path, so real arguments start at index 1.
    ''' </summary>
    Public args As String() = System.Environment.GetCommandLineArgs()
    Public conn_edoka As New edokadb.clsConnectionProvider
    Public conn_journale As New edokadb.clsConnectionProvider
    Public conn_ams As New edokadb.clsConnectionProvider
    Public conn_uvm As New edokadb.clsConnectionProvider
    Public conn_zv As New edokadb.clsConnectionProvider
    Public conn_bl As New edokadb.clsConnectionProvider
    Public sConnectionString_edoka As String
    Public sConnectionString_journale As String
    Public sConnectionString_ams As String
    Public sConnectionString_ZV As String
    Public sConnectionstring_UVM As String
    Public sConnectionstring_BL As String
    Public xFehler As Integer = 0
    Public Warning As Integer = 0
    Public Params As New ClsParameters()
    Public DokumentID As String
    Public ColdDokumentID As String
    Public KeyNr As Long
    Public oread As StreamReader
End Module
