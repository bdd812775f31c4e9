' Stand-in for the Windows directory client's DirectorySearcher, as ADUtil uses it: a global class
' that ADUtil's "New DirectorySearcher(...)" binds to, handing the search on to Mono's
' System.DirectoryServices over LDAP.
Imports System.Collections.Specialized

Public Class DirectorySearcher
    Implements IDisposable

    Private ReadOnly inner As System.DirectoryServices.DirectorySearcher

    Public Sub New(searchRoot As DirectoryEntry)
        inner = New System.DirectoryServices.DirectorySearcher(searchRoot.Inner)
    End Sub

    Public ReadOnly Property PropertiesToLoad As StringCollection
        Get
            Return inner.PropertiesToLoad
        End Get
    End Property

    Public Property Filter As String
        Get
            Return inner.Filter
        End Get
        Set(value As String)
            inner.Filter = value
        End Set
    End Property

    Public Function FindOne() As System.DirectoryServices.SearchResult
        Return inner.FindOne()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        inner.Dispose()
    End Sub
End Class
