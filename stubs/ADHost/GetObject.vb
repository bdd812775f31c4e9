' Stand-in for GetObject on LDAP paths, which fails on Mono (no monikers): a global Public Module
' function that ADUtil's GetObject calls bind to. "LDAP://RootDSE" gives the directory's root entry;
' any other LDAP path gives that entry's object (ADsUser), whose changes SetInfo writes.
Imports System.Runtime.InteropServices

Public Module ADsGetObject
    Public Function GetObject(pathName As String) As Object
        If String.Equals(pathName, "LDAP://RootDSE", StringComparison.OrdinalIgnoreCase) Then Return New RootDSE()
        Return New ADsUser(New DirectoryEntry(LdapPath.WithServer(pathName)))
    End Function
End Module

Public Class RootDSE
    Public Function [Get](name As String) As Object
        If name <> "configurationNamingContext" Then
            Throw New COMException("The directory property cannot be found in the cache.", &H8000500D)
        End If
        Return LdapPath.ConfigurationNamingContext()
    End Function
End Class
