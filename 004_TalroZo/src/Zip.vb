' Builds zip archives with SharpZipLib, in memory or on disk, and extracts them to folders or to a
' stream. The in-memory builders end in a ZipOutputStream over a MemoryStream. The string
' overloads encode to UTF-8 and go through CompressBytes, and the named-stream overloads go
' through CompressStreamsToByteArray, each writing one entry per name. Folder extraction passes
' every entry through ExtractFile, which checks that the resolved path stays under the target
' before CopyStreams writes the bytes. The dictionary and string builders set a password only when
' one is given; the Compress overloads assign theirs directly.
Imports System.Collections.Generic
Imports System.IO

Public Class Zip
    Public Shared Function CompressBytes(filenameAndValue As Dictionary(Of String, Byte())) As Byte()
        Return CompressBytes(filenameAndValue, String.Empty)
    End Function

    ''' <summary>
    ''' Entries are written in the dictionary's enumeration order, one per key. An empty dictionary
    ''' gives an archive with no entries, and a Nothing byte array throws when its Length is read.
    ''' </summary>
    Public Shared Function CompressBytes(filenameAndValue As Dictionary(Of String, Byte()), password As String) As Byte()
        Using outputMemStream = New MemoryStream()
            Using zipStream = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(outputMemStream)
                ' A blank or whitespace-only password leaves Password unset.
                If Not String.IsNullOrWhiteSpace(password) Then
                    zipStream.Password = password
                End If

                For Each fileAndValue As KeyValuePair(Of String, Byte()) In filenameAndValue
                    Dim value = fileAndValue.Value
                    Dim fileName = fileAndValue.Key

                    Dim newEntry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(fileName) 'Adds the file to the ZipStream
                    ' PutNextEntry and CloseEntry bracket each entry's data. The key is used as
                    ' the entry name as given, including any folder parts.
                    zipStream.PutNextEntry(newEntry)
                    zipStream.Write(value, 0, value.Length)
                    zipStream.CloseEntry()
                Next

                ' Finish writes the central directory. Close also closes the MemoryStream it owns,
                ' and ToArray still returns the contents of a closed MemoryStream, so the returned
                ' bytes form a complete archive.
                zipStream.Finish()
                zipStream.Close()
                outputMemStream.Close()

                Return outputMemStream.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Wraps one name and its text in a one-entry dictionary; the archive gets no password.
    ''' </summary>
    Public Shared Function CompressString(filename As String, value As String) As Byte()
        Dim dictionary = New Dictionary(Of String, String)()
        dictionary(filename) = value

        Return CompressStrings(dictionary)
    End Function

    Public Shared Function CompressStrings(filenameAndValue As Dictionary(Of String, String)) As Byte()
        Return CompressStrings(filenameAndValue, "")
    End Function

    Public Shared Function CompressStrings(filenameAndValue As Dictionary(Of String, String), password As String) As Byte()
        ' UTF8.GetBytes writes no byte-order mark, so each entry holds only the text's bytes.
        Dim converted = filenameAndValue.ToDictionary(Function(x) x.Key, Function(z) System.Text.Encoding.UTF8.GetBytes(z.Value))
        Return Zip.CompressBytes(converted, password)
    End Function

    ''' <summary>
    ''' Numbering starts at 1: three streams with ".pdf" give pag_1.pdf, pag_2.pdf and pag_3.pdf.
    ''' The extension is appended as given, so "pdf" without a dot gives pag_1pdf.
    ''' </summary>
    Public Shared Function CompressStreamsToByteArray(mStreams As List(Of Stream), fileExtension As String) As Byte()
        Dim fileNames As List(Of String) = New List(Of String)()

        For i = 1 To mStreams.Count
            fileNames.Add("pag_" & i & fileExtension)
        Next

        Return CompressStreamsToByteArray(mStreams, fileNames)
    End Function

    Public Shared Function CompressStreamsToByteArray(mStreams As IEnumerable(Of Stream), fileNames As List(Of String)) As Byte()
        ' Checked before anything is written. Names beyond the number of streams are ignored.
        If fileNames.Count < mStreams.Count Then
            Throw New Exception("Faltam nomes de ficheiro para o arquivo zipado a criar.")
        End If

        Using outputMemStream = New System.IO.MemoryStream()
            Using zipStream = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(outputMemStream)
                For i As Integer = 0 To mStreams.Count - 1
                    Dim mStream As System.IO.Stream = mStreams(i)
                    ' Each stream's bytes come from AsByteArray and are written as a single entry
                    ' under the name at the same index.
                    Dim value = mStream.AsByteArray()
                    Dim fileName = fileNames(i)

                    Dim newEntry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(fileName)
                    'Adds the file to the ZipStream
                    zipStream.PutNextEntry(newEntry)
                    zipStream.Write(value, 0, value.Length)
                    zipStream.CloseEntry()
                Next
                zipStream.Finish()
                zipStream.Close()
                outputMemStream.Close()
                Return outputMemStream.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Entries are extracted in archive order. An IOException from ExtractFile stops the loop, and
    ''' entries extracted before it stay on disk.
    ''' </summary>
    Public Shared Sub DeCompress(zipFilePath As String, targetPath As String, password As String)
        ' Opens the archive on disk. It is closed only after every entry has been extracted.
        Dim zipInStream = New ICSharpCode.SharpZipLib.Zip.ZipFile(zipFilePath)

        If (Not String.IsNullOrEmpty(password)) Then
            zipInStream.Password = password
        End If

        Dim innerStream As Stream = Nothing

        For Each entry As ICSharpCode.SharpZipLib.Zip.ZipEntry In zipInStream
            innerStream = zipInStream.GetInputStream(entry)
            Zip.ExtractFile(innerStream, entry, targetPath)
        Next

        If innerStream IsNot Nothing Then
            innerStream.Dispose()
        End If

        zipInStream.Close()
    End Sub

    Public Shared Sub DeCompress(zipFilePath As String, targetPath As String)
        Zip.DeCompress(zipFilePath, targetPath, "")
    End Sub

    ''' <summary>
    ''' With an empty target, entries are extracted relative to the current directory, and no
    ''' password is used.
    ''' </summary>
    Public Shared Sub DeCompress(zipFilePath As String)
        Zip.DeCompress(zipFilePath, "", "")
    End Sub

    Private Shared Sub ExtractFile(inputStream As Stream, theEntry As ICSharpCode.SharpZipLib.Zip.ZipEntry, targetDir As String)
        Dim entryFileName As String

        ' Rooted names lose their root: "C:\data\a.txt" gives root "C:\", directory "data" and
        ' file "a.txt", which are combined as "data\a.txt" under the target.
        If Path.IsPathRooted(theEntry.Name) Then
            Dim pathRoot = Path.GetPathRoot(theEntry.Name)
            Dim pathWithoutRoot = theEntry.Name.Substring(pathRoot.Length)
            entryFileName = Path.Combine(Path.GetDirectoryName(pathWithoutRoot), Path.GetFileName(theEntry.Name))
        Else
            entryFileName = theEntry.Name
        End If

        Dim targetFile As String = Path.Combine(targetDir, entryFileName)
        ' The trailing separator stops a sibling such as "out2" from passing the prefix test for
        ' target "out". The comparison ignores case to match Windows paths. An empty target
        ' stands for the current directory, as Path.Combine reads it above.
        Dim fullDirPath As String = Path.GetFullPath(If(String.IsNullOrEmpty(targetDir), ".", targetDir) & Path.DirectorySeparatorChar)
        Dim fullFilePath As String = Path.GetFullPath(targetFile)

        ' Example: the entry "..\a.txt" under target "out" resolves beside out rather than inside
        ' it, so the prefix test fails and it is rejected before any folder or file is created.
        If Not fullFilePath.StartsWith(fullDirPath, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("Zip entry '" & theEntry.Name & "' resolves outside the target extraction directory.")
        End If

        ' Taken from the full path, so subfolders named in the entry are created as needed.
        Dim directoryName As String = Path.GetDirectoryName(fullFilePath)

        If Not Directory.Exists(directoryName) Then
            Directory.CreateDirectory(directoryName)
        End If

        ' Folder entries such as "docs/" have an empty file name, so only their directory is
        ' created above and no file is written.
        If Not String.IsNullOrEmpty(entryFileName) And Not Path.GetFileName(entryFileName) = "" Then

            ' FileMode.Create replaces any existing file with the same name.
            Using streamWriter As FileStream = New FileStream(fullFilePath, FileMode.Create, FileAccess.Write)
                CopyStreams(inputStream, streamWriter)
            End Using
        End If
    End Sub

    Private Shared Sub CopyStreams(source As Stream, destination As Stream)
        ' VB array bounds are inclusive, so this buffer holds 8193 bytes.
        Dim data = New Byte(8192) {}

        Do
            ' Read returns 0 only at the end of the source. Shorter reads are written as they
            ' come.
            Dim count As Integer = source.Read(data, 0, data.Length)

            If count > 0 Then
                destination.Write(data, 0, count)
            Else
                destination.Flush()
                Exit Do
            End If
        Loop
    End Sub

    ''' <summary>
    ''' zipa um ficheiro
    ''' </summary>
    ''' <param name="Caminho"></param>
    ''' <param name="NomeFicheiro"></param>
    ''' <param name="NomeZip"></param>
    ''' <param name="Password"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Compress(Caminho As String, _
                                          NomeFicheiro As String, _
                                          NomeZip As String, _
                                          Password As String) As Boolean

        ' Paths are joined with a literal backslash, so a Caminho that already ends in one gives a
        ' doubled separator.
        Dim zipPath As String = Caminho & "\" & NomeZip
        Dim zipStream = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(File.Create(zipPath))
        ' Level 9 is SharpZipLib's strongest deflate setting.
        zipStream.SetLevel(9)

        zipStream.Password = Password

        Dim origPath As String = Caminho & "\" & NomeFicheiro

        Dim originalFile As FileStream = File.OpenRead(origPath)
        ' Sized to the file's length so the whole file goes into a single entry. The entry is
        ' named with the file name only, without the Caminho folder.
        Dim buffer(originalFile.Length - 1) As Byte

        originalFile.Read(buffer, 0, buffer.Length)

        Dim entry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(System.IO.Path.GetFileName(origPath))
        entry.DateTime = DateTime.Now
        entry.Size = originalFile.Length
        originalFile.Close()

        zipStream.PutNextEntry(entry)
        zipStream.Write(buffer, 0, buffer.Length)

        zipStream.Finish()

        zipStream.Close()
        ' Failures surface as exceptions, so any value this returns is True.
        Return True
    End Function

    ''' <summary>
    ''' NomeZip names the single entry inside the archive, not an archive file. Nothing input gives
    ''' Nothing rather than an empty archive.
    ''' </summary>
    Public Shared Function Compress(json As String, NomeZip As String, Password As String) As Byte()
        If json Is Nothing Then
            Return Nothing
        End If

        ' UTF-8 encoding keeps accented and other non-ASCII characters.
        Dim enc = New System.Text.UTF8Encoding()
        Dim buffer As Byte() = enc.GetBytes(json)

        Using memStream = New System.IO.MemoryStream()
            Using zipStream = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(memStream)
                zipStream.SetLevel(9)
                zipStream.Password = Password
                zipStream.IsStreamOwner = True
                ' Zip64 is forced on, so the entry carries Zip64 size fields whatever its length.
                zipStream.UseZip64 = ICSharpCode.SharpZipLib.Zip.UseZip64.On

                Dim entry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(NomeZip)
                entry.DateTime = DateTime.Now
                entry.Size = buffer.Length

                zipStream.PutNextEntry(entry)
                zipStream.Write(buffer, 0, buffer.Length)

                zipStream.CloseEntry()
                zipStream.Finish()

                ' ToArray runs after Finish has written the central directory, but before the
                ' Using blocks dispose the streams.
                Return memStream.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Byte-array counterpart of the overload above, with the same settings. Nothing input gives
    ''' Nothing.
    ''' </summary>
    Public Shared Function Compress(bArray As Byte(), NomeZip As String, Password As String) As Byte()
        If bArray Is Nothing Then
            Return Nothing
        End If

        Using memStream = New System.IO.MemoryStream()
            Using zipStream = New ICSharpCode.SharpZipLib.Zip.ZipOutputStream(memStream)
                zipStream.SetLevel(9)
                zipStream.Password = Password
                zipStream.IsStreamOwner = True
                zipStream.UseZip64 = ICSharpCode.SharpZipLib.Zip.UseZip64.On

                Dim entry = New ICSharpCode.SharpZipLib.Zip.ZipEntry(NomeZip)
                entry.DateTime = DateTime.Now
                entry.Size = bArray.Length

                zipStream.PutNextEntry(entry)
                zipStream.Write(bArray, 0, bArray.Length)

                zipStream.CloseEntry()
                zipStream.Finish()

                Return memStream.ToArray()
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Descomprimir um ZIP com o 1º ficheiro, carregando para uma stream
    ''' </summary>
    ''' <param name="zipFilePath"></param>
    ''' <param name="x">Indica se devolve em texto ou Binario</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function DeCompressFirstEntry(zipFilePath As String, x As String, password As String) As IO.Stream
        ' The archive and the entry's stream are closed on the way out, so the zip file is not
        ' left locked.
        Using zipInStream = New ICSharpCode.SharpZipLib.Zip.ZipFile(zipFilePath)

            If Not String.IsNullOrEmpty(password) Then
                zipInStream.Password = password
            End If

            ' Created outside the Using blocks, so it outlives the archive and is handed to the
            ' caller.
            Dim memStr As MemoryStream = New MemoryStream()
            ' Only the first file entry is copied; folder entries before it are skipped.
            For Each entry As ICSharpCode.SharpZipLib.Zip.ZipEntry In zipInStream
                If Not entry.IsFile Then Continue For
                Using innerStream = zipInStream.GetInputStream(entry)
                    Zip.CopyStreams(innerStream, memStr)
                End Using
                Exit For
            Next

            ' Position is left after the copied bytes, so callers must set it to 0 before reading.
            ' An archive with no file entries gives an empty stream.
            Return memStr
        End Using

    End Function

End Class
