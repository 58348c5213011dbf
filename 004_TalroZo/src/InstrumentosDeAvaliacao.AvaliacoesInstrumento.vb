' Builds the per-student result rows for an assessment instrument, with one path for
' basic-education instruments and one for professional ones. The public entry picks the path from
' the instrument's origin application. Each path loads enrolment rows for the instrument's class
' and subject, optionally limited to given shift offers, and resolves student identities from
' them. It fetches the stored assessments once from the V3 API for the class, subject and the
' activity built from the instrument, then matches them to students in memory. The result has one
' row per identity key above zero, merging the first rubric-1 assessment with enrolment order and
' situation data.
Imports TalroZo.GLOBAL_
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports System.Data.SqlClient
Imports InovarDal.DALPROFISSIONAL
Imports InovarDal.DALPROFISSIONALDISTRIBUICAO
Imports InovarDal.DALMATRICULA
Imports TalroZo.EnsinoBasico
Imports InovarDal.DALMISI
Imports InovarDal.DALFIN
Imports SubSonic
Imports MilaLia.Avaliacoes.V3
Imports MilaLia.Core.Shared
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports ServiceStack.Text
Imports ServiceStack

Partial Public Class InstrumentosDeAvaliacao

#Region "Métodos privados"

    ''' <summary>
    ''' Professional instruments use the professional query only when
    ''' SubSistema.TemProfissional(False) is true, and otherwise yield an empty list instead of
    ''' falling through. Every other origin uses the student path.
    ''' </summary>
    Public Shared Function AvaliacoesInstrumentoInstrumento(
            instrumento As InstrumentoParaAvaliar,
            idsOfertaTurno As IEnumerable(Of Integer)
            ) As List(Of Resultados)

        If instrumento.AplicacaoOrigem = AppItem.Profissional Then
            If SubSistema.TemProfissional(False) Then
                Return AvaliacoesInstrumentoProfissional(instrumento, idsOfertaTurno)
            Else
                Return New List(Of Resultados)
            End If
        End If

        ' Any origin other than Profissional ends up here.
        Return AvaliacoesInstrumentoAlunos(instrumento, idsOfertaTurno)
    End Function

    ''' <summary>
    ''' Returns one row per student in the class/subject/group, with empty grade fields for students
    ''' who have no matching assessment.
    ''' </summary>
    Private Shared Function AvaliacoesInstrumentoAlunos(
                                instrumento As InstrumentoParaAvaliar,
                                idsOfertaTurno As IEnumerable(Of Integer)
                            ) As List(Of Resultados)
        Dim res = New List(Of Resultados)

        ' Aliases such as PK_Matricula, FK_Aluno, Fk_SituacaoDisciplina and TurmaDaDisciplinaId
        ' are the names read back from the rows later. Fk_AnoNaTurma keeps its column name and is
        ' read by that name. DISTINCT spans every selected column, so one student can still
        ' produce several rows, for example one per shift offer.
        Dim consulta = DB.Select(
            "DISTINCT " & Matricula.Columns.Pk_Matricula & " PK_Matricula",
            Matricula.Columns.Fk_Aluno & " FK_Aluno",
            LinhaMatricula.Columns.Fk_SituacaoMatricula & " Fk_SituacaoDisciplina",
            LinhaMatricula.Columns.DataSituacao & " DataSituacaoDisciplina",
            Matricula.Columns.Fk_SituacaoDaMatricula & " Fk_Situacao",
            Matricula.Columns.NumeroOrdemTurma & " Ordem",
            Matricula.Columns.DataSituacaoDaMatricula & " DataSituacao",
            OfertaCurricular.Fk_TurmaColumn.QualifiedName & " TurmaDaDisciplinaId",
            Matricula.Fk_TurmaColumn.QualifiedName & " TurmaDaMatriculaId",
            Matricula.Columns.Fk_AnoNaTurma
        ).From(Matricula.Schema).InnerJoin(
            LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn
        ).InnerJoin(
            OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn
        ).InnerJoin(
            OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn
        ).InnerJoin(
            MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn
        ).BuildSqlStatement()

        ' The filter is appended as text to the built statement. Class, subject and group are
        ' bound as parameters, while the matriculated-situation ids are inlined as CSV. The group
        ' is always filtered here, even when it is 0.
        consulta &= " WHERE " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @idTurma " &
                " AND " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = @idDisciplina " &
                " AND " & MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " = @idGrupo " &
                " AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " IN (" & New GLOBAL_.UtilService().GetSituacoesMatriculado().ToCsv() & ")"

        ' A null or empty id list leaves the query unrestricted by shift offer.
        If Not IsNothing(idsOfertaTurno) AndAlso idsOfertaTurno.Any() Then
            consulta &= " AND " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(idsOfertaTurno, "")
        End If

        ' Runs against the basic-education database with the three parameters named in the WHERE
        ' text.
        Dim dt = SQL.Q(
            BdItem.EnsinoBasico,
            consulta,
            SQL.Parameter("idTurma", instrumento.IDTurma),
            SQL.Parameter("idDisciplina", instrumento.IDDisciplina),
            SQL.Parameter("idGrupo", instrumento.IDGrupoOpcaoDisciplinar)
        )

        ' With no enrolment rows, the identity lookup and the API call are skipped.
        If dt.Rows.Count = 0 Then
            Return res
        End If

        Dim av = New MilaLia.Avaliacoes.V3.API("", AppItem.EnsinoBasico)

        ' The identity map is keyed by the distinct FK_Aluno values, and its Key becomes the
        ' student id in each result.
        Dim identAlunos = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct("FK_Aluno"))
        ' Both enrolment-level and subject-level situation ids go into the map, so whichever one
        ' is chosen at 136 can be resolved to an abbreviation.
        Dim situacoes = EnsinoBasico.UtilService.HashSituacao(dt.Distinct("Fk_Situacao").Concat(dt.Distinct("Fk_SituacaoDisciplina")))

        ' A single API call returns all assessments for the activity, which are then matched per
        ' student in memory.
        Dim avs = av.ListarAvaliacoesDaTurmaEDisciplinaEActividade(
            instrumento.IDTurma.ToString(),
            instrumento.IDDisciplina.ToString(),
            CreateAtividade(instrumento).ToJson()
        )

        For Each d In identAlunos.Where(Function(x) x.Key > 0)
            Dim notaId As Integer = 0
            Dim notaTexto As String = ""
            Dim mencao As String = ""
            Dim descricao As String = ""
            Dim faixaMaxima As Double = 0
            Dim faixaMinima As Double = 0
            Dim positiva As Boolean = False
            Dim aluno = d.Key
            Dim idAnoAluno As Integer = 0
            Dim numeroProcesso = d.Value.NumeroProcesso
            Dim ordem As Integer = 0
            Dim alunos = dt.Select("FK_Aluno = " & d.Value.Pk_IdentAluno)
            ' 1900-01-01 stays as the situation date when the student has no enrolment row.
            Dim dataSituacao As DateTime = New DateTime(1900, 1, 1)
            Dim fkSituacaoAluno As Integer = 1

            ' Only the first assessment for this student and rubric 1 is used, and any others are
            ' ignored.
            Dim a = avs.FirstOrDefault(Function(x) x.IsForStudentAndRubric(aluno, 1))
            If Not IsNothing(a) Then
                notaTexto = If(a.NotaValor Is Nothing, "", a.NotaValor)
                ' NotaDescricao holds a JSON Nota. When it yields Nothing, description, mention
                ' and positive keep their defaults while the grade text and range are still set.
                Dim n = a.NotaDescricao.FromJson(Of Nota)()
                If n IsNot Nothing Then
                    descricao = n.Descricao
                    mencao = n.Mencao
                    positiva = n.Positiva
                End If
                faixaMaxima = a.MaximoBase100
                faixaMinima = a.MinimoBase100
                notaId = a.Id
            End If

            ' Only the first matching row is read, even when DISTINCT left several for the
            ' student.
            If alunos.Length > 0 Then
                Dim matriculaId As Integer = alunos.First.Try("PK_Matricula", 0)
                ordem = alunos.First.Try("Ordem", 0)
                fkSituacaoAluno = alunos.First.Try("Fk_Situacao", 0)
                dataSituacao = alunos.First.Try("DataSituacao", dataSituacao)

                ' When SituacaoDisciplina accepts the enrolment situation, the subject-line
                ' situation and date replace it. A missing subject situation falls back to 1 and a
                ' missing date keeps the enrolment date.
                If SituacaoDisciplina(fkSituacaoAluno) Then
                    dataSituacao = alunos.First.Try("DataSituacaoDisciplina", dataSituacao)
                    fkSituacaoAluno = alunos.First.Try("Fk_SituacaoDisciplina", 1)
                End If

                'caso a turma da matricula e da distribuição sejam diferente verificar se é uma matrícula secundária
                'para existir a numeração
                Dim turmaDaDisciplinaId As Integer = alunos.First.Try("TurmaDaDisciplinaId", 0)
                Dim turmaDaMatriculaId As Integer = alunos.First.Try("TurmaDaMatriculaId", 0)

                ' Example: enrolment in class 10 with the subject offered in class 12. The order
                ' comes from the MatriculaSecundarioExtra row for that enrolment and class 12, or
                ' becomes 0 when there is none.
                If turmaDaDisciplinaId <> turmaDaMatriculaId Then
                    Dim matSecExtra = DB.Select().From(MatriculaSecundarioExtra.Schema) _
                        .Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(matriculaId) _
                        .And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(turmaDaDisciplinaId) _
                        .ExecuteSingle(Of MatriculaSecundarioExtra)

                    'Não tem numeração
                    ordem = 0
                    If Not IsNothing(matSecExtra) Then
                        ordem = matSecExtra.Numeracao
                    End If

                End If

                ' Read with the unaliased column name selected at 47.
                idAnoAluno = alunos.First.Try(Matricula.Columns.Fk_AnoNaTurma, 0)
            End If

            ' An unknown situation id gives an empty abbreviation instead of failing.
            Dim SituacaoAbreviaturaAluno = situacoes.Try(fkSituacaoAluno, New SituacaoMatricula With {.Abreviatura = ""}).Abreviatura

            ' Ordem and Numero both carry the same order value.
            res.Add(
                New Resultados() With {
                    .ID = notaId,
                    .IDInstrumentoAvaliar = instrumento.ID,
                    .InicioIntervaloMensaoBaseCem = faixaMinima,
                    .FimIntervaloMensaoBaseCem = faixaMaxima,
                    .IDAluno = aluno,
                    .Nota = notaTexto,
                    .Mencao = mencao,
                    .Descricao = descricao,
                    .Positiva = positiva,
                    .Ordem = ordem,
                    .Nome = d.Value.Nome,
                    .Processo = numeroProcesso,
                    .Numero = ordem,
                    .Situacao = SituacaoAbreviaturaAluno,
                    .DataSituacao = dataSituacao,
                    .IdAnoAluno = idAnoAluno
                }
            )
        Next

        ' The list follows the iteration order of the identity map.
        Return res
    End Function

    ''' <summary>
    ''' Same result shape as the student path, but built from module-level enrolment lines, and it
    ''' also reports the module grade.
    ''' </summary>
    Private Shared Function AvaliacoesInstrumentoProfissional(
                                instrumento As InstrumentoParaAvaliar,
                                pksOfertaTurno As IEnumerable(Of Integer)
                            ) As List(Of Resultados)
        Dim res = New List(Of Resultados)

        ' Returns empty for a missing instrument or a zero class or subject id.
        If IsNothing(instrumento) OrElse instrumento.IDTurma = 0 OrElse instrumento.IDDisciplina = 0 Then
            Return res
        End If

        ' Columns are not aliased, so rows are read back through the Columns names. The join
        ' through LinhaMatriculaModulo and DistribuicaoModulo limits rows to the instrument's
        ' module.
        Dim consulta = DB.Select(
            "DISTINCT " & BriteRix.DAL.Matricula.Columns.Pk_Matricula,
            BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma,
            BriteRix.DAL.Matricula.Columns.Fk_Aluno,
            BriteRix.DAL.Matricula.Columns.NumeroOrdemTurma,
            BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula,
            BriteRix.DAL.LinhaMatricula.Columns.DataSituacao,
            BriteRix.DAL.LinhaMatriculaModulo.Columns.Nota,
            BriteRix.DAL.LinhaMatriculaModulo.Columns.NotaPorEquivalencia,
            BriteRix.DAL.LinhaMatriculaModulo.Columns.DataNota,
            BriteRix.DAL.LinhaMatriculaModulo.Columns.Fk_SituacaoModulo,
            BriteRix.DAL.OfertaTurno.NumeroColumn.QualifiedName & " " & BriteRix.DAL.OfertaTurno.Columns.Numero
        ).From(BriteRix.DAL.Matricula.Schema).InnerJoin(
            BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn, BriteRix.DAL.Matricula.Pk_MatriculaColumn
        ).InnerJoin(
            BriteRix.DAL.LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, BriteRix.DAL.LinhaMatricula.Pk_LinhaMatriculaColumn
        ).InnerJoin(
            BriteRix.DAL.OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.LinhaMatricula.Fk_OfertaTurnoColumn
        ).InnerJoin(
            BriteRix.DAL.OfertaCurricular.Pk_OfertaCurricularColumn, BriteRix.DAL.OfertaTurno.Fk_OfertaCurricularColumn
        ).InnerJoin(
            BriteRix.DAL.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, BriteRix.DAL.OfertaCurricular.Fk_DistribuicaoCurricularColumn
        ).InnerJoin(
            BriteRix.DAL.MatrizCurricular.Pk_MatrizCurricularColumn, BriteRix.DAL.DistribuicaoCurricular.Fk_MatrizCurricularColumn
        ).InnerJoin(
            BriteRix.DAL.DistribuicaoModulo.Pk_DistribuicaoModuloColumn, BriteRix.DAL.LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn
        ).Where(BriteRix.DAL.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(instrumento.IDTurma) _
        .And(BriteRix.DAL.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(instrumento.IDDisciplina) _
        .And(BriteRix.DAL.DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(instrumento.IDModulo)

        ' Unlike the student path, a group id of 0 means no group filter.
        If instrumento.IDGrupoOpcaoDisciplinar <> 0 Then
            consulta = consulta.And(BriteRix.DAL.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(instrumento.IDGrupoOpcaoDisciplinar)
        End If

        ' Zero ids are dropped from the IN list. The filter is added only when HasItems reports
        ' ids other than 0.
        If pksOfertaTurno.HasItems(Function(x) x <> 0) Then
            consulta = consulta.And(BriteRix.DAL.OfertaTurno.Columns.Pk_OfertaTurno).In(pksOfertaTurno.Where(Function(x) x <> 0))
        End If

        ' The SubSonic query runs directly, and only its first table is used.
        Dim dt = consulta.ExecuteDataSet().Tables(0)

        If dt.Rows.Count = 0 Then
            Return res
        End If

        Dim identAlunos = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct(BriteRix.DAL.Matricula.Columns.Fk_Aluno))

        ' Situation values for argument 2 become an ID to Situacao dictionary.
        Dim situacoesRaw = (New BriteRix.DAL.MatriculaService().DaListaValoresSituacaoMatricula(2)) _
                            .ToDictionary(Of Integer, String)("ID", "Situacao")

        ' Key 0 maps to an empty string, so a situation read with the default 0 at 295 resolves
        ' without a lookup miss.
        situacoesRaw(0) = ""

        ' Same API as the student path, but for the Profissional application.
        Dim av = New MilaLia.Avaliacoes.V3.API("", AppItem.Profissional)

        Dim avs = av.ListarAvaliacoesDaTurmaEDisciplinaEActividade(
            instrumento.IDTurma.ToString(), instrumento.IDDisciplina.ToString(),
            CreateAtividade(instrumento).ToJson()
        )

        For Each d In identAlunos.Where(Function(x) x.Key > 0)
            Dim notaId As Integer = 0
            Dim notaTexto As String = ""
            Dim mencao As String = ""
            Dim descricao As String = ""
            Dim faixaMaxima As Double = 0
            Dim faixaMinima As Double = 0
            Dim positiva As Boolean = False
            Dim aluno = d.Key
            Dim numeroProcesso = d.Value.NumeroProcesso
            Dim ordem As Integer = 0
            Dim alunos = dt.Select(BriteRix.DAL.Matricula.Columns.Fk_Aluno & " = " & d.Value.Pk_IdentAluno)
            Dim dataSituacao As DateTime = New DateTime(1900, 1, 1)
            Dim fkSituacaoAluno As Integer = 1
            Dim abreviaturaAluno As String = ""

            ' Same matching rule as the student path: the first rubric-1 assessment for the
            ' student.
            Dim a = avs.FirstOrDefault(Function(x) x.IsForStudentAndRubric(aluno, 1))
            If Not IsNothing(a) Then
                notaTexto = If(a.NotaValor Is Nothing, "", a.NotaValor)
                Dim n = a.NotaDescricao.FromJson(Of Nota)()
                If n IsNot Nothing Then
                    descricao = n.Descricao
                    mencao = n.Mencao
                    positiva = n.Positiva
                End If
                faixaMaxima = a.MaximoBase100
                faixaMinima = a.MinimoBase100
                notaId = a.Id
            End If

            ' Module grade from LinhaMatriculaModulo.Nota, taken from the first row only and 0
            ' when absent.
            Dim avaliacaoAoMomento As Double = 0.0

            If alunos.Length > 0 Then
                Dim matriculaId = alunos.First.Try(BriteRix.DAL.Matricula.Columns.Pk_Matricula, 0)
                ordem = alunos.First.Try(BriteRix.DAL.Matricula.Columns.NumeroOrdemTurma, 0)
                avaliacaoAoMomento = alunos.First.Try(BriteRix.DAL.LinhaMatriculaModulo.Columns.Nota, 0.0)

                fkSituacaoAluno = alunos.First.Try(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0)
                dataSituacao = alunos.First.Try(BriteRix.DAL.LinhaMatricula.Columns.DataSituacao, dataSituacao)
                ' The abbreviation is looked up directly by situation id in the dictionary built
                ' at 246.
                abreviaturaAluno = situacoesRaw(fkSituacaoAluno)
            End If

            ' TemAvaliacaoAoMomento is true only for a nonzero module grade, so a stored grade of
            ' exactly 0 is reported as no grade. Ordem and Numero again share the order value.
            Dim resultado As New Resultados() With {
                    .ID = notaId,
                    .IDInstrumentoAvaliar = instrumento.ID,
                    .InicioIntervaloMensaoBaseCem = faixaMinima,
                    .FimIntervaloMensaoBaseCem = faixaMaxima,
                    .IDAluno = aluno,
                    .Nota = notaTexto,
                    .Mencao = mencao,
                    .Descricao = descricao,
                    .Positiva = positiva,
                    .Ordem = ordem,
                    .Nome = d.Value.Nome,
                    .Processo = numeroProcesso,
                    .Numero = ordem,
                    .Situacao = abreviaturaAluno,
                    .DataSituacao = dataSituacao,
                    .TemAvaliacaoAoMomento = If(avaliacaoAoMomento <> 0.0, True, False),
                    .AvaliacaoAoMomento = avaliacaoAoMomento.ToString()
                    }
            ' One row is added per identity key above zero.
            res.Add(resultado)
        Next

        ' Empty only when the query returned no rows or no identity key is above zero.
        Return res
    End Function

#End Region

End Class
