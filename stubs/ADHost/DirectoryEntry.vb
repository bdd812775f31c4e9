' Stand-in for the Windows directory client's DirectoryEntry, as ADUtil uses it. ADUtil's
' "New DirectoryEntry(...)" binds to this global class (it wins over Imports System.DirectoryServices).
' The LDAP work is handed on to Mono's System.DirectoryServices, adding what that client lacks here:
' the objectClass of a new child, COMException &H80071392 for an entry that already exists, and
' NativeObject, the entry's user object.
Imports System.Runtime.InteropServices

Public Class DirectoryEntry
    Implements IDisposable

    Friend ReadOnly Inner As System.DirectoryServices.DirectoryEntry

    Public Sub New()
        Me.New(New System.DirectoryServices.DirectoryEntry())
    End Sub

    Public Sub New(path As String)
        Me.New(New System.DirectoryServices.DirectoryEntry(path))
    End Sub

    Private Sub New(inner As System.DirectoryServices.DirectoryEntry)
        Me.Inner = inner
    End Sub

    Public ReadOnly Property Children As ChildEntries
        Get
            Return New ChildEntries(Me)
        End Get
    End Property

    Public ReadOnly Property Properties As System.DirectoryServices.PropertyCollection
        Get
            Return Inner.Properties
        End Get
    End Property

    Public Sub CommitChanges()
        Try
            Inner.CommitChanges()
        Catch ex As Exception When ex.GetType().Name = "LdapException" AndAlso CObj(ex).ResultCode = 68
            ' LDAP's entryAlreadyExists, as the system client reports it.
            Throw New COMException("The object already exists.", &H80071392)
        End Try
    End Sub

    ''' <summary>The entry's user object, as the system client hands it out.</summary>
    Public ReadOnly Property NativeObject As Object
        Get
            Return New ADsUser(Me)
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Inner.Dispose()
    End Sub

    Public Class ChildEntries
        Private ReadOnly parent As DirectoryEntry

        Friend Sub New(parent As DirectoryEntry)
            Me.parent = parent
        End Sub

        ''' <summary>A new child entry of the given class, written by its CommitChanges.</summary>
        Public Function Add(name As String, schemaClassName As String) As DirectoryEntry
            Dim child As New DirectoryEntry(parent.Inner.Children.Add(name, schemaClassName))
            child.Properties("objectClass").Add(schemaClassName)
            Return child
        End Function
    End Class
End Class
