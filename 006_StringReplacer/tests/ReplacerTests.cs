/*
 * Runs stringreplacer.exe under Mono in a fresh temporary directory, then checks both what it
 * prints and what it leaves on disk.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;

namespace StringReplacer.Tests
{
    public class ReplacerTests
    {
        // Runs stringreplacer.exe under Mono the way its start command does, from workDir.
        static string Run(string workDir, params string[] args)
        {
            var exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "stringreplacer.exe");
            var info = new ProcessStartInfo("mono", "\"" + exe + "\" " + string.Join(" ", args))
            {
                WorkingDirectory = workDir,
                UseShellExecute = false,
                RedirectStandardOutput = true,
            };
            // MONO_IOMAP=all makes Mono resolve paths regardless of letter case and Windows-style
            // separators.
            info.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (var p = Process.Start(info))
            {
                string output = p.StandardOutput.ReadToEnd();
                p.WaitForExit();
                return output.Trim();
            }
        }

        static string NewDir()
        {
            // The directory name is a new GUID, so tests never share files. The directories are
            // not removed afterwards.
            var dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            return dir;
        }

        [Fact]
        public void ReplacesEveryOccurrenceInTheNamedFile()
        {
            var dir = NewDir();
            File.WriteAllText(Path.Combine(dir, "notes.txt"), "cat and cat\ncategory");

            // A successful replacement prints nothing.
            Assert.Equal("", Run(dir, "cat", "dog", "notes.txt"));

            // "category" becomes "dogegory", so matching is by plain substring, not by whole word.
            Assert.Equal("dog and dog\ndogegory", File.ReadAllText(Path.Combine(dir, "notes.txt")));
        }

        [Fact]
        public void FewerThanThreeArgumentsPrintsUsage()
        {
            Assert.Equal("Usage: stringreplacer <OldString> <NewString> <File>", Run(NewDir(), "cat", "dog"));
        }

        [Fact]
        public void MissingFileIsReported()
        {
            var dir = NewDir();
            Assert.Equal("StringReplacer : File does not exist", Run(dir, "cat", "dog", "absent.txt"));
            // Reporting the missing file creates no file in the working directory.
            Assert.Empty(Directory.GetFiles(dir));
        }
    }
}
