Imports System.Configuration
Imports System.IO
Imports Xunit

''' <summary>Against the running directory stand-in; every test uses IDs of its own.</summary>
Public Class DirectoryTests
    Private Const Store As String = "CN=Mailbox Store (localhost:3890),CN=First Storage Group,CN=InformationStore,CN=localhost:3890,CN=Servers,CN=First Administrative Group,CN=Administrative Groups,CN=Example,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=example,DC=com"
    Private Const VirtualServer As String = "CN=IM Virtual Server,CN=localhost:3890,CN=Servers,CN=First Administrative Group,CN=Administrative Groups,CN=Example,CN=Microsoft Exchange,CN=Services,CN=Configuration,DC=example,DC=com"

    ''' <summary>Every attribute a created user must carry.</summary>
    Private Shared Sub AssertCreated(id As String, firstName As String, lastName As String)
        ' Read keeps only the first value of each attribute and matches attribute names ignoring
        ' case, so objectClass below is its first value.
        Dim user As Dictionary(Of String, Object) = Read(id)
        Assert.NotNull(user)
        Assert.Equal("user", CStr(user("objectClass")), ignoreCase:=True)
        Assert.Equal(id, CStr(user("userPrincipalName")))
        Assert.Equal("512", CStr(user("userAccountControl")))
        Assert.Equal("0", CStr(user("pwdLastSet")))
        Assert.Equal(firstName, CStr(user("givenName")))
        ' Callers pass "" when the input last name was empty or only a space, and then sn must be
        ' absent rather than stored empty.
        If lastName = "" Then Assert.False(user.ContainsKey("sn")) Else Assert.Equal(lastName, CStr(user("sn")))
        ' The {SSHA} hash must match the InitialPassword appSetting of the test program's config,
        ' and the next line requires that it not also match the empty password.
        Assert.True(PasswordIs(user("userPassword"), ConfigurationManager.AppSettings("InitialPassword")))
        Assert.False(PasswordIs(user("userPassword"), ""))
        Assert.Equal(id & "@example.com", CStr(user("mail")))
        Assert.Equal(Store, CStr(user("homeMDB")), ignoreCase:=True)
        Assert.Equal("TRUE", CStr(user("mDBUseDefaults")))
        Assert.Equal(id & "@example.com", CStr(user("msExchIMAddress")))
        Assert.Equal(VirtualServer, CStr(user("msExchIMVirtualServer")), ignoreCase:=True)
    End Sub

    <Fact>
    Public Sub AddQueuesANewIdAndRefusesOneQueuedOrAlreadyInTheDirectory()
        ' Parentheses are LDAP filter syntax, so the refusal of this seeded id below shows that
        ' the directory check still finds an id containing them.
        Dim freshId As String = NewId("new"), taken As String = NewId("in(dir)")
        Seed(taken)
        ' The upper-cased repeat of freshId is refused as a duplicate of the queued one, so the
        ' queue check ignores case. A refused id is cleared while the typed first name stays, as
        ' the later state lines show.
        Dim run As New ADUtilRun(Nothing, "",
            "set txtUserId " & freshId, "set txtFirstName Ann", "set txtLastName Lee", "click btnAdd", "state",
            "set txtUserId " & freshId.ToUpper(), "set txtFirstName Ann", "click btnAdd", "state",
            "set txtUserId " & taken, "click btnAdd", "state")
        Assert.Equal({
            "state: focus=txtUserId list=" & freshId & " id= first= last=",
            "msgbox: Duplicate User Id. Enter another one",
            "state: focus=txtUserId list=" & freshId & " id= first=Ann last=",
            "msgbox: Duplicate User Id. Enter another one",
            "state: focus=txtUserId list=" & freshId & " id= first=Ann last="}, run.Output)
        ' Add only queues; without Submit nothing is written.
        Assert.Null(Read(freshId))
    End Sub

    <Fact>
    Public Sub AddUsersCreatesEachQueuedUser()
        Dim first As String = NewId("a"), second As String = NewId("b")
        ' Each queue item is {id, first name, last name}; the second's last name is a single
        ' space, which must give no sn.
        Dim queue As New ArrayList From {New String() {first, "Ann", "Lee"}, New String() {second, "Bo", " "}}

        Assert.True(New Global.ADUtil.CommonFunctions().AddUsers(queue))

        AssertCreated(first, "Ann", "Lee")
        AssertCreated(second, "Bo", "")
    End Sub

    <Fact>
    Public Sub SubmitCreatesEveryQueuedUserAndClearsTheForm()
        Dim first As String = NewId("s"), second As String = NewId("t")
        Dim run As New ADUtilRun(Nothing, "",
            "set txtUserId " & first, "set txtFirstName Ann", "set txtLastName Lee", "click btnAdd",
            "set txtUserId " & second, "set txtFirstName Bo", "click btnAdd",
            "click btnSubmit", "state")
        Assert.Equal({"msgbox: User details inserted successfully.", "state: focus=txtUserId list= id= first= last="}, run.Output)
        AssertCreated(first, "Ann", "Lee")
        AssertCreated(second, "Bo", "")
    End Sub

    <Fact>
    Public Sub SubmitKeepsTheQueueAndPointsToTheLogWhenAUserIsNotCreated()
        ' taken is seeded as CN=taken under another account name, so Add finds no clash and queues
        ' it. Creating CN=taken at Submit then fails with "already exists" and is logged.
        Dim taken As String = NewId("cn"), fresh As String = NewId("u")
        Seed(taken, NewId("other"))
        Dim workDir As String = ADUtilRun.NewWorkDir()
        Dim run As New ADUtilRun(workDir, "",
            "set txtUserId " & taken, "set txtFirstName Ann", "click btnAdd",
            "set txtUserId " & fresh, "set txtFirstName Bo", "click btnAdd",
            "click btnSubmit", "state")
        ' The message box text holds a line break, so it reads back as two output lines. A failed
        ' Submit keeps both queued ids and clears the fields, and the other user is still created.
        Assert.Equal({"msgbox: User details inserted into Active Directory.", "Errors occured. Please see the log file at " & workDir & "\Log.txt",
                      "state: focus=txtUserId list=" & taken & "," & fresh & " id= first= last="}, run.Output)
        Assert.Equal("""" & taken & " already exists.""", run.Log.Trim())
        AssertCreated(fresh, "Bo", "")
    End Sub

    <Fact>
    Public Sub BatchCreatesEveryUserOfAFileInAnotherFolder()
        Dim first As String = NewId("x"), second As String = NewId("y")
        Dim workDir As String = ADUtilRun.NewWorkDir()
        ' A folder name with a space, passed quoted with a forward slash and relative to the
        ' working directory.
        Directory.CreateDirectory(Path.Combine(workDir, "in dir"))
        File.WriteAllText(Path.Combine(workDir, "in dir", "users.xml"),
            "<Users><UserDetails UserId=""" & first & """ FirstName=""Ann"" LastName=""Lee"" />" &
            "<UserDetails UserId=""" & second & """ FirstName=""Bo"" LastName="""" /></Users>")

        Dim run As New ADUtilRun(workDir, "/batch ""in dir/users.xml""")

        Assert.Equal({"msgbox: User details inserted successfully into Active Directory."}, run.Output)
        AssertCreated(first, "Ann", "Lee")
        AssertCreated(second, "Bo", "")
    End Sub

    <Fact>
    Public Sub BatchLogsAnIdAlreadyInTheDirectoryAndCreatesTheOthers()
        Dim taken As String = NewId("dup"), fresh As String = NewId("z")
        Seed(taken)
        Dim workDir As String = ADUtilRun.NewWorkDir()
        File.WriteAllText(Path.Combine(workDir, "users.xml"),
            "<Users><UserDetails UserId=""" & taken & """ FirstName=""Ann"" LastName="""" />" &
            "<UserDetails UserId=""" & fresh & """ FirstName=""Bo"" LastName=""Lee"" /></Users>")

        Dim run As New ADUtilRun(workDir, "/batch users.xml")

        Assert.Equal({"msgbox: User details inserted into Active Directory.", "Errors occured. Please see the log file at " & workDir & "\Log.txt"}, run.Output)
        Assert.Equal("""" & taken & " already exists.""", run.Log.Trim())
        AssertCreated(fresh, "Bo", "Lee")
        ' The existing entry is left as it was; no mail was added to it.
        Assert.False(Read(taken).ContainsKey("mail"))
    End Sub
End Class
