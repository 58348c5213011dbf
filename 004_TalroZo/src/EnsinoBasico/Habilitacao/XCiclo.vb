' Reads, saves and deletes a student's per-level habilitation headers (Habilitaco) and their grade
' rows (HabilitacoesNota). GetLevelIDs lists the levels a student has records for. GetHabilitation
' returns one level's header and grades as DTOs. SaveHabilitation upserts the header, reconciles
' the grade rows by key or by discipline and name, renumbers Ordem, logs through
' HabilitacoesLogService and deletes rows that were not resubmitted.
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports even = SubSonic


Namespace EnsinoBasico.HabilitacaoAluno
Public Class XCiclo

    ''' <summary>
    ''' The rows are ordered by AnoLectivo before DataTables.Distinct removes repeated levels,
    ''' because a student can have several headers on the same level.
    ''' </summary>
    Public Function GetLevelIDs(studentID As Integer) As List(Of Integer)
        Using dt = DB.Select($"{Habilitaco.Columns.Fk_NivelEnsino} FK_NivelEnsino").
            From(Habilitaco.Schema).
            Where(Habilitaco.Columns.Fk_Aluno).IsEqualTo(studentID).
            OrderAsc(Habilitaco.Columns.AnoLectivo).ExecuteDataSet.Tables(0)
            Return DataTables.Distinct(dt, "FK_NivelEnsino")
        End Using
    End Function

    Public Function GetHabilitation(studentID As Integer, levelID As Integer) As DTO.DTOHabilitacaoXCiclo
        Dim info = DB.Select.From(Habilitaco.Schema).Where(Habilitaco.Columns.Fk_Aluno).IsEqualTo(studentID).
            And(Habilitaco.Columns.Fk_NivelEnsino).IsEqualTo(levelID).ExecuteSingle(Of DTO.DTOHabilitacaoXCiclo)
        ' When there is no header for this student and level, a blank DTO carrying both IDs is
        ' returned so the caller can fill it and save it.
        If info Is Nothing Then
            info = New DTO.DTOHabilitacaoXCiclo With {
              .Fk_Aluno = studentID,
              .Fk_NivelEnsino = levelID
          }
        End If

        ' The grade rows are loaded by the header key and returned as typed DTOs without any
        ' ordering.
        Dim disciplines As List(Of DTO.DTOHabilitacaoXCicloNota) = DB.Select.From(HabilitacoesNota.Schema).Where(HabilitacoesNota.Columns.Fk_Habilitacoes).In(info.Pk_Habilitacoes).ExecuteTypedList(Of DTO.DTOHabilitacaoXCicloNota)()
        info.Disciplinas = disciplines
        Return info
    End Function

    ''' <summary>
    ''' The header and its grade rows are logged under one key before deletion. The header is
    ''' deleted by key and the rows by foreign key.
    ''' </summary>
    Public Sub DeleteHabilitation(id As Integer, user As String, ip As String)
        Dim log = New LogService(user, ip)
        Dim lstHabilitacao = New Habilitaco(id)
        Dim lstHabilitacaoNota As HabilitacoesNotaCollection = New HabilitacoesNotaCollection().Where(HabilitacoesNota.Columns.Fk_Habilitacoes, id).Load()
        log.SetLog("1542F0C1-510B-4B4E-B63D-6D2B76D7C549", lstHabilitacao)
        log.SetLog("1542F0C1-510B-4B4E-B63D-6D2B76D7C549", lstHabilitacaoNota)

        even.ActiveRecord(Of Habilitaco).Delete(id)
        even.ActiveRecord(Of HabilitacoesNota).Delete(HabilitacoesNota.Columns.Fk_Habilitacoes, id)
    End Sub
    ''' <summary>
    ''' Deletes one grade row after logging it, without renumbering the remaining rows.
    ''' </summary>
    Public Sub DeleteDiscipline(id As Integer, user As String, ip As String)
        Dim log = New LogService(user, ip)
        log.SetLog("22E3DC24-BC74-4933-900B-4A4E36F0FB51", New HabilitacoesNota(id))
        even.ActiveRecord(Of HabilitacoesNota).Delete(id)
    End Sub

    Public Function SaveHabilitation(hab As DTO.DTOHabilitacaoXCiclo, user As String, ip As String) As Integer
        Dim habilitation = New Habilitaco(hab.Pk_Habilitacoes)
        habilitation.Fk_Aluno = hab.Fk_Aluno
        habilitation.Fk_NivelEnsino = hab.Fk_NivelEnsino
        habilitation.Fk_Curso = hab.Fk_Curso
        habilitation.Curso = hab.Curso
        habilitation.AnoLectivo = hab.AnoLectivo
        habilitation.RegistoManual = True
        ' A date with year 1900 or earlier, such as an unset DateTime with year 1, is stored as no
        ' date.
        If hab.DataDiploma.Year > 1900 Then habilitation.DataDiploma = hab.DataDiploma Else habilitation.DataDiplomaHasValue = False

        habilitation.Save(UtilService.BuildBySubSonic(user, ip, 50))
        Dim discAdd As HabilitacoesNotaCollection = New HabilitacoesNotaCollection
        Dim existsHabil As HabilitacoesNotaCollection = New HabilitacoesNotaCollection().Where(HabilitacoesNota.Columns.Fk_Habilitacoes, habilitation.Pk_Habilitacoes).Load()
        For Each disc As DTO.DTOHabilitacaoXCicloNota In hab.Disciplinas
            Dim discHabil = New HabilitacoesNota(disc.Pk_HabilitacoesNotas)
            Dim idDisc = disc.Fk_Disciplina
            Dim DiscName = disc.Disciplina

            ' A new submitted row is matched to an existing row with the same discipline key and
            ' case-insensitive name, so it updates instead of duplicating.
            Dim existsDisc = existsHabil.Where(Function(x) (x.Fk_Disciplina = idDisc) AndAlso (x.Disciplina.ToLower = DiscName.ToLower))
            If discHabil.IsNew AndAlso existsDisc.Count > 0 Then
                discHabil = existsDisc.First
            End If
            discHabil.Fk_Habilitacoes = habilitation.Pk_Habilitacoes
            discHabil.Fk_Disciplina = disc.Fk_Disciplina
            discHabil.Disciplina = disc.Disciplina
            discHabil.Nota = disc.Nota
            discHabil.NotaExame = disc.NotaExame
            discHabil.RegistoManual = True
            discHabil.Ordem = discAdd.Count + 1
            discAdd.Add(discHabil)
        Next
        discAdd.SaveAll(UtilService.BuildBySubSonic(user, ip, 50))

        ' Logging happens after the grade rows are saved and before the stale rows are deleted,
        ' and it runs on every save, inserts included.
        HabilitacoesLogService.GravaLogXCiclo(habilitation, discAdd, user, ip)

        ' Rows of this header that were not resubmitted are deleted, but an empty submission
        ' leaves the existing rows as they are.
        If discAdd.Count > 0 Then
            DB.Delete.From(HabilitacoesNota.Schema).
                Where(HabilitacoesNota.Columns.Fk_Habilitacoes).IsEqualTo(habilitation.Pk_Habilitacoes).And(HabilitacoesNota.Columns.Pk_HabilitacoesNotas).NotIn(discAdd.Select(Function(x) x.Pk_HabilitacoesNotas)).Execute()
        End If
        Return habilitation.Pk_Habilitacoes
    End Function

End Class
End Namespace
