' Common data-access contract: insert, update and delete report success as Boolean, while both
' selects return tables.
Imports System
Imports System.data
Imports Microsoft.VisualBasic

Namespace edokadb
Public Interface ICommonDBAccess
    Function Insert() As Boolean

    Function Update() As Boolean

    Function Delete() As Boolean

    Function SelectOne() As DataTable

    Function SelectAll() As DataTable

End Interface
End Namespace
