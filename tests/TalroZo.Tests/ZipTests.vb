Imports System.IO

Public Class ZipTests

    <Fact>
    Public Sub DeCompressFirstEntry_ReturnsOnlyTheFirstFile()
        Dim path = IO.Path.GetTempFileName()
        Try
            File.WriteAllBytes(path, Zip.CompressStrings(New Dictionary(Of String, String) From {{"a.txt", "first"}, {"b.txt", "second"}}))
            Using s = Zip.DeCompressFirstEntry(path, "", Nothing)
                s.Position = 0
                Assert.Equal("first", New StreamReader(s).ReadToEnd())
            End Using
        Finally
            File.Delete(path)
        End Try
    End Sub

End Class
