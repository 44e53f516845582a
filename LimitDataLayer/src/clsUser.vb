' Only holds a connection string in a settable property; it has no other behaviour.
Imports System.Data.SqlClient
Imports ClassLibrary

Public Class clsUser
    Private _ConnectionString As String

    Public Property ConnectionString() As String
        Get
            Return _ConnectionString
        End Get
        Set(ByVal Value As String)
            _ConnectionString = Value
        End Set
    End Property

End Class
