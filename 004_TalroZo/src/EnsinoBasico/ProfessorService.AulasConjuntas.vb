Imports InovarDal

Namespace EnsinoBasico

    Partial Public Class ProfessorService

        ''' <summary>
        ''' Deletes one joint-lessons group row (GrupoAulasConjunta) and separates the summaries of its offer row: the
        ''' teacher's summaries on that shift (also those given as a substitute for it, and the non-integrated ones) lose
        ''' their joint-lessons key and stand alone again (""). The deletion is logged with the teacher, class and subject.
        ''' An unknown group does nothing.
        ''' </summary>
        Public Sub ApagaGrupoAulaConjuntaESeparaSumarios(pkGrupoAulasConjunta As Integer, user As String, ip As String)
            Dim grupo As New DALENSINOBASICO.GrupoAulasConjunta(pkGrupoAulasConjunta)
            ' IsNew means no row was loaded for that key, so an unknown group returns before any
            ' summary is touched or anything is logged.
            If grupo.IsNew Then Return

            ' The chain from offer to shift, curricular offer, matrix and class supplies the
            ' teacher and shift for the filters below and the class and subject for the log.
            Dim oferta As New DALENSINOBASICO.OfertaProfessor(grupo.Fk_OfertaProfessor)
            Dim turno As New DALENSINOBASICO.OfertaTurno(oferta.Fk_OfertaTurno)
            Dim curricular As New DALENSINOBASICO.OfertaCurricular(turno.Fk_OfertaCurricular)
            Dim matriz As New DALENSINOBASICO.MatrizCurricular(curricular.Fk_MatrizCurricular)
            Dim turma As New DALENSINOBASICO.Turma(curricular.Fk_Turma)
            ' The author string is built once and passed to every Save below.
            Dim quem As String = BriteRix.DAL.UtilService.BuildBy(user, ip, 50)

            ' The filter is on teacher and shift, not on the group, so every joint-lessons summary
            ' of this teacher on this shift is separated.
            Dim sumarios = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.ProfessorSumario.Schema) _
                           .Where(DALENSINOBASICO.ProfessorSumario.Columns.Fk_Professor).IsEqualTo(oferta.Fk_Professor) _
                           .And(DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurno).IsEqualTo(oferta.Fk_OfertaTurno) _
                           .And(DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas).IsNotEqualTo("") _
                           .ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSumarioCollection)()
            ' These are summaries where this teacher was the one substituted on this shift, which
            ' the first query does not reach.
            Dim sumariosSubs = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.ProfessorSumario.Schema) _
                           .Where(DALENSINOBASICO.ProfessorSumario.Columns.Fk_ProfessorQueFoiSubstituido).IsEqualTo(oferta.Fk_Professor) _
                           .And(DALENSINOBASICO.ProfessorSumario.Columns.Fk_OfertaTurnoDiscSubstituida).IsEqualTo(oferta.Fk_OfertaTurno) _
                           .And(DALENSINOBASICO.ProfessorSumario.Columns.SumarioAulasConjuntas).IsNotEqualTo("") _
                           .ExecuteAsCollection(Of DALENSINOBASICO.ProfessorSumarioCollection)()
            ' Concat runs both result sets through one loop, and each summary is saved on its own.
            For Each sumario In sumarios.Concat(sumariosSubs)
                sumario.SumarioAulasConjuntas = ""
                sumario.Save(quem)
            Next

            ' Non-integrated summaries are matched by the teacher to be substituted and the
            ' summary's shift, and they are cleared the same way.
            Dim naoIntegrados = DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.SumariosNaoIntegrado.Schema) _
                           .Where(DALENSINOBASICO.SumariosNaoIntegrado.Columns.Fk_ProfessorAQuemVaiSubstituir).IsEqualTo(oferta.Fk_Professor) _
                           .And(DALENSINOBASICO.SumariosNaoIntegrado.Columns.Fk_OfertaTurnoDoSumario).IsEqualTo(oferta.Fk_OfertaTurno) _
                           .And(DALENSINOBASICO.SumariosNaoIntegrado.Columns.SumarioAulasConjuntas).IsNotEqualTo("") _
                           .ExecuteAsCollection(Of DALENSINOBASICO.SumariosNaoIntegradoCollection)()
            For Each sumario In naoIntegrados
                sumario.SumarioAulasConjuntas = ""
                sumario.Save(quem)
            Next

            ' The group is deleted only after its summaries are cleared, so an exception in any
            ' Save above leaves the group in place.
            DALENSINOBASICO.GrupoAulasConjunta.Delete(pkGrupoAulasConjunta)

            ' The log records names as well as ids, which takes extra lookups for the teacher's
            ' name, the year's short name, the subject's full name and the option-group
            ' abbreviation.
            Dim log As New EnsinoBasico.Log.GrupoAulaConjuntaApagadoESeparaSumarios.DTO
            log.OProfessor.IdProfessor = oferta.Fk_Professor
            log.OProfessor.NomeProfessor = New DALIDENT.Professor(oferta.Fk_Professor).Nome
            log.ATurma.IdTurma = turma.Pk_Turma
            log.ATurma.aydm = turma.Designacao
            log.ATurma.Ano = New DALIDENT.NomeAnoEscolar(turma.Fk_Ano).NomeAbreviadoParaTurma
            log.ADisciplina.IdDisciplina = matriz.Fk_Disciplina
            log.ADisciplina.aydn = New DALENSINOBASICO.Disciplina(matriz.Fk_Disciplina).NomeExtenso
            log.ADisciplina.Turno = turno.Numero
            log.ADisciplina.GrupoOpcaoDisciplinar = New DALMISI.GrupoOpcaoDisciplinar(matriz.Fk_GrupoOpcaoDisciplinar).Abreviatura
            log.ADisciplina.Grupo = grupo.Grupo
            ' SetLog gets the raw user and ip rather than the combined author string used by the
            ' saves.
            Call New EnsinoBasico.Log.GrupoAulaConjuntaApagadoESeparaSumarios().SetLog(log, user, ip)
        End Sub

    End Class

End Namespace
