' Stand-ins for the instant-messaging administration classes that ADUtil makes with
' CreateObject("MSExchangeIM.IMUserAdmin") and ("MSExchangeIM.IMServers"), working on the directory:
' EnableUser puts the user's IM address and home virtual server on its user object (SetInfo writes
' them); an IM server is the msExchExchangeServer entry of that name in the configuration container
' and its virtual servers the msExchIMVirtualServer entries below it. Every mail domain is its own
' IM domain.
Imports System.DirectoryServices
Imports System.Runtime.InteropServices

Namespace MSExchangeIM
    <ProgId("MSExchangeIM.IMUserAdmin")>
    Public Class IMUserAdmin
        Public Function UserEmailAlias(user As ADsUser) As String
            Return Mail(user).Split("@"c)(0)
        End Function

        Public Function UserEmailDomain(user As ADsUser) As String
            Return Mail(user).Split("@"c)(1)
        End Function

        Public Function IMDomain(emailDomain As String) As String
            Return emailDomain
        End Function

        Public Function EnableUser(user As ADsUser, emailAlias As String, imDomain As String, virtualServer As IMVirtualServer) As Boolean
            user.Put("msExchIMAddress", emailAlias & "@" & imDomain)
            user.Put("msExchIMVirtualServer", virtualServer.DistinguishedName)
            Return True
        End Function

        Private Function Mail(user As ADsUser) As String
            Return CStr(user.Get("mail"))
        End Function
    End Class

    <ProgId("MSExchangeIM.IMServers")>
    Public Class IMServers
        Default Public ReadOnly Property Item(serverName As String) As IMServer
            Get
                Dim found As SearchResult = FindFirst(LdapPath.ConfigurationNamingContext(),
                    "(&(objectCategory=msExchExchangeServer)(name=" & LdapPath.Escaped(serverName) & "))", 1)
                Return New IMServer With {.DistinguishedName = LdapPath.DistinguishedName(found.Path)}
            End Get
        End Property

        ''' <summary>The index-th (from 1) entry below dn that the filter matches.</summary>
        Friend Shared Function FindFirst(dn As String, filter As String, index As Integer) As SearchResult
            Using root As New System.DirectoryServices.DirectoryEntry(LdapPath.WithServer("LDAP://" & dn))
                Dim results As SearchResultCollection = New System.DirectoryServices.DirectorySearcher(root, filter, {"name"}).FindAll()
                If index < 1 OrElse index > results.Count Then
                    Throw New COMException("There is no such object on the server.", &H80072030)
                End If
                Return results(index - 1)
            End Using
        End Function
    End Class

    Public Class IMServer
        Public Property DistinguishedName As String

        Public Function VirtualServers(index As Integer) As IMVirtualServer
            Dim found As SearchResult = IMServers.FindFirst(DistinguishedName, "(objectCategory=msExchIMVirtualServer)", index)
            Return New IMVirtualServer With {.DistinguishedName = LdapPath.DistinguishedName(found.Path)}
        End Function
    End Class

    Public Class IMVirtualServer
        Public Property DistinguishedName As String
    End Class
End Namespace
