Imports System.Text
Imports System.Text.RegularExpressions
Imports System.DirectoryServices
Imports System.IO
Imports System.Xml
Imports System.Runtime.InteropServices

Public Class ADUtil
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Compared with COMException.ErrorCode in btnSubmit_Click to tell a duplicate user ID apart
    ''' from every other directory failure.
    ''' </summary>
    Const DUPLICATEIDERRORCODE As Integer = &H80071392
    ''' <summary>
    ''' Queue of users awaiting creation, each entry a three-element String array of user ID, first
    ''' name and last name in that order; filled either by the form's Add button or by the XML
    ''' batch, handed whole to CommonFunctions.AddUsers, and cleared after a successful submit.
    ''' </summary>
    Private userCollection As ArrayList
    ''' <summary>
    ''' Set only in interactive mode by ADUtil_Load; ValidateUser builds its LDAP bind path from
    ''' this and domainName, so both must be loaded before the Add button is used.
    ''' </summary>
    Private serverName As String
    Private domainName As String

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Windows Forms needs the UI thread to run in a single-threaded apartment, which this
    ''' attribute gives the entry point.
    ''' </summary>
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New ADUtil())
    End Sub

    Private Sub ADUtil_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Log file path. It is opened as file number 1, and every later WriteLine(1, ...) in this
        ' method depends on that open succeeding first.
        Dim logFileName As String = Environment.CurrentDirectory & "\Log.txt"
        Dim args As String()
        Try

            ' Split at each space outside double quotes, so a quoted path keeps its spaces. With no
            ' arguments, Command() is empty and Split returns one empty element, so args(0) always
            ' exists and the blank check below selects interactive mode.
            args = Regex.Split(Command(), " (?=(?:[^""]*""[^""]*"")*[^""]*$)")

            Try
                ' Output mode truncates any existing log. A failure to open it is read as the file
                ' being held by another running instance, and startup stops there.
                FileOpen(1, logFileName, OpenMode.Output)
            Catch ex As Exception
                MsgBox("An instance of the application is already running.")
                Me.Close()
                Exit Sub
            End Try

            userCollection = New ArrayList()
            If args(0).Trim <> "" Then
                Select Case args(0).ToLower()
                    Case "/batch"
                        If args.GetUpperBound(0) < 1 Then
                            WriteLine(1, "XML file name not specified")
                            MsgBox("Error occured. Please see the log file at " & logFileName)
                            Me.Close()
                            Return
                        Else
                            Dim xmlDoc As XmlDocument = New XmlDocument()
                            Dim directorySeparator As Char() = {"\"c, "/"c}
                            ' Quotes are stripped from the file argument before it is used as a
                            ' path or search pattern.
                            args(1) = args(1).Replace("""", "")
                            ' A name with no slash or backslash is looked up in the current
                            ' directory; otherwise the text before the last separator is treated
                            ' as the directory.
                            If args(1).LastIndexOfAny(directorySeparator) = -1 Then
                                Dim curr_dirInfo As DirectoryInfo = New DirectoryInfo(Environment.CurrentDirectory)
                                If curr_dirInfo.GetFiles(args(1)).Length = 0 Then
                                    WriteLine(1, "File not found")
                                    MsgBox("Error occured. Please see the log file at " & logFileName)
                                    Me.Close()
                                    Return
                                End If
                                ' The extension is the text after the last period, compared
                                ' case-insensitively, so "users.XML" passes. With no period,
                                ' LastIndexOf gives -1, the substring starts at 0, and the whole
                                ' name is compared, so "users" is rejected.
                                If String.Compare("xml", args(1).Substring(args(1).LastIndexOf(".") + 1), True) <> 0 Then
                                    WriteLine(1, "File should be an XML file")
                                    MsgBox("Error occured. Please see the log file at " & logFileName)
                                    Me.Close()
                                    Return
                                End If
                                xmlDoc.Load(".\" & args(1))
                            Else
                                Dim dir_dirInfo As DirectoryInfo = New DirectoryInfo(args(1).Substring(0, args(1).LastIndexOfAny(directorySeparator)))
                                If dir_dirInfo.Exists = False Then
                                    WriteLine(1, "Directory not found")
                                    MsgBox("Error occured. Please see the log file at " & logFileName)
                                    Me.Close()
                                    Return
                                End If
                                If dir_dirInfo.GetFiles(args(1).Substring(args(1).LastIndexOfAny(directorySeparator) + 1)).Length = 0 Then
                                    WriteLine(1, "File not found")
                                    MsgBox("Error occured. Please see the log file at " & logFileName)
                                    Me.Close()
                                    Return
                                End If
                                If String.Compare("xml", args(1).Substring(args(1).LastIndexOf(".") + 1), True) <> 0 Then
                                    WriteLine(1, "File should be an XML file")
                                    MsgBox("Error occured. Please see the log file at " & logFileName)
                                    Me.Close()
                                    Return
                                End If
                                xmlDoc.Load(args(1))
                            End If
                            Dim userNodeList As XmlNodeList = xmlDoc.GetElementsByTagName("UserDetails")
                            Dim xmlnode As XmlNode
                            Dim userDetails As String()
                            ' Every UserDetails element must carry UserId, FirstName and LastName
                            ' attributes. A missing one yields Nothing, and the InnerText access
                            ' throws into the outer Catch, which logs the error and closes the
                            ' form. Batch records are queued without the DoValidations or
                            ' ValidateUser checks used by the form.
                            For Each xmlnode In userNodeList
                                userDetails = New String(2) {}
                                userDetails(0) = xmlnode.Attributes("UserId").InnerText
                                userDetails(1) = xmlnode.Attributes("FirstName").InnerText
                                userDetails(2) = xmlnode.Attributes("LastName").InnerText
                                userCollection.Add(userDetails)
                            Next
                            Dim commFunc As CommonFunctions = New CommonFunctions()
                            ' A False result shows a message directing the user to the log file.
                            ' In both outcomes the form closes, so batch mode never shows the
                            ' entry form.
                            If commFunc.AddUsers(userCollection) = False Then
                                MsgBox("User details inserted into Active Directory." & vbCr & "Errors occured. Please see the log file at " & logFileName)
                                Me.Close()
                                Return
                            Else
                                MsgBox("User details inserted successfully into Active Directory.")
                                userCollection.Clear()
                                Me.Close()
                                Return
                            End If
                        End If
                    Case "/help"
                        MsgBox("/batch <XML file> - insert users into AD from an XML file")
                        Me.Close()
                        Return
                    Case Else
                        MsgBox("Unknown command")
                        Me.Close()
                        Return
                End Select
            Else
                ' Interactive mode only: the server and domain are fetched once here and reused by
                ' every ValidateUser lookup.
                Dim commFn As CommonFunctions = New CommonFunctions()
                serverName = commFn.GetServerName()
                domainName = commFn.GetDomainInfo()
            End If
        Catch ex As Exception
            ' Errors go both to the log file and to the application event log under the "ADUtil"
            ' source.
            WriteLine(1, ex.Message)
            EventLog.WriteEntry("ADUtil", ex.Message, EventLogEntryType.Error)
            MsgBox("Error occured. Please see the log file at " & logFileName)
            Me.Close()
        End Try

    End Sub

    Private Sub btnAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Try
            ' Field rules run first, then the duplicate check that queries the directory. The list
            ' box and userCollection are only added to after both pass, which keeps them in step.
            If DoValidations() = False Then Exit Sub
            If ValidateUser() = False Then
                MsgBox("Duplicate User Id. Enter another one")
                txtUserId.Clear()
                txtUserId.Focus()
                Exit Sub
            End If
            lstUserId.Items.Add(txtUserId.Text)
            Dim userDetails As String() = New String() {txtUserId.Text, txtFirstName.Text, txtLastName.Text}
            userCollection.Add(userDetails)

            txtFirstName.Clear()
            txtLastName.Clear()
            txtUserId.Clear()
            txtUserId.Focus()
        Catch ex As Exception
            MsgBox("Internal exception has occured")
            EventLog.WriteEntry("ADUtil", ex.Message, EventLogEntryType.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False when the typed ID is already queued (case-insensitive) or already exists as a
    ''' samAccountName under the directory's Users container.
    ''' </summary>
    Private Function ValidateUser() As Boolean
        Dim userDetails As String()
        For Each userDetails In userCollection
            If String.Compare(userDetails(0), txtUserId.Text, True) = 0 Then
                Return False
            End If
        Next
        Dim bindPathFmt As String = "LDAP://{0}/CN=Users,"
        Dim bindPath As New StringBuilder(100)
        bindPath = bindPath.AppendFormat(bindPathFmt, serverName)
        For Each element As String In domainName.Split("."c)
            bindPath.Append("DC=" & element & ",")
        Next
        bindPath.Remove(bindPath.Length - 1, 1)
        Using searchRoot As New DirectoryEntry(bindPath.ToString()), userADSearcher As DirectorySearcher = New DirectorySearcher(searchRoot)
            userADSearcher.PropertiesToLoad.Add("samAccountName")
            Dim ldapFilterFmt As String = "(samAccountName={0})"
            ' The ID is escaped for the LDAP filter syntax. Backslash is replaced first so that the
            ' backslashes added by the later replacements are not escaped again.
            ldapFilterFmt = String.Format(ldapFilterFmt, txtUserId.Text.Replace("\", "\5c").Replace("*", "\2a").Replace("(", "\28").Replace(")", "\29"))
            userADSearcher.Filter = ldapFilterFmt
            If userADSearcher.FindOne() Is Nothing Then
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    ''' <summary>
    ''' Sends every queued user in one call. The form and queue are cleared only if AddUsers returns
    ''' True; when a user could not be created, the queue stays as it was for another submit.
    ''' </summary>
    Private Sub btnSubmit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubmit.Click
        Try
            Dim commFunc As CommonFunctions = New CommonFunctions()
            If commFunc.AddUsers(userCollection) = False Then
                MsgBox("User details inserted into Active Directory." & vbCr & "Errors occured. Please see the log file at " & Environment.CurrentDirectory & "\Log.txt")
                Exit Sub
            End If
            MsgBox("User details inserted successfully.")
            txtFirstName.Text = ""
            txtLastName.Text = ""
            txtUserId.Text = ""
            lstUserId.Items.Clear()
            userCollection.Clear()
            txtUserId.Focus()
        Catch ex As COMException
            ' On a duplicate ID only the ID box is cleared. The list box and userCollection keep
            ' their entries, so the queue stays as it was for another submit.
            If ex.ErrorCode = DUPLICATEIDERRORCODE Then
                MsgBox("User ID already exists. Enter another one.")
                txtUserId.Clear()
                txtUserId.Focus()
                Exit Sub
            Else
                MsgBox("Internal exception has occured.")
                EventLog.WriteEntry("ADUtil", ex.Message, EventLogEntryType.Error)
                Exit Sub
            End If
        Catch ex As Exception
            MsgBox("Internal exception has occured.")
            EventLog.WriteEntry("ADUtil", ex.Message, EventLogEntryType.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Checks run in a fixed order. The first failure shows its message, moves focus to the
    ''' offending box and returns False, so later checks are skipped.
    ''' </summary>
    Private Function DoValidations() As Boolean
        If txtUserId.Text.Trim() = "" Then
            MsgBox("User ID cannot be empty")
            txtUserId.Focus()
            Return False
        End If
        Dim regex As Regex = New Regex("^[a-zA-Z0-9 \$._-`~@&#%!^(){}'-]+$")
        If regex.IsMatch(txtUserId.Text) = False Then
            MsgBox("Invalid User ID")
            txtUserId.Focus()
            Return False
        End If

        ' IDs made only of periods and spaces, such as ". . .", reduce to empty here and are
        ' rejected.
        If txtUserId.Text.Trim.Replace(".", "").Trim = "" Then
            MsgBox("User ID cannot be entirely of periods.")
            txtUserId.Focus()
            Return False
        End If

        ' Rejects an ID such as "jdoe." whose last character is a period.
        If txtUserId.Text.EndsWith(".") Then
            MsgBox("User ID cannot end with a period")
            txtUserId.Focus()
            Return False
        End If

        If txtFirstName.Text.Trim() = "" Then
            MsgBox("First Name cannot be empty")
            txtFirstName.Focus()
            Return False
        End If

        ' Negated class: a match means the text contains a character other than a letter, digit,
        ' space, period or apostrophe. "O'Neil" passes and "Anne-Marie" fails. The same pattern is
        ' reused for the last name.
        regex = New Regex("[^0-9A-Za-z \.']")
        If regex.IsMatch(txtFirstName.Text) = True Then
            MsgBox("Invalid First Name")
            txtFirstName.Focus()
            Return False
        End If
        ' The last name is optional and is pattern-checked only when it is not blank.
        If txtLastName.Text.Trim() <> "" Then
            If regex.IsMatch(txtLastName.Text) = True Then
                MsgBox("Invalid Last Name")
                txtLastName.Focus()
                Return False
            End If
        End If
        Return True
    End Function
End Class
