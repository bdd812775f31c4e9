Imports System.IO

''' <summary>
''' Runs ADUtil as its start command does, under Mono with MONO_IOMAP=all, in a working directory
''' of the test's, through the test driver that answers its message boxes and plays form steps.
''' </summary>
Public Class ADUtilRun
    Public ReadOnly Output As New List(Of String)
    Public ReadOnly WorkDir As String

    ''' <summary>Runs in workDir, or in a new empty directory when it is Nothing.</summary>
    Public Sub New(workDir As String, arguments As String, ParamArray steps As String())
        Me.WorkDir = If(workDir, NewWorkDir())
        Dim driver As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ADUtilDriver.exe")
        Dim info As New ProcessStartInfo("mono", """" & driver & """ " & arguments) With {
            .WorkingDirectory = workDir,
            .UseShellExecute = False,
            .RedirectStandardInput = True,
            .RedirectStandardOutput = True
        }
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using process As Process = Process.Start(info)
            process.StandardInput.Write(String.Join(vbLf, steps))
            process.StandardInput.Close()
            Dim line As String = process.StandardOutput.ReadLine()
            While line IsNot Nothing
                Output.Add(line)
                line = process.StandardOutput.ReadLine()
            End While
            process.WaitForExit()
        End Using
    End Sub

    Public Shared Function NewWorkDir() As String
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    Public ReadOnly Property Log As String
        Get
            Return File.ReadAllText(Path.Combine(WorkDir, "Log.txt"))
        End Get
    End Property
End Class
