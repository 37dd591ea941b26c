Imports System.IO
Imports System.IO.Compression
Module Module1
    Dim sourcePath As String
    Dim destinationPath As String
    Sub Main()
        Dim args() As String
        If "/b-" = Left(Command(), 3) Then
            args = Split(Command(), "/-")
            ' This drops the "/b-" prefix.
            sourcePath = Mid(args(0), 4, Len(args(0)) - 3)
            destinationPath = args(1)
            delFileBackZip(destinationPath)
        Else
            args = Split(Command(), "/-")
            sourcePath = args(0)
            destinationPath = args(1)
            destinationPath = destinationPath + "\DB-" + Path.GetFileNameWithoutExtension(sourcePath) + "-" + Format(Now, "yyyy-MM-dd-HH-mm-ss") + ".zip"
            CompressFile(sourcePath, destinationPath)
        End If
    End Sub
    Public Sub CompressFile(sourceFile As String, destinationZip As String)
        Dim tmp As String = Path.GetTempFileName
        Try
            ' GetTempFileName already created an empty file, so overwrite must be on.
            File.Copy(sourceFile, tmp, True)
            ' Create mode will not open an existing file.
            If File.Exists(destinationZip) Then File.Delete(destinationZip)
            Using zip As ZipArchive = ZipFile.Open(destinationZip, ZipArchiveMode.Create)
                zip.CreateEntryFromFile(tmp, Path.GetFileName(sourceFile))
                zip.Dispose()
            End Using
        Catch ex As Exception
            ' No backup was written: say why, and end with a failure code below.
            Console.Error.WriteLine(ex.Message)
            Environment.ExitCode = 1
        End Try

        If File.Exists(tmp) AndAlso "tmp" = Right(tmp, 3) Then
            File.Delete(tmp)
        End If
        ' End itself always ends with code 0.
        If Environment.ExitCode <> 0 Then Environment.Exit(Environment.ExitCode)
        End
    End Sub
    Public Sub delFileBackZip(folderPath As String)
        Dim i As Integer
        Dim sourceFile = Path.GetFileNameWithoutExtension(sourcePath)
        If Directory.Exists(folderPath) Then
            ' Only this database's backups, as CompressFile names them: other databases' zips, and
            ' those of a database whose name starts with this one, are neither counted nor deleted.
            Dim files As List(Of String) = Directory.GetFiles(folderPath, "DB-" & sourceFile & "-????-??-??-??-??-??.zip").ToList
            files.Sort()
            If files.Count > 20 Then
                ' The names hold a yyyy-MM-dd-HH-mm-ss stamp, so the sort runs oldest first and
                ' only indexes below Count-20 are removed; 25 backups check indexes 0 to 4.
                For i = 0 To files.Count - 21
                    ' The match is case-insensitive against the full path, and a nonzero InStr
                    ' counts as True.
                    If InStr(files(i), sourceFile, CompareMethod.Text) Then File.Delete(files(i))
                Next
            End If
        End If
    End Sub
End Module
