' Stand-in for the user object that the Windows directory client hands out as a user entry's
' NativeObject, and GetObject as an LDAP entry's object. SetPassword writes the password to the
' directory at once, as a salted SHA-1 hash in userPassword (a form slapd checks at bind).
' CreateMailbox and EnableStoreDefaults record the mailbox store and its defaults on the entry
' (homeMDB, mDBUseDefaults), and Put records any attribute: the entry's CommitChanges, or SetInfo,
' writes them.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography
Imports System.Text

Public Class ADsUser
    Private ReadOnly entry As DirectoryEntry

    Friend Sub New(entry As DirectoryEntry)
        Me.entry = entry
    End Sub

    Public Sub SetPassword(password As String)
        Dim salt(3) As Byte
        RandomNumberGenerator.Create().GetBytes(salt)
        Dim salted As Byte() = Encoding.UTF8.GetBytes(password).Concat(salt).ToArray()
        Dim hash As Byte() = SHA1.Create().ComputeHash(salted).Concat(salt).ToArray()
        Using user As New System.DirectoryServices.DirectoryEntry(entry.Inner.Path)
            user.Properties("userPassword").Value = "{SSHA}" & Convert.ToBase64String(hash)
            user.CommitChanges()
        End Using
    End Sub

    ''' <summary>Makes the store at storePath, which must exist, the user's mailbox home.</summary>
    Public Sub CreateMailbox(storePath As String)
        Using store As New System.DirectoryServices.DirectoryEntry(LdapPath.WithServer(storePath))
            Try
                Dim found As SearchResult = New System.DirectoryServices.DirectorySearcher(store, "(objectClass=*)", {"cn"}, SearchScope.Base).FindOne()
            Catch ex As Exception
                Throw New COMException("There is no such object on the server: " & storePath, &H80072030)
            End Try
        End Using
        entry.Properties("homeMDB").Value = LdapPath.DistinguishedName(storePath)
    End Sub

    Public Property EnableStoreDefaults As Boolean
        Get
            Return CStr([Get]("mDBUseDefaults")) = "TRUE"
        End Get
        Set(value As Boolean)
            entry.Properties("mDBUseDefaults").Value = If(value, "TRUE", "FALSE")
        End Set
    End Property

    Public Function [Get](name As String) As Object
        Dim values As PropertyValueCollection = entry.Properties(name)
        If values.Count = 0 Then Throw New COMException("The directory property cannot be found in the cache.", &H8000500D)
        Return values.Value
    End Function

    Public Sub Put(name As String, value As Object)
        entry.Properties(name).Value = value
    End Sub

    Public Sub SetInfo()
        entry.CommitChanges()
    End Sub
End Class
