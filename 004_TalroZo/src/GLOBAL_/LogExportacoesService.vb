' Builds an export log row with the client IP, file name, task description and file bytes, and
' saves it under a user label set once in the constructor; DeleteLog removes rows by type text.
Imports System.IO
Imports MilaLia.Core.Extensions
Imports InovarDal.DALIMAGENS
Imports SubSonic

Namespace GLOBAL_
    Public Class LogExportacoesService
        Private _utilizador, _ip As String

        Public Sub New(utilizador As String, ip As String)
            ' The name is cut to 44 characters before the revision suffix is added, so a
            ' 50-character name becomes its first 44 characters plus " r" and the revision.
            _utilizador = Left(utilizador, 44)
            _utilizador &= " r" & My.Application.Info.Version.Revision

            _ip = ip
        End Sub

        Public Sub SetLog(task As TipoExportacao, fileName As String, ByVal file As Byte())
            Dim lg As LogExportaco = New LogExportaco()
            lg.EnderecoIP = _ip
            lg.NomeFicheiro = fileName
            lg.Tipo = task.GetDescription
            lg.Ficheiro = [file]
            lg.Save(_utilizador)
        End Sub

        Public Sub SetLog(task As TipoExportacao, fileName As String, fileURL As String)
            Dim lg As LogExportaco = New LogExportaco()
            lg.EnderecoIP = _ip
            lg.Tipo = task.GetDescription
            lg.NomeFicheiro = fileName
            ' An empty path stores no bytes, and so does Nothing, because VB string comparison
            ' treats it as "". Otherwise the whole file is read, and ReadAllBytes throws before
            ' Save if the file is absent.
            lg.Ficheiro = If(fileURL = "", Nothing, File.ReadAllBytes(fileURL))
            lg.Save(_utilizador)
        End Sub

        Public Sub DeleteLog(task As String)
            ' Tipo must match exactly, so pass the description text that SetLog stored, not the
            ' enum value.
            LogExportaco.Delete(LogExportaco.Columns.Tipo, task)
        End Sub
    End Class
End Namespace
