Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
    Partial Public Class ImpressoesService

        ''' <summary>The student's photograph as stored (the images database's record of the student); Nothing when there is none.</summary>
        Public Function DaFotoAluno(pkAluno As Integer) As Byte()
            ' The record is looked up by its Fk_Aluno column, so the photo is read from the images
            ' database's record for that student.
            Dim imagem As New InovarDal.DALIMAGENS.Imagem(InovarDal.DALIMAGENS.Imagem.Columns.Fk_Aluno, pkAluno)
            ' A lookup that matches no stored record leaves the object new, and then Nothing is
            ' returned instead of the ImagemX bytes.
            If imagem.IsNew Then Return Nothing
            Return imagem.ImagemX
        End Function

        ''' <summary>
        ''' The first-cycle part of the record of assessments (EB012), printed apart: one row per
        ''' subject of each first-cycle enrolment of the student up to the school year, with the
        ''' period's grade (the third period's for earlier years) and the subject's absences in the
        ''' year; with faltasPorMatricula the absences are the enrolment's totals, on every row of
        ''' the enrolment.
        ''' </summary>
        Public Function ImprimeSubRelatorioEB012(pkAluno As Integer, periodo As Integer, anoLectivo As Integer, faltasPorMatricula As Boolean) As DataTable
            ' The first three columns are integers, so enrolment, school year and subject order
            ' keep numeric values. Every printed column is text, including the absence counts.
            Dim res As New DataTable
            For Each c In {"PK_Matricula", "AnoLectivo", "Ordem"}
                res.Columns.Add(c, GetType(Integer))
            Next
            For Each c In {"AnoLetivo", "Ano", "Turma", "Disciplina", "Avaliacao", "DescricaoAvaliacao", "FaltasJustificadas", "FaltasInjustificadas"}
                res.Columns.Add(c, GetType(String))
            Next

            ' This maps each first-cycle school-year id to its designation, with Nothing turned
            ' into "". The keys filter the query below, and the values print in the Ano column.
            Dim anosPriCiclo = New InovarDal.DALIDENT.NomeAnoEscolarCollection().
                Where(InovarDal.DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, CInt(GLOBAL_.NivelEnsino.PriCiclo)).Load().
                ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(x) If(x.Designacao, ""))
            ' With no first-cycle years the query would have nothing to match, so the empty but
            ' fully shaped table is returned.
            If anosPriCiclo.Count = 0 Then Return res

            ' This builds one row per enrolment line of the student, in first-cycle classes of
            ' years up to anoLectivo, for subjects shown on the mark sheet. A line missing any
            ' link in the inner-join chain is dropped. The ordering by school year, then
            ' curricular order, is the order of the printed rows.
            Dim dt = DB.Select(Matricula.Pk_MatriculaColumn.QualifiedName & " Pk_Matricula", Turma.AnoLectivoColumn.QualifiedName & " AnoLectivo",
                               Turma.Fk_AnoColumn.QualifiedName & " Fk_Ano", Turma.DesignacaoColumn.QualifiedName & " Turma",
                               LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " Pk_LinhaMatricula", Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina",
                               MatrizCurricular.OrdemColumn.QualifiedName & " Ordem").
                From(Matricula.Schema).
                InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).
                InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
                Where(Matricula.Fk_AlunoColumn).IsEqualTo(pkAluno).
                And(Turma.AnoLectivoColumn).IsLessThanOrEqualTo(anoLectivo).
                And(Turma.Fk_AnoColumn).In(anosPriCiclo.Keys.ToList()).
                And(MatrizCurricular.MostraDisciplinaNaPautaColumn).IsNotEqualTo(0).
                OrderAsc(Turma.AnoLectivoColumn.QualifiedName, MatrizCurricular.OrdemColumn.QualifiedName).
                ExecuteDataSet().Tables(0)
            If dt.Rows.Count = 0 Then Return res

            ' Grades are loaded once for all lines. When a line has several grade records, only
            ' the first one loaded is kept.
            Dim idsLinhas = dt.Distinct(Of Integer)("Pk_LinhaMatricula").ToList()
            Dim notas = New LinhaMatriculaNotaCollection().Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula, SubSonic.Comparison.In, idsLinhas).Load().
                GroupBy(Function(x) x.Fk_LinhaMatricula).ToDictionary(Function(g) g.Key, Function(g) g.First())
            ' Each absence record counts as one, grouped by line and type. The query covers all of
            ' the student's enrolments, with no school-year limit. The student id is passed as a
            ' parameter.
            Dim faltas = MilaLia.Core.SQL.Q(MilaLia.Core.Shared.BdItem.EnsinoBasico,
                "SELECT F." & MatriculaFaltum.Columns.Fk_LinhaMatricula & " Fk_LinhaMatricula, F." & MatriculaFaltum.Columns.Fk_TipoFalta & " Fk_TipoFalta, COUNT(*) Faltas" &
                " FROM " & MatriculaFaltum.Schema.TableName & " F JOIN " & LinhaMatricula.Schema.TableName & " L ON L." & LinhaMatricula.Columns.Pk_LinhaMatricula & " = F." & MatriculaFaltum.Columns.Fk_LinhaMatricula &
                " JOIN " & Matricula.Schema.TableName & " M ON M." & Matricula.Columns.Pk_Matricula & " = L." & LinhaMatricula.Columns.Fk_Matricula &
                " WHERE M." & Matricula.Columns.Fk_Aluno & " = @aluno" &
                " GROUP BY F." & MatriculaFaltum.Columns.Fk_LinhaMatricula & ", F." & MatriculaFaltum.Columns.Fk_TipoFalta,
                MilaLia.Core.SQL.Parameter("aluno", pkAluno)).Rows.Cast(Of DataRow)().ToList()
            ' This sums the counts of one absence type over the given lines; lines without rows
            ' add 0.
            Dim contaLinhas = Function(linhas As IEnumerable(Of Integer), tipo As TipoFaltaEnum) faltas.Where(Function(f) linhas.Contains(f.Try("Fk_LinhaMatricula", 0)) AndAlso f.Try("Fk_TipoFalta", 0) = CInt(tipo)).Sum(Function(f) f.Try("Faltas", 0))

            For Each r As DataRow In dt.Rows
                Dim idLinha = r.Try("Pk_LinhaMatricula", 0)
                Dim idMatricula = r.Try("Pk_Matricula", 0)
                Dim ano = r.Try("AnoLectivo", 0)
                ' Earlier school years always show the third period. For example, with periodo 1,
                ' an earlier-year row reads Nota3P while a current-year row reads Nota1P. Any
                ' periodo other than 1 or 2 also falls to the third period.
                Dim p = If(ano < anoLectivo, 3, periodo)
                Dim nota As LinhaMatriculaNota = Nothing
                notas.TryGetValue(idLinha, nota)
                Dim valor As String = "", descricao As String = ""
                ' A line without a grade record prints an empty grade and description.
                If nota IsNot Nothing Then
                    Select Case p
                        Case 1 : valor = nota.Nota1P : descricao = nota.Nota1PDescricao
                        Case 2 : valor = nota.Nota2P : descricao = nota.Nota2PDescricao
                        Case Else : valor = nota.Nota3P : descricao = nota.Nota3PDescricao
                    End Select
                End If
                Dim linhasFaltas As IEnumerable(Of Integer) = {idLinha}
                ' Only lines present in dt are gathered, so absences on subjects hidden from the
                ' mark sheet are not counted. Every row of the enrolment gets the same totals.
                If faltasPorMatricula Then linhasFaltas = dt.Rows.Cast(Of DataRow)().Where(Function(x) x.Try("Pk_Matricula", 0) = idMatricula).Select(Function(x) x.Try("Pk_LinhaMatricula", 0)).ToList()

                ' Values are positional and must follow the column declaration order. A school
                ' year n prints as "n/n+1", and an unknown Fk_Ano prints "".
                res.Rows.Add(idMatricula, ano, r.Try("Ordem", 0), ano & "/" & (ano + 1), anosPriCiclo.Try(r.Try("Fk_Ano", 0), ""), r.Try("Turma", ""),
                             r.Try("Disciplina", ""), If(valor, ""), If(descricao, ""),
                             contaLinhas(linhasFaltas, TipoFaltaEnum.FJ).ToString(), contaLinhas(linhasFaltas, TipoFaltaEnum.FI).ToString())
            Next
            res.AcceptChanges()
            Return res
        End Function

    End Class
End Namespace
