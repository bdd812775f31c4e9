' Checks ADUtil's start-up paths: the /help and unknown-argument messages, the logging of each
' /batch argument error, and how Add refuses bad entries one at a time, keeping the text and
' moving focus to the field at fault.
Imports System.IO
Imports Xunit

Public Class StartTests
    <Fact>
    Public Sub HelpShowsTheBatchUsageAndAnUnknownArgumentIsRefused()
        Assert.Equal({"msgbox: /batch <XML file> - insert users into AD from an XML file"}, New ADUtilRun(Nothing, "/help").Output)
        Assert.Equal({"msgbox: Unknown command"}, New ADUtilRun(Nothing, "/users").Output)
    End Sub

    <Fact>
    Public Sub BatchArgumentErrorsAreLogged()
        ' users.txt exists in every work directory, so its case tests the extension check rather
        ' than existence. A missing folder gives "Directory not found", while a missing file in an
        ' existing folder gives "File not found".
        Dim cases As New Dictionary(Of String, String) From {
            {"/batch", "XML file name not specified"},
            {"/batch absent.xml", "File not found"},
            {"/batch users.txt", "File should be an XML file"},
            {"/batch nowhere/users.xml", "Directory not found"}
        }
        For Each item In cases
            ' A fresh directory per case, so each Log.txt holds only that case's entry.
            Dim workDir As String = ADUtilRun.NewWorkDir()
            File.WriteAllText(Path.Combine(workDir, "users.txt"), "<Users />")
            Dim run As New ADUtilRun(workDir, item.Key)
            Assert.Equal({"msgbox: Error occured. Please see the log file at " & workDir & "\Log.txt"}, run.Output)
            Assert.Equal("""" & item.Value & """", run.Log.Trim())
        Next
    End Sub

    <Fact>
    Public Sub AddRefusesEachBadEntryWithItsMessageAndFocus()
        ' The checks run in order: empty id, a bad character, all periods (". ." counts), a
        ' trailing period, empty first name, a hyphen in the first name, and "!" in the last name.
        ' The list stays empty throughout.
        Dim run As New ADUtilRun(Nothing, "",
            "click btnAdd", "state",
            "set txtUserId a/b", "click btnAdd", "state",
            "set txtUserId . .", "click btnAdd",
            "set txtUserId jdoe.", "click btnAdd",
            "set txtUserId jdoe", "click btnAdd", "state",
            "set txtFirstName Anne-Marie", "click btnAdd",
            "set txtFirstName Anne", "set txtLastName Smith!", "click btnAdd", "state")
        Assert.Equal({
            "msgbox: User ID cannot be empty",
            "state: focus=txtUserId list= id= first= last=",
            "msgbox: Invalid User ID",
            "state: focus=txtUserId list= id=a/b first= last=",
            "msgbox: User ID cannot be entirely of periods.",
            "msgbox: User ID cannot end with a period",
            "msgbox: First Name cannot be empty",
            "state: focus=txtFirstName list= id=jdoe first= last=",
            "msgbox: Invalid First Name",
            "msgbox: Invalid Last Name",
            "state: focus=txtLastName list= id=jdoe first=Anne last=Smith!"}, run.Output)
    End Sub
End Class
