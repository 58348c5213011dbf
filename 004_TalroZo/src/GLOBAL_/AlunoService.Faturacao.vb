Imports InovarDal
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace GLOBAL_
    Partial Public Class AlunoService

        ''' <summary>The student's identification record; an empty (new) record when the key has none.</summary>
        Public Function DaDadosAlunoPeloPK(pkAluno As Integer) As IdentAluno
            ' The parent lookups below go through this call. A key without a record therefore
            ' gives an empty record instead of an error.
            Return New IdentAluno(pkAluno)
        End Function

        ''' <summary>The father's name, contacts, NIF and address as the student's identification keeps them.</summary>
        Public Function DaDadosPaiAluno(pkAluno As Integer) As DTODadosPaiOuMae
            ' Each call loads the identification again, so asking for both father and mother reads
            ' the record twice.
            Dim a As IdentAluno = DaDadosAlunoPeloPK(pkAluno)
            ' The text fields are turned from Nothing into "", so callers get empty strings for
            ' missing data. NFiscal is copied as it is.
            Return New DTODadosPaiOuMae With {.Nome = If(a.Pai, ""), .Telemovel = If(a.Telemovel_Pai, ""), .Email = If(a.Email_Pai, ""),
                                              .NFiscal = a.NFiscalPAI, .Residencia = If(a.MoradaPai, ""), .CP4 = If(a.CP4Pai, ""),
                                              .CP3 = If(a.CP3Pai, ""), .CPLocalidade = If(a.CPLocalidadePai, "")}
        End Function

        ''' <summary>The mother's, as DaDadosPaiAluno.</summary>
        Public Function DaDadosMaeAluno(pkAluno As Integer) As DTODadosPaiOuMae
            ' Same mapping as the father's, using the mother's columns of the same record.
            Dim a As IdentAluno = DaDadosAlunoPeloPK(pkAluno)
            Return New DTODadosPaiOuMae With {.Nome = If(a.Mae, ""), .Telemovel = If(a.Telemovel_Mae, ""), .Email = If(a.Email_Mae, ""),
                                              .NFiscal = a.NFiscalMAE, .Residencia = If(a.MoradaMae, ""), .CP4 = If(a.CP4Mae, ""),
                                              .CP3 = If(a.CP3Mae, ""), .CPLocalidade = If(a.CPLocalidadeMae, "")}
        End Function

        ''' <summary>
        ''' The students enrolled in a class of the school year, by application: basic and secondary
        ''' (EnsinoBasico) and, with temProfissional, the vocational courses (Profissional).
        ''' </summary>
        Public Shared Function GetPKAlunosByApp(temProfissional As Boolean, anoLetivo As Integer) As Dictionary(Of AppItem, List(Of Integer))
            Dim res As New Dictionary(Of AppItem, List(Of Integer))
            ' DISTINCT lists each student once even with several enrolments in classes of that
            ' year. The alias FK_Aluno gives this query and the vocational one the same column
            ' name to read.
            Dim tReg As DataTable = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " FK_Aluno") _
                .From(DALENSINOBASICO.Matricula.Schema) _
                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                .ExecuteDataSet.Tables(0)
            ' The EnsinoBasico key is always set, even to an empty list. A null student id becomes
            ' 0 through Try.
            res(AppItem.EnsinoBasico) = tReg.Rows.Cast(Of DataRow).Select(Function(r) r.Try("FK_Aluno", 0)).ToList()
            ' Without temProfissional the Profissional key is never added, so callers must check
            ' for it before reading it.
            If temProfissional Then
                ' The class, and so its school year, is reached through OfertaCurricular.Fk_Turma.
                ' The student is reached through the enrolment line that points at the turn offer.
                Dim tProf As DataTable = BriteRix.DAL.DB.Select("DISTINCT " & BriteRix.DAL.Matricula.Columns.Fk_Aluno & " FK_Aluno") _
                    .From(BriteRix.DAL.OfertaTurno.Schema) _
                    .InnerJoin(BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn) _
                    .InnerJoin(BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn, BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn) _
                    .InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn) _
                    .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, BriteRix.DAL.OfertaCurricular.Fk_TurmaColumn) _
                    .Where(BriteRix.DAL.Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                    .ExecuteDataSet.Tables(0)
                ' A student enrolled in both applications appears in both lists, because nothing
                ' removes duplicates across the two keys.
                res(AppItem.Profissional) = tProf.Rows.Cast(Of DataRow).Select(Function(r) r.Try("FK_Aluno", 0)).ToList()
            End If
            Return res
        End Function

    End Class
End Namespace
