Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Namespace edokadb
''' <summary>
''' Base of the data classes. A new object owns a connection of its own; setting
''' cpMainConnectionProvider makes it use the provider's shared connection instead.
''' </summary>
Public MustInherit Class clsDBInteractionBase
    Implements ICommonDBAccess

    ''' <summary>
    ''' Connection of every command in the derived classes: a private one from New, replaced by the
    ''' provider's when cpMainConnectionProvider is set.
    ''' </summary>
    Protected m_scoMainConnection As SqlConnection
    ''' <summary>
    ''' True while the object owns its connection; derived methods then open and close it around
    ''' each call, and when False they attach to the provider's pending transaction instead.
    ''' </summary>
    Protected m_bMainConnectionIsCreatedLocal As Boolean
    Protected m_cpMainConnectionProvider As clsConnectionProvider
    Protected m_iErrorCode As SqlInt32

    Public Sub New()
        m_scoMainConnection = New SqlConnection
        m_bMainConnectionIsCreatedLocal = True
        ' The error code starts at AllOk and is overwritten by each derived call.
        m_iErrorCode = New SqlInt32(LLBLError.AllOk)
    End Sub

    ''' <summary>
    ''' A derived class overrides only the operations its table has; any other call throws, as
    ''' Insert does on clsApplikation.
    ''' </summary>
    Public Overridable Function Insert() As Boolean Implements ICommonDBAccess.Insert
        Throw New NotImplementedException()
    End Function

    Public Overridable Function Update() As Boolean Implements ICommonDBAccess.Update
        Throw New NotImplementedException()
    End Function

    Public Overridable Function Delete() As Boolean Implements ICommonDBAccess.Delete
        Throw New NotImplementedException()
    End Function

    Public Overridable Function SelectOne() As DataTable Implements ICommonDBAccess.SelectOne
        Throw New NotImplementedException()
    End Function

    Public Overridable Function SelectAll() As DataTable Implements ICommonDBAccess.SelectAll
        Throw New NotImplementedException()
    End Function

    ''' <summary>
    ''' Column values of a selected row as the field types; DBNull gives Null.
    ''' </summary>
    Protected Shared Function AsSqlString(ByVal value As Object) As SqlString
        If value Is DBNull.Value Then Return SqlString.Null
        Return New SqlString(value.ToString())
    End Function

    Protected Shared Function AsSqlDateTime(ByVal value As Object) As SqlDateTime
        If value Is DBNull.Value Then Return SqlDateTime.Null
        Return New SqlDateTime(CDate(value))
    End Function

    Protected Shared Function AsSqlDouble(ByVal value As Object) As SqlDouble
        If value Is DBNull.Value Then Return SqlDouble.Null
        Return New SqlDouble(CDbl(value))
    End Function

    Public WriteOnly Property cpMainConnectionProvider() As clsConnectionProvider
        Set(ByVal Value As clsConnectionProvider)
            m_cpMainConnectionProvider = Value
            ' The provider's connection object itself is taken over, so its opening, closing and
            ' transaction hold for this object's commands; passing Nothing throws here, since
            ' scoDBConnection is read at once.
            m_scoMainConnection = Value.scoDBConnection
            m_bMainConnectionIsCreatedLocal = False
        End Set
    End Property
End Class
End Namespace
