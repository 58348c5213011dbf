Imports InovarDal
Imports InovarDal.ImagensOrmModel
Imports ServiceStack.OrmLite

Namespace EMAIL
    Partial Public Class EmailEnviadoService

        ''' <summary>
        ''' Deletes the attachments of the e-mails: their stored files (FileManagerService), their link rows, and the
        ''' older shared attachment rows no remaining link uses.
        ''' </summary>
        Public Shared Sub ApagarAnexos(idsEmails As List(Of Integer))
            ' Nothing or an empty list returns before any connection is opened.
            If idsEmails Is Nothing OrElse idsEmails.Count = 0 Then Return
            Using db = ImagensDataConnection.DBFactory.OpenDbConnection()
                ' Duplicate ids are dropped so that no e-mail's link rows are read twice or queued
                ' twice for deletion.
                Dim ids = idsEmails.Distinct().ToList()
                Dim rows As New List(Of EmailEnviadoAnexoPorEmail)
                For Each idEmail In ids
                    rows.AddRange(db.Select(Of EmailEnviadoAnexoPorEmail)(Function(x) x.FK_EmailEnviado = idEmail))
                Next
                If rows.Count = 0 Then Return
                ' The stored files go first. Only link rows with FK_FileRelation set have a file
                ' in FileManagerService.
                FileManagerService.DeleteFiles(rows.Where(Function(r) r.FK_FileRelation.HasValue).Select(Function(r) r.FK_FileRelation.Value))
                ' Shared attachment ids are gathered before their link rows are deleted; a value
                ' of 0 or below means the row has no shared attachment.
                Dim antigos = rows.Select(Function(r) r.FK_EmailEnviadoAnexo).Where(Function(x) x > 0).Distinct().ToList()
                db.DeleteByIds(Of EmailEnviadoAnexoPorEmail)(rows.Select(Function(r) r.Id).ToList())
                For Each idAntigo In antigos
                    ' Checked after the deletion, so a shared row still linked to another e-mail
                    ' is kept.
                    Dim emUso = db.Select(Of EmailEnviadoAnexoPorEmail)(Function(x) x.FK_EmailEnviadoAnexo = idAntigo).Any()
                    If Not emUso Then MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.Imagens, "DELETE FROM EmailEnviadoAnexosComuns WHERE PK_EmailEnviadoAnexo = @id", MilaLia.Core.SQL.Parameter("id", idAntigo))
                Next
            End Using
        End Sub

    End Class
End Namespace
