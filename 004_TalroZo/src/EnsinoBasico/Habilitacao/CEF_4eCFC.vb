' Reads, saves and deletes a student's CEF type 4/CFC habilitation header and its per-discipline
' grade rows, and maps them between the data-layer records and the DTO types. GetHabilitation
' loads the header by student and its grade rows in Ordem order. It can also give each row a
' curriculum category and a summed workload from the course's curricular matrix. SaveHabilitation
' writes the header first so that its key exists, then upserts the grade rows under that key and
' removes rows that were not resubmitted. The deletes log a snapshot through LogService before
' removing anything.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports even = SubSonic
Imports TalroZo.EnsinoBasico.Habilitacao.DTO

Namespace EnsinoBasico.HabilitacaoAluno
Public Class CEF_4eCFC

    ''' <summary>
    ''' The header is looked up by Fk_Aluno. fkAno is used only when comCargaHoraria is True, so
    ''' with the defaults no workload query runs and every CargaHoraria is 0.
    ''' </summary>
    Public Function GetHabilitation(studentID As Integer, Optional fkAno As Integer = 0, Optional comCargaHoraria As Boolean = False) As DTO.CEF_4eCFC
        Dim discs = New List(Of DTO.CEF_4eCFCNota)
        Dim _util = New GLOBAL_.UtilService
        Dim habilitation = New HabilitacoesCEFTipo4eCFC(HabilitacoesCEFTipo4eCFC.Columns.Fk_Aluno, studentID)
        Dim disciplines As HabilitacoesCEFTipo4eCFCNotaCollection = New HabilitacoesCEFTipo4eCFCNotaCollection().Where(HabilitacoesCEFTipo4eCFCNota.Columns.Fk_HabilitacoesCEFTipo4eCFC, habilitation.Pk_HabilitacoesCEFTipo4eCFC).OrderByAsc(Habilitacoes3CicloNotasCEF.Columns.Ordem).Load()
        Dim dt As DataTable = Nothing
        ' The category table is queried only when the header has a course. Otherwise dt stays
        ' Nothing and every discipline gets an empty Categoria. DISTINCT collapses repeated matrix
        ' rows for the same discipline, name and category.
        If habilitation.Fk_Curso > 0 Then
            dt = DALENSINOBASICO.DB.Select($"DISTINCT {DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina} Pk_Disciplina", $"{DALENSINOBASICO.Disciplina.Columns.NomeExtenso} NomeExtenso", $"{DALENSINOBASICO.MatrizCurricular.Columns.Categoria} Categoria").
                From(DALENSINOBASICO.MatrizCurricular.Schema).
                InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(habilitation.Fk_Curso).
                                                       ExecuteDataSet.Tables.Item(0)
        End If
        For Each disc In disciplines
            Dim second As DataRow() = Nothing
            If dt IsNot Nothing Then
                ' A matrix discipline matches by key or by full name, so a manually typed row
                ' whose Fk_Disciplina differs can still get a category by name. Single quotes are
                ' doubled because DataTable.Select takes quoted string literals: a name like
                ' O'Neil becomes 'O''Neil'.
                second = dt.Select($"Pk_Disciplina = {disc.Fk_Disciplina} OR NomeExtenso = '{Replace(disc.Disciplina, "'", "''")}'")
            End If
            Dim categoria As String = ""
            If second IsNot Nothing Then
                ' When several matrix rows match, for example the same name under two keys, the
                ' first row's Categoria is used.
                If second.Count > 0 Then categoria = DataRows.Try(second.First, "Categoria")
            End If

            Dim cHoraria As Double = 0
            If comCargaHoraria Then
                ' One query runs per discipline. It sums CargaHoraria over the distribution rows
                ' for this discipline and year, counting only matrix rows with a non-empty
                ' category and a positive workload. It is not limited to the header's course. For
                ' example, rows of 30 and 45 hours give 75.
                cHoraria += DALENSINOBASICO.DB.Select($"SUM({DistribuicaoCurricular.Columns.CargaHoraria}) AS CargaHoraria").From(DistribuicaoCurricular.Schema).
                                                               InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).
                                                               InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn).
                                                               Where(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(fkAno).
                                                               And(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).IsEqualTo(disc.Fk_Disciplina).
                                                               And(MatrizCurricular.Columns.Categoria).IsNotEqualTo("").
                                                               And(DistribuicaoCurricular.CargaHorariaColumn.QualifiedName).IsGreaterThan(0).ExecuteScalar(Of Double)()

            End If

            discs.Add(New DTO.CEF_4eCFCNota With {
                      .PK_HabilitacaoNota = disc.Pk_HabilitacoesCEFTipo4eCFCNotas,
                      .FK_Habilitacao = habilitation.Pk_HabilitacoesCEFTipo4eCFC,
                      .FK_Disciplina = disc.Fk_Disciplina,
                      .Disciplina = disc.Disciplina,
                      .Nota = disc.Nota,
                      .NotaExame = disc.NotaExame,
                      .Categoria = categoria,
                      .Ordem = disc.Ordem,
                      .RegistoManual = disc.RegistoManual,
                      .CargaHoraria = cHoraria
                  })
        Next

        ' Dates become zero-padded day/month/year text, which SaveHabilitation later reads back
        ' with IsDate and CDate.
        Return New DTO.CEF_4eCFC With {
            .Curso = habilitation.Curso,
            .DataConclusao = habilitation.DataConclusao.To_ddmmyyyy_ZeroPadded,
            .DataDiploma = habilitation.DataDiploma.To_ddmmyyyy_ZeroPadded,
            .Disciplinas = discs,
            .ECT = habilitation.Ect,
            .FK_Aluno = studentID,
            .FK_Curso = habilitation.Fk_Curso,
            .FK_NivelEnsino = habilitation.Fk_NivelEnsino,
            .MediaCientifica = habilitation.MediaCientifica,
            .MediaSociocultural = habilitation.MediaSociocultural,
            .MediaTecnologica = habilitation.MediaTecnologica,
            .PAF = habilitation.Paf,
            .PK_Habilitacao = habilitation.Pk_HabilitacoesCEFTipo4eCFC,
            .RegistoManual = habilitation.RegistoManual,
            .Livro = habilitation.Livro,
            .Folha = habilitation.Folha,
            .NumeroDocumentoDiploma = habilitation.NumeroDocumentoDiploma,
            .CodigoDocumentoDiploma = habilitation.CodigoDocumentoDiploma,
            .PasseJovemDiploma = habilitation.PasseJovemDiploma,
            .NumeroDocumentoCertificado = habilitation.NumeroDocumentoCertificado,
            .CodigoDocumentoCertificado = habilitation.CodigoDocumentoCertificado,
            .PasseJovemCertificado = habilitation.PasseJovemCertificado,
            .AreasExperienciasDesenvolvidasPIT = habilitation.AreaExperienciasDesenvolvidasPIT,
            .LinkDiploma = habilitation.LinkDiploma,
            .LinkCertificado = habilitation.LinkCertificado,
            .CertificadoDiplomaDL54 = habilitation.CertificadoDiplomaDL54
        }
    End Function

    ''' <summary>
    ''' Always fills CargaHoraria for the given school year.
    ''' </summary>
    Public Function GetHabilitationComCargaHoraria(studentID As Integer, fkAno As Integer) As DTO.CEF_4eCFC
        Return GetHabilitation(studentID, fkAno, True)
    End Function

    ''' <summary>
    ''' Snapshots of the header and all of its grade rows are logged under the same key before the
    ''' delete, so the log keeps data that is gone afterwards. The header is deleted by its key and
    ''' the grade rows by their foreign key.
    ''' </summary>
    Public Sub DeleteHabilitation(id As Integer, user As String, ip As String)
        Dim log = New LogService(user, ip)
        Dim lstHabilitacao = New HabilitacoesCEFTipo4eCFC(id)
        Dim lstHabilitacaoNota As HabilitacoesCEFTipo4eCFCNotaCollection = New HabilitacoesCEFTipo4eCFCNotaCollection().Where(HabilitacoesCEFTipo4eCFCNota.Columns.Fk_HabilitacoesCEFTipo4eCFC, id).Load()
        log.SetLog("CFE6C3E9-6174-4580-930B-2EB3F8DBD151", lstHabilitacao)
        log.SetLog("CFE6C3E9-6174-4580-930B-2EB3F8DBD151", lstHabilitacaoNota)

        even.ActiveRecord(Of HabilitacoesCEFTipo4eCFC).Delete(id)
        even.ActiveRecord(Of HabilitacoesCEFTipo4eCFCNota).Delete(HabilitacoesCEFTipo4eCFCNota.Columns.Fk_HabilitacoesCEFTipo4eCFC, id)
    End Sub
    ''' <summary>
    ''' Removes a single grade row after logging it. The header's other rows keep their Ordem
    ''' values, which can leave gaps until the next save renumbers them.
    ''' </summary>
    Public Sub DeleteDiscipline(id As Integer, user As String, ip As String)
        Dim log = New LogService(user, ip)
        log.SetLog("7EDED6B8-2ED2-4896-9081-A1A70D8E9968", New HabilitacoesCEFTipo4eCFCNota(id))
        even.ActiveRecord(Of HabilitacoesCEFTipo4eCFCNota).Delete(id)
    End Sub

    ''' <summary>
    ''' Creates or updates the header from the DTO, reconciles its grade rows and returns the header
    ''' key.
    ''' </summary>
    Public Function SaveHabilitation(hab As DTO.CEF_4eCFC, user As String, ip As String) As Integer
        Dim habilitation = New HabilitacoesCEFTipo4eCFC(hab.PK_Habilitacao)
        ' Empty or unparsable date text clears the stored date instead of raising an error.
        If IsDate(hab.DataDiploma) Then habilitation.DataDiploma = CDate(hab.DataDiploma) Else habilitation.DataDiplomaHasValue = False
        If IsDate(hab.DataConclusao) Then habilitation.DataConclusao = CDate(hab.DataConclusao) Else habilitation.DataConclusaoHasValue = False
        habilitation.Ect = hab.ECT
        habilitation.Paf = hab.PAF
        habilitation.Fk_Aluno = hab.FK_Aluno
        habilitation.Fk_Curso = hab.FK_Curso
        habilitation.Curso = hab.Curso
        habilitation.MediaCientifica = hab.MediaCientifica
        habilitation.MediaSociocultural = hab.MediaSociocultural
        habilitation.MediaTecnologica = hab.MediaTecnologica
        ' Every save through this method marks the header as manually registered.
        habilitation.RegistoManual = True
        habilitation.Livro = hab.Livro
        habilitation.Folha = hab.Folha
        habilitation.NumeroDocumentoDiploma = hab.NumeroDocumentoDiploma
        habilitation.CodigoDocumentoDiploma = hab.CodigoDocumentoDiploma
        habilitation.PasseJovemDiploma = hab.PasseJovemDiploma
        habilitation.NumeroDocumentoCertificado = hab.NumeroDocumentoCertificado
        habilitation.CodigoDocumentoCertificado = hab.CodigoDocumentoCertificado
        habilitation.PasseJovemCertificado = hab.PasseJovemCertificado
        habilitation.AreaExperienciasDesenvolvidasPIT = hab.AreasExperienciasDesenvolvidasPIT

        habilitation.LinkDiploma = hab.LinkDiploma
        habilitation.LinkCertificado = hab.LinkCertificado

        habilitation.CertificadoDiplomaDL54 = hab.CertificadoDiplomaDL54

        ' Save ends the new state, so IsNew is read first. The update log below then fires only
        ' for records that already existed.
        Dim wasNew As Boolean = habilitation.IsNew
        habilitation.Save(UtilService.BuildBySubSonic(user, ip, 50))
        ' The update is logged only when the record already existed before Save.
        If Not wasNew Then
            Dim log = New LogService(user, ip)
            log.SetLog("db9e7a74-8de2-4b9d-8410-5b38cfc22b5a", habilitation)
        End If


        Dim discAdd As HabilitacoesCEFTipo4eCFCNotaCollection = New HabilitacoesCEFTipo4eCFCNotaCollection
        ' The existing rows are loaded after Save so that a newly inserted header already has its
        ' key.
        Dim existsHabil As HabilitacoesCEFTipo4eCFCNotaCollection = New HabilitacoesCEFTipo4eCFCNotaCollection().Where(HabilitacoesCEFTipo4eCFCNota.Columns.Fk_HabilitacoesCEFTipo4eCFC, habilitation.Pk_HabilitacoesCEFTipo4eCFC).Load()
        For Each disc As DTO.CEF_4eCFCNota In hab.Disciplinas
            Dim discHabil = New HabilitacoesCEFTipo4eCFCNota(disc.PK_HabilitacaoNota)
            Dim idDisc = disc.FK_Disciplina
            Dim DiscName = disc.Disciplina

            ' A submitted row with no known key is matched to an existing row with the same
            ' discipline key and the same name, ignoring case. Resubmitting a discipline therefore
            ' updates its row instead of adding a duplicate.
            Dim existsDisc = existsHabil.Where(Function(x) (x.Fk_Disciplina = idDisc) AndAlso (x.Disciplina.ToLower = DiscName.ToLower))
            If discHabil.IsNew AndAlso existsDisc.Count > 0 Then
                discHabil = existsDisc.First
            End If
            discHabil.Fk_HabilitacoesCEFTipo4eCFC = habilitation.Pk_HabilitacoesCEFTipo4eCFC
            discHabil.Fk_Disciplina = disc.FK_Disciplina
            discHabil.Disciplina = disc.Disciplina
            discHabil.Nota = disc.Nota
            discHabil.NotaExame = disc.NotaExame
            discHabil.RegistoManual = True
            ' Ordem is renumbered 1..n in submission order, and any incoming Ordem is ignored.
            ' Three submitted disciplines get 1, 2 and 3.
            discHabil.Ordem = discAdd.Count + 1
            discAdd.Add(discHabil)
        Next
        discAdd.SaveAll(UtilService.BuildBySubSonic(user, ip, 50))
        ' Rows of this header whose key is not among the saved ones are deleted, so the stored set
        ' mirrors the submission. With an empty Disciplinas list the guard skips the delete and
        ' the existing rows stay.
        If discAdd.Count > 0 Then
            DALIDENT.DB.Delete.From(HabilitacoesCEFTipo4eCFCNota.Schema).
                Where(HabilitacoesCEFTipo4eCFCNota.Columns.Fk_HabilitacoesCEFTipo4eCFC).IsEqualTo(habilitation.Pk_HabilitacoesCEFTipo4eCFC).And(HabilitacoesCEFTipo4eCFCNota.Columns.Pk_HabilitacoesCEFTipo4eCFCNotas).NotIn(discAdd.Select(Function(x) x.Pk_HabilitacoesCEFTipo4eCFCNotas)).Execute()
        End If
        Return habilitation.Pk_HabilitacoesCEFTipo4eCFC
    End Function

End Class
End Namespace
