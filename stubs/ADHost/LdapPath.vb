' Paths of the directory stand-in: an ADsPath that names no server goes to ADSystemInfo's DC.
Friend Module LdapPath
    Private Const Prefix As String = "LDAP://"

    ''' <summary>The path itself when it names its server, else the same entry on ADSystemInfo's DC.</summary>
    Function WithServer(path As String) As String
        Return Prefix & ServerOf(path) & "/" & DistinguishedName(path)
    End Function

    ''' <summary>The distinguished name that an LDAP path points at.</summary>
    Function DistinguishedName(path As String) As String
        Dim rest As String = path.Substring(Prefix.Length)
        Dim slash As Integer = rest.IndexOf("/"c)
        If slash >= 0 AndAlso Not rest.Substring(0, slash).Contains("=") Then Return rest.Substring(slash + 1)
        Return rest
    End Function

    Private Function ServerOf(path As String) As String
        Dim rest As String = path.Substring(Prefix.Length)
        If rest = DistinguishedName(path) Then Return New ADSystemInfo().GetAnyDCName()
        Return rest.Substring(0, rest.IndexOf("/"c))
    End Function

    ''' <summary>The configuration container of ADSystemInfo's domain.</summary>
    Function ConfigurationNamingContext() As String
        Return "CN=Configuration,DC=" & String.Join(",DC=", New ADSystemInfo().DomainDNSName.Split("."c))
    End Function

    ''' <summary>The value escaped for an LDAP filter.</summary>
    Function Escaped(value As String) As String
        Return value.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29")
    End Function
End Module
