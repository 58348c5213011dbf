Imports System.IO

Public Class ZipTests

    <Fact>
    Public Sub DeCompressFirstEntry_ReturnsOnlyTheFirstFile()
        ' GetTempFileName creates an empty file on disk, so the Finally block deletes it even when
        ' an assertion fails.
        Dim path = IO.Path.GetTempFileName()
        Try
            ' Two entries are written, but the stream that comes back must hold only the text of
            ' the entry added first.
            File.WriteAllBytes(path, Zip.CompressStrings(New Dictionary(Of String, String) From {{"a.txt", "first"}, {"b.txt", "second"}}))
            Using s = Zip.DeCompressFirstEntry(path, "", Nothing)
                ' The stream is rewound before reading, so the test does not depend on where
                ' DeCompressFirstEntry leaves its position.
                s.Position = 0
                Assert.Equal("first", New StreamReader(s).ReadToEnd())
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub CompressKeepsTheAccentedCharactersOfTheJson()
        Dim path = IO.Path.GetTempFileName()
        Try
            ' The text is compared exactly after the round trip, so the accented letters must
            ' survive both the compression and StreamReader's default UTF-8 reading.
            File.WriteAllBytes(path, Zip.Compress("{""nome"":""João Araújo""}", "dados.json", Nothing))
            Using s = Zip.DeCompressFirstEntry(path, "", Nothing)
                s.Position = 0
                Assert.Equal("{""nome"":""João Araújo""}", New StreamReader(s).ReadToEnd())
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

    <Fact>
    Public Sub DeCompressFirstEntryLeavesTheZipFileFreeToOpenAlone()
        Dim path = IO.Path.GetTempFileName()
        Try
            File.WriteAllBytes(path, Zip.CompressString("a.txt", "first"))
            Zip.DeCompressFirstEntry(path, "", Nothing).Dispose()
            ' Opening with FileShare.None throws while any handle on the zip is still open, so
            ' this passes only when disposing the returned stream also releases the archive file.
            File.Open(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Dispose()
        Finally
            File.Delete(path)
        End Try
    End Sub

End Class
