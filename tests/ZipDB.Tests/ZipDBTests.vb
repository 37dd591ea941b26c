Imports System.IO.Compression

''' <summary>Module1 ends the process with End, so each test starts the built program.</summary>
Public Class ZipDBTests
    ''' <summary>
    ''' A fresh folder name for each test class instance. xUnit makes a new instance for every test,
    ''' so no two tests share files. The folder is only created when a test makes a subfolder under
    ''' it, and that must happen before Run, which starts the program inside it.
    ''' </summary>
    Private ReadOnly work As String = Path.Combine(Path.GetTempPath(), "zipdb-" & Guid.NewGuid().ToString("N"))

    ''' <summary>Runs ZipDB and gives its exit code.</summary>
    Private Function Run(ByVal commandLine As String) As Integer
        Dim exe = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ZipDB.exe")
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & commandLine) With {.UseShellExecute = False, .WorkingDirectory = work, .RedirectStandardError = True}
        ' Makes Mono match paths without regard to case and accept backslashes, so Windows-style
        ' paths that the program builds still resolve here.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p = Process.Start(info)
            ' Reading standard error to the end before waiting keeps the child from blocking on a
            ' full pipe; the text itself is discarded.
            p.StandardError.ReadToEnd()
            ' A hung run fails the test after sixty seconds instead of stalling the whole run.
            Assert.True(p.WaitForExit(60000))
            Return p.ExitCode
        End Using
    End Function

    <Fact>
    Public Sub BackupWritesADatedZipHoldingTheFile()
        Directory.CreateDirectory(Path.Combine(work, "backups"))
        File.WriteAllText(Path.Combine(work, "accounts.mdb"), "ledger rows")
        Dim before = DateTime.Now.AddSeconds(-1)

        ' The argument gives the database file and then, after "/-", the backup folder, both
        ' relative to the work folder.
        Assert.Equal(0, Run("accounts.mdb/-backups"))

        Dim zip = Assert.Single(Directory.GetFiles(Path.Combine(work, "backups")))
        Dim name = Path.GetFileName(zip)
        Assert.StartsWith("DB-accounts-", name)
        ' The prefix "DB-accounts-" is 12 characters, so the next 19 are the stamp:
        ' "DB-accounts-2026-01-05-10-00-00.zip" gives 2026-01-05 10:00:00. The range allows an
        ' extra second on each side because the stamp holds whole seconds only.
        Dim stamp = DateTime.ParseExact(name.Substring(12, 19), "yyyy-MM-dd-HH-mm-ss", Nothing)
        Assert.InRange(stamp, before.AddSeconds(-1), DateTime.Now.AddSeconds(1))
        Using archive = ZipFile.OpenRead(zip)
            Dim entry = Assert.Single(archive.Entries)
            Assert.Equal("accounts.mdb", entry.FullName)
            Using reader As New StreamReader(entry.Open())
                Assert.Equal("ledger rows", reader.ReadToEnd())
            End Using
        End Using

        ' No backup folder: nothing is written, and the run ends with a failure code.
        Assert.Equal(1, Run("accounts.mdb/-missing"))
        Assert.False(Directory.Exists(Path.Combine(work, "missing")))
    End Sub

    <Fact>
    Public Sub PruneDeletesAllButTheNewestTwentyBackupsOfTheFile()
        Dim folder = Path.Combine(work, "backups")
        Directory.CreateDirectory(folder)
        ' Zero-padded days make ordinal name order match date order, from January 1 to January 25.
        For n = 1 To 25
            File.WriteAllText(Path.Combine(folder, String.Format("DB-accounts-2026-01-{0:00}-10-00-00.zip", n)), "")
        Next
        ' Not a backup of accounts: it stays.
        File.WriteAllText(Path.Combine(folder, "A-other-2026-01-01.zip"), "")
        ' Three backups of "acc", a name that "accounts" starts with: each prune counts its own database's backups only.
        For n = 1 To 3
            File.WriteAllText(Path.Combine(folder, String.Format("DB-acc-2026-02-{0:00}-10-00-00.zip", n)), "")
        Next

        ' acc has only three backups, fewer than the twenty kept, so nothing is deleted: 25 + 1 +
        ' 3 = 29 files.
        Assert.Equal(0, Run("/b-acc.mdb/-backups"))
        Assert.Equal(29, Directory.GetFiles(folder).Length)

        ' accounts has 25 backups, so its five oldest, January 1 to 5, are deleted, which leaves
        ' 24 files.
        Assert.Equal(0, Run("/b-accounts.mdb/-backups"))

        ' Ordinal order puts "DB-acc-" before "DB-accounts-" because "-" sorts before "o". Index 0
        ' is the other file, 1 to 3 are the acc backups, and 4 to 23 are accounts January 6 to 25.
        Dim remaining = Directory.GetFiles(folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f, StringComparer.Ordinal).ToList()
        Assert.Equal(24, remaining.Count)
        Assert.Equal("A-other-2026-01-01.zip", remaining(0))
        Assert.Equal("DB-acc-2026-02-01-10-00-00.zip", remaining(1))
        Assert.Equal("DB-accounts-2026-01-06-10-00-00.zip", remaining(4))
        Assert.Equal("DB-accounts-2026-01-25-10-00-00.zip", remaining(23))
    End Sub
End Class
