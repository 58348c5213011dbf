Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace DAL
    Partial Public Class ApoiosService

        ' The support files still running, as the teachers' basic-education support lists take them (EstadoFicha).
        Private Shared ReadOnly EstadosEmApoio As String() = {"em apoio", "Em Apoio"}

        ''' <summary>
        ''' The students in individual support with the teacher in the school year (A_FichaAlunoApoio in support), one
        ''' entry per support file, with the student's class of that year. anoCurricular123 names the class as the
        ''' curricular-year form of TurmaService.DaNomeDaTurma does.
        ''' </summary>
        Public Function DaListaAulasApoio(pkProfessor As Integer, anoLectivo As Integer, anoCurricular123 As Boolean) As List(Of DTOAlunoEmApoio)
            Dim lista As New List(Of DTOAlunoEmApoio)
            Dim fichas = DB.Select().From(FichaAlunoApoio.Schema) _
                .Where(FichaAlunoApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkProfessor) _
                .And(FichaAlunoApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .And(FichaAlunoApoio.Columns.EstadoFicha).In(EstadosEmApoio) _
                .ExecuteAsCollection(Of FichaAlunoApoioCollection)()
            Dim alunoService As New AlunoService
            Dim turmaService As New TurmaService
            For Each f As FichaAlunoApoio In fichas
                Dim aluno As New DALIDENT.IdentAluno(f.Fk_Aluno)
                Dim idTurma As Integer = alunoService.DaIDTurmaAluno(f.Fk_Aluno, anoLectivo)
                lista.Add(New DTOAlunoEmApoio(f.Pk_FichaAlunoApoio, aluno.NumeroProcesso, f.Fk_Aluno, aluno.Nome, f.Fk_ProfessorApoio, f.Fk_Disciplina,
                                              New Disciplina(f.Fk_Disciplina).NomeExtenso, f.Grupo, True, "", idTurma,
                                              If(idTurma > 0, turmaService.DaNomeDaTurma(idTurma, anoCurricular123), ""), 0, 0,
                                              If(f.AceiteEmHasValue, f.AceiteEm.ToString("dd-MM-yyyy"), ""), 0))
            Next
            Return lista.OrderBy(Function(x) x.Disciplina).ThenBy(Function(x) x.Grupo).ThenBy(Function(x) x.Nome_Aluno).ToList()
        End Function

        ''' <summary>The subjects and groups of the teacher's individual supports in the school year (files in support).</summary>
        Public Function DaListaDisciplinasAulasApoioIndividuaisProfessor(pkProfessor As Integer, anoLectivo As Integer) As List(Of DTODisciplinaGrupoApoio)
            Dim dt = DB.Select("DISTINCT " & FichaAlunoApoio.Columns.Fk_Disciplina, FichaAlunoApoio.Columns.Grupo).From(FichaAlunoApoio.Schema) _
                .Where(FichaAlunoApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkProfessor) _
                .And(FichaAlunoApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .And(FichaAlunoApoio.Columns.EstadoFicha).In(EstadosEmApoio) _
                .ExecuteDataSet().Tables(0)
            Dim lista As New List(Of DTODisciplinaGrupoApoio)
            For Each r As DataRow In dt.Rows
                Dim idDisciplina As Integer = r.Try(FichaAlunoApoio.Columns.Fk_Disciplina, 0)
                lista.Add(New DTODisciplinaGrupoApoio With {.idDisciplina = idDisciplina, .disciplina = New Disciplina(idDisciplina).NomeExtenso, .grupo = r.Try(Of String)(FichaAlunoApoio.Columns.Grupo, "")})
            Next
            Return lista
        End Function

        ''' <summary>
        ''' The students of the teacher's support group in the subject and year, each with the absence recorded for
        ''' them in the summary given (type 0 when none), for marking absences.
        ''' </summary>
        Public Function DaListaAlunosEmApoioIndividuaisParaFalta(pkDisciplina As Integer, pkProfessor As Integer, grupo As String, anoLectivo As Integer, idSumarioApoio As Integer) As List(Of DTOSumarioFaltaApoio)
            Dim lista As New List(Of DTOSumarioFaltaApoio)
            Dim fichas = DB.Select().From(FichaAlunoApoio.Schema) _
                .Where(FichaAlunoApoio.Columns.Fk_ProfessorApoio).IsEqualTo(pkProfessor) _
                .And(FichaAlunoApoio.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                .And(FichaAlunoApoio.Columns.Grupo).IsEqualTo(grupo) _
                .And(FichaAlunoApoio.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .ExecuteAsCollection(Of FichaAlunoApoioCollection)()
            If fichas.Count = 0 Then Return lista

            Dim faltas As New Dictionary(Of Integer, SumarioFaltaApoioIndividual)
            If idSumarioApoio > 0 Then
                For Each f As SumarioFaltaApoioIndividual In DB.Select().From(SumarioFaltaApoioIndividual.Schema) _
                        .Where(SumarioFaltaApoioIndividual.Columns.Fk_SumarioApoio).IsEqualTo(idSumarioApoio) _
                        .ExecuteAsCollection(Of SumarioFaltaApoioIndividualCollection)()
                    faltas(f.Fk_Aluno) = f
                Next
            End If

            Dim vistos As New HashSet(Of Integer)
            For Each ficha As FichaAlunoApoio In fichas
                If Not vistos.Add(ficha.Fk_Aluno) Then Continue For
                Dim aluno As New DALIDENT.IdentAluno(ficha.Fk_Aluno)
                Dim falta As SumarioFaltaApoioIndividual = Nothing
                faltas.TryGetValue(ficha.Fk_Aluno, falta)
                If falta IsNot Nothing Then
                    lista.Add(New DTOSumarioFaltaApoio(falta.Pk_SumarioFaltaApoioIndividual, ficha.Fk_Aluno, aluno.Nome, falta.Fk_TipoFalta, falta.Fk_Disciplina, falta.DataFalta,
                                                       idSumarioApoio, 0, "", "", "", ficha.TerminadoEmHasValue))
                Else
                    lista.Add(New DTOSumarioFaltaApoio(0, ficha.Fk_Aluno, aluno.Nome, 0, pkDisciplina, Now.Date, idSumarioApoio, 0, "", "", "", ficha.TerminadoEmHasValue))
                End If
            Next
            Return lista.OrderBy(Function(x) x.Nome).ToList()
        End Function

        ''' <summary>
        ''' Whether a support summary of the teacher, subject and group may be recorded on the day at the lesson time:
        ''' no other summary of that group is recorded then.
        ''' </summary>
        Public Function VerificaSePodeGravarSumariosApoioIndividuais(data As Date, fkTempoLectivo As Integer, grupo As String, pkProfessor As Integer, pkDisciplina As Integer) As Boolean
            Dim n = DB.Select(SumarioApoioIndividual.Columns.Pk_SumarioApoioIndividual).From(SumarioApoioIndividual.Schema) _
                .Where(SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                .And(SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                .And(SumarioApoioIndividual.Columns.Grupo).IsEqualTo(grupo) _
                .And(SumarioApoioIndividual.Columns.Fk_TempoLectivo).IsEqualTo(fkTempoLectivo) _
                .And(SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(data.Date, data.Date.AddDays(1).AddTicks(-1)) _
                .ExecuteDataSet().Tables(0).Rows.Count
            Return n = 0
        End Function

        ''' <summary>
        ''' Records a support-lesson summary (new when Pk_SumarioApoio is 0). A numbered summary given number 0 takes the
        ''' next number of its teacher, subject and group; an unnumbered one keeps the reason given (idMotivo), and
        ''' numCanceladaAdmin marks its numbering as cancelled by the management. Returns the summary's id.
        ''' </summary>
        Public Function GravaSumarioAulaApoioIndividuais(sumario As DTOSumarioApoioIndividual, user As String, idMotivo As Integer, numCanceladaAdmin As Boolean) As Integer
            Dim m As New SumarioApoioIndividual(sumario.Pk_SumarioApoio)
            m.DataSumario = sumario.DataSumario.Date
            m.Fk_TempoLectivo = sumario.Fk_TempoLectivo
            m.DescricaoSumario = sumario.DescricaoSumario
            m.Fk_Disciplina = sumario.Fk_Disciplina
            m.Fk_Professor = sumario.Fk_Professor
            m.Grupo = sumario.Grupo

            Dim numero As Integer = sumario.NumeroSumario
            If numero = 0 AndAlso Not sumario.SemNumeracao AndAlso idMotivo = 0 Then
                Dim maior = DB.Select(SumarioApoioIndividual.Columns.NumeroSumario).From(SumarioApoioIndividual.Schema) _
                    .Where(SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(sumario.Fk_Professor) _
                    .And(SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(sumario.Fk_Disciplina) _
                    .And(SumarioApoioIndividual.Columns.Grupo).IsEqualTo(sumario.Grupo) _
                    .ExecuteDataSet().Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) r.Try(SumarioApoioIndividual.Columns.NumeroSumario, 0)).DefaultIfEmpty(0).Max()
                numero = maior + 1
            End If
            m.NumeroSumario = If(sumario.SemNumeracao, 0, numero)
            m.DataGravacao = Now
            m.SemNumeracao = sumario.SemNumeracao
            m.NumeracaoCanceladaPelaGestao = numCanceladaAdmin
            m.Save(user)

            If m.SemNumeracao Then
                If idMotivo > 0 Then
                    Dim motivo As New SumarioApoioIndividualMotivoNaoNumerado(SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario, m.Pk_SumarioApoioIndividual)
                    motivo.Fk_Sumario = m.Pk_SumarioApoioIndividual
                    motivo.Fk_Motivo = idMotivo
                    motivo.Save(user)
                End If
            Else
                SubSonic.ActiveRecord(Of SumarioApoioIndividualMotivoNaoNumerado).Delete(SumarioApoioIndividualMotivoNaoNumerado.Columns.Fk_Sumario, m.Pk_SumarioApoioIndividual)
            End If
            Return m.Pk_SumarioApoioIndividual
        End Function

        ''' <summary>
        ''' Renumbers from 1, in date order, the numbered support summaries of the teacher, subject and group between the
        ''' dates; the unnumbered ones (by the teacher or by the management) keep no number and take none.
        ''' </summary>
        Public Sub GravaNumeracaoSumariosApoioindividual(pkProfessor As Integer, pkDisciplina As Integer, grupo As String, dataInicio As Date, dataFim As Date)
            Dim sumarios = DB.Select().From(SumarioApoioIndividual.Schema) _
                .Where(SumarioApoioIndividual.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
                .And(SumarioApoioIndividual.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                .And(SumarioApoioIndividual.Columns.Grupo).IsEqualTo(grupo) _
                .And(SumarioApoioIndividual.Columns.DataSumario).IsBetweenAnd(dataInicio.Date, dataFim.Date.AddDays(1).AddTicks(-1)) _
                .OrderAsc(SumarioApoioIndividual.Columns.DataSumario, SumarioApoioIndividual.Columns.Fk_TempoLectivo) _
                .ExecuteAsCollection(Of SumarioApoioIndividualCollection)()
            Dim n As Integer = 0
            For Each s As SumarioApoioIndividual In sumarios
                If s.SemNumeracao OrElse s.NumeracaoCanceladaPelaGestao Then Continue For
                n += 1
                If s.NumeroSumario <> n Then
                    s.NumeroSumario = n
                    s.Save()
                End If
            Next
        End Sub

    End Class
End Namespace
