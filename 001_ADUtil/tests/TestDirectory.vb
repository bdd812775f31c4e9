Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Seeds and reads users of the running directory stand-in (LDAP on localhost:3890, as ADUtil's
''' default settings name it), through Mono's System.DirectoryServices.
''' </summary>
Public Module TestDirectory
    Private Const UsersPath As String = "LDAP://localhost:3890/CN=Users,DC=example,DC=com"

    ''' <summary>An ID no earlier test used.</summary>
    Public Function NewId(prefix As String) As String
        Return prefix & Guid.NewGuid().ToString("N").Substring(0, 8)
    End Function

    ''' <summary>A user named id, whose account name is accountName when given, else id.</summary>
    Public Sub Seed(id As String, Optional accountName As String = Nothing)
        Using users As New System.DirectoryServices.DirectoryEntry(UsersPath)
            Dim user As System.DirectoryServices.DirectoryEntry = users.Children.Add("CN=" & id, "user")
            user.Properties("objectClass").Add("user")
            user.Properties("sAMAccountName").Add(If(accountName, id))
            user.CommitChanges()
        End Using
    End Sub

    ''' <summary>The user's attributes (first value of each), or Nothing when there is no such user.</summary>
    Public Function Read(id As String) As Dictionary(Of String, Object)
        Using users As New System.DirectoryServices.DirectoryEntry(UsersPath)
            Dim found = New System.DirectoryServices.DirectorySearcher(users, "(sAMAccountName=" & id & ")").FindOne()
            If found Is Nothing Then Return Nothing
            Dim attributes As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)
            For Each name As String In found.Properties.PropertyNames
                attributes(name) = found.Properties(name)(0)
            Next
            Return attributes
        End Using
    End Function

    ''' <summary>Whether a stored {SSHA} userPassword value is the hash of password.</summary>
    Public Function PasswordIs(stored As Object, password As String) As Boolean
        Dim text As String = If(TypeOf stored Is Byte(), Encoding.UTF8.GetString(CType(stored, Byte())), CStr(stored))
        Dim hash As Byte() = Convert.FromBase64String(text.Substring("{SSHA}".Length))
        Dim salt As Byte() = hash.Skip(20).ToArray()
        Dim expected As Byte() = SHA1.Create().ComputeHash(Encoding.UTF8.GetBytes(password).Concat(salt).ToArray())
        Return text.StartsWith("{SSHA}") AndAlso expected.SequenceEqual(hash.Take(20))
    End Function
End Module
