Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico
    Partial Public Class AnaliseService

        ' The reads below work on the chart rows of DaAvaliacoesDoAnoLectivo (ArmazenamentoDadosAvaliacoesGrafico:
        ' FK_Ano, PK_Turma, FK_Disciplina, FK_Escola, AnoLectivo, Nota1P..Nota3P), as DaDadosAnaliseDoAno reads them.

        ''' <summary>The school years (FK_Ano) present in the data, in ascending order.</summary>
        Public Function DaAnos(dados As DataTable) As List(Of Integer)
            If dados Is Nothing Then Return New List(Of Integer)
            Return dados.Rows.Cast(Of DataRow)().Select(Function(r) r.Try(Turma.Columns.Fk_Ano, 0)).
                Where(Function(a) a > 0).Distinct().OrderBy(Function(a) a).ToList()
        End Function

        ''' <summary>The classes (Turma rows) of a school year present in the data of the school year, from every school.</summary>
        Public Function DaTurmasDoAno(ano As Integer, dados As DataTable, anoLectivo As Integer) As DataTable
            Return DaTurmasDoAno(ano, dados, anoLectivo, -1)
        End Function

        ''' <summary>The classes (Turma rows) of a school year present in the data of the school year and school (-1: every school), by name.</summary>
        Public Function DaTurmasDoAno(ano As Integer, dados As DataTable, anoLectivo As Integer, fkEscola As Integer) As DataTable
            Dim temAnoLectivo = dados.Columns.Contains("AnoLectivo")
            Dim temEscola = dados.Columns.Contains(Turma.Columns.Fk_Escola)
            Dim ids = dados.Rows.Cast(Of DataRow)().
                Where(Function(r) r.Try(Turma.Columns.Fk_Ano, 0) = ano).
                Where(Function(r) Not temAnoLectivo OrElse r.Try("AnoLectivo", 0) = anoLectivo).
                Where(Function(r) fkEscola = -1 OrElse Not temEscola OrElse r.Try(Turma.Columns.Fk_Escola, 0) = fkEscola).
                Select(Function(r) r.Try(Turma.Columns.Pk_Turma, 0)).Where(Function(x) x > 0).Distinct().ToList()
            If ids.Count = 0 Then
                Dim vazia As New DataTable
                vazia.Columns.Add(Turma.Columns.Pk_Turma, GetType(Integer))
                vazia.Columns.Add(Turma.Columns.Designacao, GetType(String))
                Return vazia
            End If
            Dim q = DB.Select().From(Turma.Schema).Where(Turma.Columns.Pk_Turma).In(ids)
            If fkEscola <> -1 Then q = q.And(Turma.Columns.Fk_Escola).IsEqualTo(fkEscola)
            Return q.OrderAsc(Turma.Columns.Designacao).ExecuteDataSet().Tables(0)
        End Function

        ''' <summary>
        ''' The share of each grade 1 to 5 in the class's data, one row per period (P: "1º P" to "3º P",
        ''' columns "1" to "5"); with incluirMedia also the period's average grade (Media).
        ''' </summary>
        Public Function DaDadosAnaliseDaTurmaEAno(pkTurma As Integer, dados As DataTable, incluirMedia As Boolean) As DataTable
            Dim res As New DataTable
            res.Columns.Add("P", GetType(String))
            For nota = 1 To 5
                res.Columns.Add(nota.ToString(), GetType(Integer))
            Next
            If incluirMedia Then res.Columns.Add("Media", GetType(Double))

            Dim linhas = dados.Rows.Cast(Of DataRow)().Where(Function(r) r.Try(Turma.Columns.Pk_Turma, 0) = pkTurma).ToList()
            For Each a In AnalisePorPeriodo(linhas, Function(p) p & "º P")
                Dim row = res.NewRow()
                row("P") = a.Item1.Designacao
                For nota = 1 To 5
                    row(nota.ToString()) = a.Item1(nota)
                Next
                If incluirMedia Then row("Media") = a.Item2
                res.Rows.Add(row)
            Next
            Return res
        End Function

        ''' <summary>The subjects (PK_Disciplina, NomeExtenso) of a school year present in the data, by name.</summary>
        Public Function DaDisciplinasDoAno(ano As Integer, dados As DataTable) As DataTable
            Dim ids = dados.Rows.Cast(Of DataRow)().Where(Function(r) r.Try(Turma.Columns.Fk_Ano, 0) = ano).
                Select(Function(r) r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0)).Where(Function(x) x > 0).Distinct().ToList()
            If ids.Count = 0 Then
                Dim vazia As New DataTable
                vazia.Columns.Add(Disciplina.Columns.Pk_Disciplina, GetType(Integer))
                vazia.Columns.Add(Disciplina.Columns.NomeExtenso, GetType(String))
                Return vazia
            End If
            Return DB.Select().From(Disciplina.Schema).Where(Disciplina.Columns.Pk_Disciplina).In(ids).
                OrderAsc(Disciplina.Columns.NomeExtenso).ExecuteDataSet().Tables(0)
        End Function

        ''' <summary>
        ''' The analysis of a subject in a school year, one per period (Designacao "P1" to "P3"), with the
        ''' share of positive and negative grades and the average grade of the period.
        ''' </summary>
        Public Function DaDadosAnaliseDaDisciplinaEAno(pkDisciplina As Integer, ano As Integer, dados As DataTable) As List(Of DTOAnalise)
            Dim linhas = dados.Rows.Cast(Of DataRow)().
                Where(Function(r) r.Try(Turma.Columns.Fk_Ano, 0) = ano AndAlso r.Try(MatrizCurricular.Columns.Fk_Disciplina, 0) = pkDisciplina).ToList()
            Return AnalisePorPeriodo(linhas, Function(p) "P" & p).Select(Function(a)
                                                                          ' the averages: the shares of positive (3 to 5) and negative (1, 2) grades and the rounded mean grade, as DTOAnalise counts them
                                                                          a.Item1.MediaPositivas = a.Item1.PercentagemPositivas
                                                                          a.Item1.MediaNegativas = a.Item1.PercentagemNegativas
                                                                          a.Item1.MediaGlobal = CInt(Math.Round(a.Item2, 0))
                                                                          Return a.Item1
                                                                      End Function).ToList()
        End Function

        ''' <summary>Per period 1 to 3: the grades Nota1P..Nota3P of the rows counted in a DTOAnalise, with their mean (0 with none).</summary>
        Private Function AnalisePorPeriodo(linhas As List(Of DataRow), designacao As Func(Of Integer, String)) As List(Of Tuple(Of DTOAnalise, Double))
            Dim util As New UtilService()
            Dim res As New List(Of Tuple(Of DTOAnalise, Double))
            For periodo = 1 To 3
                Dim analise As New DTOAnalise(designacao(periodo))
                analise.Periodo = periodo
                Dim notas = linhas.Select(Function(r) util.CInteger(r.Try("Nota" & periodo & "P"))).Where(Function(n) n >= 1 AndAlso n <= 5).ToList()
                notas.ForEach(Sub(n) analise.AddNota(n))
                res.Add(Tuple.Create(analise, If(notas.Count = 0, 0.0, notas.Average())))
            Next
            Return res
        End Function

    End Class
End Namespace
