' Creates Active Directory users in the domain's CN=Users container from a list of string arrays,
' then gives each newly created account an initial password, a mail address, an Exchange mailbox
' and IM access. The domain DNS name and a domain controller host come from the ADSystemInfo COM
' object, and the LDAP paths are built from them. AddUsers keeps one StringBuilder path and
' splices each user's CN into it, so that CreateMailBox, the password step and EnableIM all bind
' the new user by that path before the CN is removed again. The mailbox store path comes from two
' ADO searches of the configuration naming context.
Imports System.Text
Imports System.DirectoryServices
Imports System.Runtime.InteropServices
Public Class CommonFunctions

    ''' <summary>
    ''' Compared with the COMException error code on commit, to report an account that already
    ''' exists.
    ''' </summary>
    Private Const DUPLICATEIDERRORCODE As Integer = -2147019886
    Private Const SAMACCOUNTNAMEATTR As String = "samAccountName"
    Private Const USERPRINCIPALNAMEATTR As String = "userPrincipalName"
    Private Const FIRSTNAMEATTR As String = "givenName"
    Private Const LASTNAMEATTR As String = "sn"
    Private Const USERACCOUNTCONTROLATTR As String = "userAccountControl"
    Private Const PASSWORDSETATTR As String = "pwdLastSet"
    Private Const MAILATTR = "mail"
    Private Const ACTIVEUSER = "512"

    Public Sub New()

    End Sub

    Public Function GetDomainInfo() As String
        Try
            Dim sysInfo As Object = CreateObject("ADSystemInfo")
            Return sysInfo.DomainDNSName
        Catch
            Throw
        End Try

    End Function

    ''' <summary>
    ''' Returns only the first label of the domain controller's DNS name, so "dc1.contoso.com" gives
    ''' "dc1".
    ''' </summary>
    Public Function GetServerName() As String
        Try
            Dim sysinfo As Object = CreateObject("ADSystemInfo")
            Dim dcName As Object = sysinfo.GetAnyDCName()
            Dim strArr() As String = dcName.Split(".")
            Return strArr(0)
        Catch
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Each element is a String array: index 0 is used for the CN, samAccountName,
    ''' userPrincipalName and mail prefix, 1 is the given name, and 2 is the surname, which is
    ''' skipped when blank. A failed commit sets the result to False, but the remaining users are
    ''' still processed.
    ''' </summary>
    Public Function AddUsers(ByRef userCollection As ArrayList) As Boolean
        Dim retStatus As Boolean = True
        Dim rootNode As DirectoryEntry 'This will be the root node for CN=Users container
        Dim childNode As DirectoryEntry 'This will hold the child node i.e user
        Dim domainName As String 'contoso.com (for e.g)
        Dim dnArr() As String
        Dim splitdc As String
        Dim errorOccured As Boolean
        Dim server As String
        Dim rootNodeFullName As StringBuilder
        Dim cnFormat As String
        Dim userArr() As String
        Dim inputFormat As String
        Try
            server = GetServerName()
            domainName = GetDomainInfo()
            errorOccured = False ' <-- Only Going to be used in case of exception

            inputFormat = "LDAP://{0}/CN=Users,"
            rootNodeFullName = New StringBuilder(100)
            rootNodeFullName = rootNodeFullName.AppendFormat(inputFormat, server)

            dnArr = domainName.Split("."c)
            For Each splitdc In dnArr
                rootNodeFullName.Append("DC=")
                rootNodeFullName.Append(splitdc)
                rootNodeFullName.Append(",")
            Next
            'Remove the appended , at the end
            rootNodeFullName.Remove(rootNodeFullName.Length - 1, 1)
            'Bind to the CN=Users, DC=Com container
            rootNode = New DirectoryEntry(rootNodeFullName.ToString())
            childNode = New DirectoryEntry()

            For Each userArr In userCollection
                cnFormat = "CN={0}"
                cnFormat = String.Format(cnFormat, userArr(0))
                'Create the user
                childNode = rootNode.Children.Add(cnFormat, "User")

                'Set the account names and enable the account
                childNode.Properties(SAMACCOUNTNAMEATTR).Add(userArr(0))
                childNode.Properties(USERPRINCIPALNAMEATTR).Add(userArr(0))
                childNode.Properties(USERACCOUNTCONTROLATTR).Add(ACTIVEUSER)
                ' Written as -1 at creation and changed to 0 once the password has been set
                ' further down.
                childNode.Properties(PASSWORDSETATTR).Add("-1")


                'Firstname and Lastname properties has to be added to the user
                childNode.Properties(FIRSTNAMEATTR).Add(userArr(1))
                If userArr(2).Trim() <> "" Then
                    childNode.Properties(LASTNAMEATTR).Add(userArr(2))
                End If

                'Add the user
                Try
                    childNode.CommitChanges()
                Catch ex As COMException
                    ' Only duplicate accounts are logged. Any other commit error still marks the
                    ' user as failed, but without a message.
                    If ex.ErrorCode = DUPLICATEIDERRORCODE Then
                        ' Needs file number 1 to be opened by the caller beforehand.
                        WriteLine(1, userArr(0) + " already exists.")
                    End If
                    errorOccured = True
                    retStatus = False
                End Try
                childNode.Dispose()

                'This is for subsequent user add
                inputFormat = String.Format("CN={0},", userArr(0))
                'Insert the cn after the server part
                rootNodeFullName.Insert(8 + server.Length, inputFormat)

                'If userAdd is successful go for the rest
                If errorOccured = False Then
                    'Mailbox enable user
                    CreateMailBox(rootNodeFullName.ToString())

                    'Add the password of the InitialPassword setting, to be changed at the first logon
                    rootNode.Dispose()
                    rootNode = Nothing
                    ' Rebinding to the user's own path makes the password, pwdLastSet and mail
                    ' changes apply to the new account instead of to the container.
                    rootNode = New DirectoryEntry(rootNodeFullName.ToString())
                    Dim obj As Object
                    ' NativeObject exposes the underlying ADSI object so that SetPassword can be
                    ' called late-bound.
                    obj = rootNode.NativeObject
                    obj.SetPassword(System.Configuration.ConfigurationManager.AppSettings("InitialPassword"))
                    rootNode.Properties(PASSWORDSETATTR).Value = "0"

                    'Add the email address now
                    rootNode.Properties(MAILATTR).Add(userArr(0) + "@" + domainName)
                    'Now commit the changes
                    rootNode.CommitChanges()

                    'Enable IM 
                    EnableIM(rootNodeFullName.ToString())

                End If

                'Now remove the cn from the rootNode path
                rootNodeFullName.Remove(8 + server.Length, inputFormat.Length)

                'Reset the error flag
                errorOccured = False
                rootNode.Dispose()
                rootNode = Nothing
                ' Rebinds to the container path, which no longer contains the CN, so the next
                ' Children.Add creates its user in CN=Users again.
                rootNode = New DirectoryEntry(rootNodeFullName.ToString())

            Next
            rootNode.Dispose()
        Catch excep As COMException

            ' COMExceptions thrown outside the per-user commit, such as from binding, the mailbox
            ' or IM steps, end the whole batch here.
            Throw
        End Try
        Return retStatus
    End Function

    ''' <summary>
    ''' Runs after the mail attribute has been committed. It takes the alias and IM domain from the
    ''' user's email, then enables the user on the first virtual server of the IM server named by
    ''' the domain controller host, and SetInfo writes the change.
    ''' </summary>
    Public Sub EnableIM(ByVal ldapPath As String)
        Dim imDomain As Object

        Dim adIMAdmin As Object = CreateObject("MSExchangeIM.IMUserAdmin")
        Dim imServers As Object = CreateObject("MSExchangeIM.IMServers")
        Dim userObject As Object = GetObject(ldapPath)
        Dim emailAlias As Object
        emailAlias = adIMAdmin.UserEmailAlias(userObject)
        imDomain = adIMAdmin.IMDomain(adIMAdmin.UserEmailDomain(userObject))
        adIMAdmin.EnableUser(userObject, emailAlias, imDomain, imServers(GetServerName()).VirtualServers(1))
        userObject.SetInfo()
    End Sub

    ''' <summary>
    ''' Binds the user by its full LDAP path and creates the mailbox in the store found by
    ''' GetLDAPForMailBox before committing.
    ''' </summary>
    Public Sub CreateMailBox(ByVal LDAPUserPath As String)
        Dim userEntry As DirectoryEntry = New DirectoryEntry(LDAPUserPath)
        Dim usrObj As Object = userEntry.NativeObject
        Dim ldapPath As String
        GetLDAPForMailBox(ldapPath)
        usrObj.CreateMailbox(ldapPath)
        usrObj.EnableStoreDefaults = True
        userEntry.CommitChanges()
        userEntry.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the ADSI OLE DB provider to search the configuration naming context. If several
    ''' Exchange organization containers are returned, the loop keeps the cn of the last one.
    ''' </summary>
    Private Sub GetLDAPForMailBox(ByRef ldapPath As String)
        Dim conn As Object = CreateObject("ADODB.Connection")
        Dim cmd As Object = CreateObject("ADODB.Command")
        Dim record As Object = CreateObject("ADODB.Recordset")
        Dim rootDSE As Object = GetObject("LDAP://RootDSE")
        Dim baseDN As Object = rootDSE.Get("configurationNamingContext")
        Dim queryStr As String
        Dim cn As String
        Dim exchangeServerName As String
        conn.Provider = "ADsDSOObject"
        conn.Open("ADs Provider")
        ' The command text follows the provider's "base;filter;attributes;scope" form.
        queryStr = "<LDAP://" & baseDN & ">;(objectCategory=msExchOrganizationContainer);name,cn,distinguishedName;subtree"
        cmd.ActiveConnection = conn
        cmd.CommandText = queryStr
        record = cmd.Execute
        While Not record.EOF
            cn = record.Fields("cn").Value
            record.MoveNext()
        End While
        GetExchangeServerName(exchangeServerName)
        ldapPath = "LDAP://CN=Mailbox Store ({0}),CN=First Storage Group,CN=InformationStore,CN={0},CN=Servers,CN=First Administrative Group,CN=Administrative Groups,CN={1},CN=Microsoft Exchange,CN=Services,CN=Configuration,"
        Dim sb As New StringBuilder(100)
        sb = sb.AppendFormat(ldapPath, exchangeServerName, cn)
        Dim ldapDCPart As String() = GetDomainInfo().Split("."c)
        Dim dc As String
        For Each dc In ldapDCPart
            sb.Append("DC=")
            sb.Append(dc)
            sb.Append(",")
        Next
        sb.Remove(sb.Length - 1, 1)
        ldapPath = sb.ToString()
        record.Close()
        conn.Close()
        record = Nothing
        cmd = Nothing
        conn = Nothing
        rootDSE = Nothing
    End Sub

    ''' <summary>
    ''' Uses the same query pattern on Exchange server objects. When there are several servers, only
    ''' the name of the last record returned is passed back through the ByRef argument.
    ''' </summary>
    Private Sub GetExchangeServerName(ByRef exchangeServerName As String)
        Dim conn As Object = CreateObject("ADODB.Connection")
        Dim cmd As Object = CreateObject("ADODB.Command")
        Dim record As Object = CreateObject("ADODB.Recordset")
        Dim rootDSE As Object = GetObject("LDAP://RootDSE")
        Dim baseDN As Object = rootDSE.Get("configurationNamingContext")
        Dim queryStr As String
        conn.Provider = "ADsDSOObject"
        conn.Open("ADs Provider")
        queryStr = "<LDAP://" & baseDN & ">;(objectCategory=msExchExchangeServer);name,serialNumber;subtree"
        cmd.ActiveConnection = conn
        cmd.CommandText = queryStr
        record = cmd.Execute
        While Not record.EOF
            exchangeServerName = record.Fields("name").Value
            record.MoveNext()
        End While
        record.Close()
        conn.Close()
    End Sub

End Class
