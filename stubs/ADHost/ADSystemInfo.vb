' Stand-in for the Windows ADSystemInfo COM object, made by CreateObject("ADSystemInfo"). It
' answers from this machine's settings: the appSettings keys DomainDNSName and DCName of the
' running program's .config, defaulting to the directory stand-in of stubs/directory.
Imports System.Configuration
Imports System.Runtime.InteropServices

<ProgId("ADSystemInfo")>
Public Class ADSystemInfo
    Public Const DefaultDomain As String = "example.com"
    Public Const DefaultDCName As String = "localhost:3890"

    Public ReadOnly Property DomainDNSName As String
        Get
            Return If(ConfigurationManager.AppSettings("DomainDNSName"), DefaultDomain)
        End Get
    End Property

    Public Function GetAnyDCName() As String
        Return If(ConfigurationManager.AppSettings("DCName"), DefaultDCName)
    End Function
End Class
