' Handles summary attachments: reading, listing, saving, editing the description, deleting and
' copying. Each operation is routed by application. The Profissional app works on the
' DocumentosSumariosProfissional table through ImagensService, while other apps delegate to
' EnsinoBasico.SumariosAnexosService or the DocumentosSumario table. For Profissional, summaries
' that share a SumarioAulasConjuntas key form a joint-lesson group. GetIdsSumariosAulaConjunta
' expands one summary id into that group, and saves, description edits and deletes are propagated
' to the matching attachment copies of every summary in it. For other apps the joint-lesson key is
' a string supplied by the caller and stored on the attachment row.
Imports InovarDal

Namespace GLOBAL_
Public Class SumariosAnexosService

    Public Shared Function GetAnexo(ByVal app As MilaLia.Core.Shared.AppItem, ByVal idAnexo As Integer) As Byte()
        ' Only Profissional reads from the professional table; every other app value goes to the
        ' basic-education service.
        If (app = MilaLia.Core.Shared.AppItem.Profissional) Then
            GetAnexo = GetAnexoProfissional(idAnexo)
        Else
            GetAnexo = EnsinoBasico.SumariosAnexosService.GetAnexo(idAnexo)
        End If
    End Function

    Public Shared Function GetAnexoProfissional(ByVal idAnexo As Integer) As Byte()
        ' Loads the attachment row by primary key and returns its stored file bytes.
        Dim anexo As New GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional(idAnexo)
        GetAnexoProfissional = anexo.Documento
    End Function

    Public Shared Function GetAnexoAlunos(ByVal idAnexo As Integer) As Byte()
        ' Always uses the basic-education service, whatever app the caller belongs to.
        Return EnsinoBasico.SumariosAnexosService.GetAnexo(idAnexo)
    End Function

    Public Shared Function GetAnexosSumario(ByVal app As MilaLia.Core.Shared.AppItem, ByVal idSumario As Integer, keyAulasConj As String) As Generic.List(Of DALDTOs.Anexo)
        If (app = MilaLia.Core.Shared.AppItem.Profissional) Then
            GetAnexosSumario = GetAnexosSumarioProfissional(idSumario)
        Else
            ' keyAulasConj is used only on this branch; the professional listing filters by
            ' summary id alone.
            GetAnexosSumario = EnsinoBasico.SumariosAnexosService.GetAnexos(idSumario, keyAulasConj)
        End If
    End Function

    Public Shared Function GetAnexosSumarioProfissional(ByVal idSumario As Integer) As Generic.List(Of DALDTOs.Anexo)
        ' The key and file-name columns are aliased to IdAnexo and Nome for the typed mapping into
        ' Anexo, and the results are sorted by file name.
        Return GalmelioDal.DALIMAGENS.DB.Select(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Pk_DocumentoSumarioProfissional + " IdAnexo",
                                              GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.NomeFicheiro + " Nome",
                                              GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Descricao).
                                          From(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Schema).
                                          Where(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).IsEqualTo(idSumario).
                                              OrderAsc(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.NomeFicheiro).
                                          ExecuteTypedList(Of DALDTOs.Anexo)
    End Function

    Public Shared Function GetAnexosBulk(ByVal app As MilaLia.Core.Shared.AppItem, ByVal idsSumario As Generic.List(Of Integer), keysAulasConjuntas As List(Of String), tipoSumario As DALDTOs.TipoSumarioEnum) As Generic.List(Of DALDTOs.SumarioRecurso)
        GetAnexosBulk = New Generic.List(Of DALDTOs.SumarioRecurso)

        ' ver1 and ver2 record which filters are usable; when both the id list and the key list
        ' are null or empty, the method returns an empty list without querying.
        Dim ver1 = (idsSumario IsNot Nothing AndAlso idsSumario.Any)
        Dim ver2 = (keysAulasConjuntas IsNot Nothing AndAlso keysAulasConjuntas.Any)

        If ver1 OrElse ver2 Then
            ' The app is stored as its integer value on each returned record.
            Dim sApp = CInt(app)

            If (app = MilaLia.Core.Shared.AppItem.Profissional) Then
                ' The professional table is filtered only by summary ids, so a call with
                ' joint-lesson keys but no ids returns an empty list.
                If ver1 Then
                    Dim dt = GalmelioDal.DALIMAGENS.DB.Select(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Pk_DocumentoSumarioProfissional + " IdAnexo",
                                              GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.NomeFicheiro + " Nome",
                                              GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Descricao,
                                              GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).
                                          From(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Schema).
                        Where(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).In(idsSumario).
                        ExecuteDataSet.Tables(0)

                    ' DataRows.Try supplies 0 or an empty string when a column value is missing,
                    ' and the aliased names IdAnexo and Nome are read here.
                    For Each row As Data.DataRow In dt.Rows

                        GetAnexosBulk.Add(New DALDTOs.SumarioRecurso With {
                                          .Id = MilaLia.Core.Extensions.Data.DataRows.Try(row, "IdAnexo", 0),
                                          .IdSumario = MilaLia.Core.Extensions.Data.DataRows.Try(row, GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario, 0),
                                          .TipoSumario = tipoSumario,
                                          .App = sApp,
                                          .NomeFicheiro = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "Nome", ""),
                                          .Descricao = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Descricao, ""),
                                          .TipoRecurso = DALDTOs.TipoRecursoEnum.Documento})
                    Next
                End If
            Else
                ' The joint-lesson key column is also selected, so each record can report which
                ' group it came from through IdAulasConjuntas.
                Dim q = GalmelioDal.DALIMAGENS.DB.Select(GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.Pk_DocumentoSumario + " IdAnexo",
                                              GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.NomeFicheiro + " Nome",
                                              GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.Descricao,
                                              GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.Fk_Sumario,
                                              GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.SumarioAulasConjuntas).
                                    From(GalmelioDal.DALIMAGENS.DocumentosSumario.Schema)
                ' With both filters present, the conditions are joined by OR. For example, ids {5}
                ' and keys {"k"} return the attachments of summary 5 plus every attachment stored
                ' under key k.
                If ver1 AndAlso ver2 Then
                    q.Where(GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.Fk_Sumario).In(idsSumario).
                                Or(GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.SumarioAulasConjuntas).In(keysAulasConjuntas)
                ElseIf ver2 Then
                    q.Where(GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.SumarioAulasConjuntas).In(keysAulasConjuntas)
                Else
                    ' Reached only when ver1 alone holds, because the outer check guarantees at
                    ' least one filter.
                    q.Where(GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.Fk_Sumario).In(idsSumario)
                End If

                For Each row As Data.DataRow In q.ExecuteDataSet.Tables(0).Rows
                    GetAnexosBulk.Add(New DALDTOs.SumarioRecurso With {
                                        .Id = MilaLia.Core.Extensions.Data.DataRows.Try(row, "IdAnexo", 0),
                                        .IdSumario = MilaLia.Core.Extensions.Data.DataRows.Try(row, GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.Fk_Sumario, 0),
                                        .TipoSumario = tipoSumario,
                                        .App = sApp,
                                        .NomeFicheiro = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, "Nome", ""),
                                        .Descricao = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.Descricao, ""),
                                        .TipoRecurso = DALDTOs.TipoRecursoEnum.Documento,
                                        .IdAulasConjuntas = MilaLia.Core.Extensions.Data.DataRows.Try(Of String)(row, GalmelioDal.DALIMAGENS.DocumentosSumario.Columns.SumarioAulasConjuntas, "")
                           }
                    )
                Next
            End If
        End If
    End Function

    Public Shared Function GetIdsAnexosByNomeProfissional(idsSumarios As List(Of Integer), nomeFicheiro As String) As List(Of Integer)
        ' Returns the distinct ids of professional attachments with exactly this file name among
        ' the given summaries, which is how copies of one file are found across a joint-lesson
        ' group.
        Return MilaLia.Core.Extensions.Data.DataTables.Distinct(Of Integer)(
            GalmelioDal.DALIMAGENS.DB.Select(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Pk_DocumentoSumarioProfissional + " IdAnexo").From(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Schema).
                                   Where(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).In(idsSumarios).
                                   And(GalmelioDal.DALIMAGENS.DocumentosSumariosProfissional.Columns.NomeFicheiro).IsEqualTo(nomeFicheiro).
                                   ExecuteDataSet.Tables(0)
        )
    End Function

    Public Shared Function SaveAnexo(ByVal app As MilaLia.Core.Shared.AppItem, ByVal idSumario As Integer, ByVal nomeFicheiro As String, ByVal descricao As String, ByVal content As Byte(),
                                     keyAulasConjuntas As String, userIP As String) As Integer
        ' Returns the id of the newly created attachment; for non-Profissional apps, a null
        ' description is replaced by an empty string.
        If (app = MilaLia.Core.Shared.AppItem.Profissional) Then
            SaveAnexo = SaveAnexoProfissional(idSumario, nomeFicheiro, descricao, content, userIP)
        Else
            SaveAnexo = EnsinoBasico.SumariosAnexosService.SaveAnexo(0, idSumario, nomeFicheiro, If(descricao, ""), content, keyAulasConjuntas)
        End If
    End Function

    ''' <summary>
    ''' Writes one copy of the file for each summary in the joint-lesson group and returns the id
    ''' created for the requested summary. For example, group {10, 11, 12} with idSumario 11 inserts
    ''' three rows and returns the id of the second. If the group did not contain idSumario, the
    ''' result would stay 0.
    ''' </summary>
    Private Shared Function SaveAnexoProfissional(ByVal idSumario As Integer, ByVal nomeFicheiro As String, ByVal descricao As String, ByVal content As Byte(), userIP As String) As Integer
        Dim idsSumarios = GetIdsSumariosAulaConjunta(idSumario)
        Dim imageService As New BriteRix.DAL.ImagensService
        Dim idToReturn = 0

        For Each idSumarioAConjunta In idsSumarios
            Dim idAnexo = imageService.GravaDocumentoSumario(0, idSumarioAConjunta, nomeFicheiro, If(descricao, ""), content, userIP)
            If idSumarioAConjunta = idSumario Then idToReturn = idAnexo
        Next

        Return idToReturn
    End Function

    Public Shared Sub UpdateDescricaoAnexo(ByVal app As MilaLia.Core.Shared.AppItem, ByVal idSumario As Integer, ByVal id As Integer, nomeFicheiro As String, ByVal descricao As String, userIP As String)
        If (app = MilaLia.Core.Shared.AppItem.Profissional) Then
            Dim idsSumarios = GetIdsSumariosAulaConjunta(idSumario)
            Dim service = New BriteRix.DAL.ImagensService
            ' In a real group, copies are found by file name, so the given id is not used and
            ' every attachment with that name in the group gets the new description.
            If idsSumarios.Count > 1 Then
                For Each idAnexo In GetIdsAnexosByNomeProfissional(idsSumarios, nomeFicheiro)
                    service.GravaDescricaoSumario(idAnexo, descricao, userIP)
                Next
            Else
                ' For a single summary, only the attachment identified by id is updated.
                service.GravaDescricaoSumario(id, descricao, userIP)
            End If
        Else
            EnsinoBasico.SumariosAnexosService.UpdateDescricaoAnexo(id, descricao)
        End If
    End Sub

    Public Shared Sub DeleteAnexo(ByVal app As MilaLia.Core.Shared.AppItem, ByVal idSumario As Integer, id As Integer, nomeFicheiro As String, descricao As String, userIP As String)
        If (app = MilaLia.Core.Shared.AppItem.Profissional) Then
            Dim idsSumarios = GetIdsSumariosAulaConjunta(idSumario)
            Dim service = New BriteRix.DAL.ImagensService
            ' For a group, the copies to remove in the other summaries are chosen by file name,
            ' identical content and position; a single summary skips directly to deleting id.
            If idsSumarios.Count > 1 Then
                Dim toDelete = DALIMAGENS.DB.Select(DALIMAGENS.DocumentosSumariosProfissional.Columns.Pk_DocumentoSumarioProfissional,
                                             DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario,
                                             DALIMAGENS.DocumentosSumariosProfissional.Columns.Documento).
                                            From(DALIMAGENS.DocumentosSumariosProfissional.Schema).
                                            Where(DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario).
                                            In(idsSumarios).
                                            And(DALIMAGENS.DocumentosSumariosProfissional.Columns.NomeFicheiro).
                                            IsEqualTo(nomeFicheiro).
                                            ExecuteDataSet.Tables(0).Rows.Cast(Of Data.DataRow) _
                                            .Select(Function(r) New With {
                                                        .Id = MilaLia.Core.Extensions.Data.DataRows.Try(r, DALIMAGENS.DocumentosSumariosProfissional.Columns.Pk_DocumentoSumarioProfissional, 0),
                                                        .IdSumario = MilaLia.Core.Extensions.Data.DataRows.Try(r, DALIMAGENS.DocumentosSumariosProfissional.Columns.Fk_Sumario, 0),
                                                        .Documento = TryCast(r(DALIMAGENS.DocumentosSumariosProfissional.Columns.Documento), Byte())
                                                    } _
                                            ).ToList
                ' old is the attachment being deleted. If it is not among the name matches or has
                ' no content, no other summary's copy is removed.
                Dim old = toDelete.FirstOrDefault(Function(x) x.Id = id)
                If old IsNot Nothing AndAlso old.Documento IsNot Nothing Then
                    ' Compares the bytes element by element, so copies that share a name but
                    ' differ in content are not treated as the same file.
                    Dim filtered = toDelete.Where(Function(x) x.Documento IsNot Nothing AndAlso x.Documento.SequenceEqual(old.Documento))
                    Dim ordered = filtered.OrderBy(Function(x) x.Id).ToList
                    ' index is the position of id among identical files in its own summary,
                    ' ordered by Id. For example, summary 10 holding identical files 3 and 7 gives
                    ' index 1 when deleting 7.
                    Dim index = ordered.Where(Function(x) x.IdSumario = old.IdSumario).ToList.FindIndex(Function(x) x.Id = id)
                    For Each anexosOutroSumario In ordered.Where(Function(x) x.IdSumario <> old.IdSumario).GroupBy(Function(x) x.IdSumario)
                        ' Deletes the copy at the same position in each other summary. If that
                        ' summary has fewer copies, ElementAtOrDefault yields Nothing and the last
                        ' copy is removed instead.
                        service.ApagaDocumentoSumario(If(anexosOutroSumario.ElementAtOrDefault(index), anexosOutroSumario.Last).Id)
                    Next
                End If
            End If
            ' The requested attachment is always deleted, after any copies in other summaries of
            ' the group.
            service.ApagaDocumentoSumario(id)
        Else
            EnsinoBasico.SumariosAnexosService.DeleteAnexo(id)
        End If
    End Sub

    Public Shared Function CopiarAnexo(ByVal app As MilaLia.Core.Shared.AppItem, ByVal idOriginal As Integer, ByVal idSumarioDestino As Integer, keyAulasConjuntasDestino As String, userIP As String) As Integer
        ' Copying targets one destination summary only; the professional branch does not spread
        ' the copy across the destination's joint-lesson group.
        If (app = MilaLia.Core.Shared.AppItem.Profissional) Then
            Dim anexo As New DALIMAGENS.DocumentosSumariosProfissional(idOriginal)

            ' IsNew after loading by id means no such attachment exists, and 0 is returned as the
            ' "nothing copied" value.
            If anexo.IsNew Then
                Return 0
            End If

            Dim item As New BriteRix.DAL.ImagensService
            Return item.GravaDocumentoSumario(0, idSumarioDestino, anexo.NomeFicheiro, anexo.Descricao, anexo.Documento, userIP)
        Else
            Dim anexo = New DALIMAGENS.DocumentosSumario(idOriginal)
            If anexo.IsNew Then
                Return 0
            End If
            ' Clearing the primary key and marking the entity new makes Save insert a fresh row
            ' instead of overwriting the original. Only the summary and joint-lesson key are
            ' changed before saving.
            anexo.Pk_DocumentoSumario = 0
            anexo.MarkNew()
            anexo.Fk_Sumario = idSumarioDestino
            anexo.SumarioAulasConjuntas = keyAulasConjuntasDestino
            anexo.Save(userIP)
            ' The key assigned by the insert is read back after Save.
            Return (anexo.Pk_DocumentoSumario)
        End If
    End Function

    ''' <summary>
    ''' Returns the ids of every ProfessorSumario row sharing this summary's SumarioAulasConjuntas
    ''' key.
    ''' </summary>
    Public Shared Function GetIdsSumariosAulaConjunta(idSumario As Integer) As List(Of Integer)
        Dim SumarioAulasConjuntas = BriteRix.DAL.DB.Select(BriteRix.DAL.ProfessorSumario.Columns.SumarioAulasConjuntas).From(BriteRix.DAL.ProfessorSumario.Schema).
                                    Where(BriteRix.DAL.ProfessorSumario.Columns.Pk_ProfessorSumario).IsEqualTo(idSumario).
                                    ExecuteScalar(Of String)
        ' A blank key means the summary is not part of a joint lesson, so the list holds just
        ' idSumario.
        If String.IsNullOrWhiteSpace(SumarioAulasConjuntas) Then Return New List(Of Integer) From {idSumario}
        Dim idsSumario = MilaLia.Core.Extensions.Data.DataTables.ColumnAsList(Of Integer)(BriteRix.DAL.DB.Select(BriteRix.DAL.ProfessorSumario.Columns.Pk_ProfessorSumario).From(BriteRix.DAL.ProfessorSumario.Schema).
                            Where(BriteRix.DAL.ProfessorSumario.Columns.SumarioAulasConjuntas).IsEqualTo(SumarioAulasConjuntas).
                            ExecuteDataSet.Tables(0))

        ' Falling back to idSumario guarantees at least one element, so callers can treat Count >
        ' 1 as a real group and loop without checking for empty.
        If idsSumario Is Nothing OrElse Not idsSumario.Any Then Return New List(Of Integer) From {idSumario}

        Return idsSumario
    End Function

End Class
End Namespace
