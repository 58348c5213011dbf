' Builds one pre-school statistics row per school of the grouping, with pupil, CEI-pupil and
' class-reducing-pupil counts per age, plus class and teacher totals. When ValidaDW or
' SubSistema.TemRegular returns False, nothing is computed and an empty list comes back. For each
' school the classes of levels P3 to P6 are fetched by school name, pupils and teachers are taken
' from those classes, and pupils are grouped by their own Nivel to fill the row. The school list,
' dados, codMunicipio and codAgrupamento are shared state of the partial class.
Imports InovarDal.Common
Imports TalroZo.GLOBAL_.Escola.Agrupamento.DTO
Imports OfficeOpenXml
Imports SubSonic
Imports DW.Entities
Imports MilaLia.Core
Imports MisICommon.Modelos
Imports MisICommon.Servicos
Imports InovarDal
Imports BriteRix
Imports Entidades

Namespace ExportacaoEstatisticas
    Partial Public Class MunicipioExportaEstatisticasService

        ''' <summary>
        ''' Returns rows in the order of escolasAgrupamento; the list is empty when the guard fails
        ''' or there are no schools.
        ''' </summary>
        Public Function GeraDadosEstatisticosPre(DataParaCalculoIdade As Date) As List(Of Estatistica_TotaisPre)

            Dim listaEstatistica_TotaisPre As List(Of Estatistica_TotaisPre) = New List(Of Estatistica_TotaisPre)

            If (Not ValidaDW() OrElse Not SubSistema.TemRegular()) Then
                Return listaEstatistica_TotaisPre
            End If

            Dim u = New TalroZo.GLOBAL_.UtilService()

            For Each agrupamento As TalroZo.GLOBAL_.Escola.Agrupamento.DTO.ConfiguracaoAnoLectivo In escolasAgrupamento

                Dim codEscola = 0
                ' A non-numeric CodigoEscolaMISI leaves codEscola at 0, so the row is still added
                ' with school code 0.
                Int32.TryParse(agrupamento.CodigoEscolaMISI, codEscola)
                ' Every row carries the same fixed course label and IdCurso 0; only the school
                ' code and counts differ between rows.
                Dim t As New Estatistica_TotaisPre With {
                        .AnoLetivo = dados.Year.Year,
                        .CodigoMunicipio = codMunicipio,
                        .CodigoAgrupamento = codAgrupamento,
                        .CodigoEscola = codEscola,
                        .IdCurso = 0,
                        .Curso = "Pré",
                        .Modalidade = "Pré"
                    }

                'Turmas
                Dim turmasPreEscolar = New Dictionary(Of Integer, IEnumerable(Of Classe))
                ' Dictionary keys 3 to 6 match the LevelEnum values P3 to P6 and drive the
                ' per-level pupil and teacher lookups below.
                turmasPreEscolar(3) = DaListaTurmas(DW.LevelEnum.P3, agrupamento.NomeEscola)
                turmasPreEscolar(4) = DaListaTurmas(DW.LevelEnum.P4, agrupamento.NomeEscola)
                turmasPreEscolar(5) = DaListaTurmas(DW.LevelEnum.P5, agrupamento.NomeEscola)
                turmasPreEscolar(6) = DaListaTurmas(DW.LevelEnum.P6, agrupamento.NomeEscola)

                'Alunos
                Dim alunos = New Dictionary(Of Integer, IEnumerable(Of Student))
                Dim professores = New Dictionary(Of Integer, IEnumerable(Of DW.Professor))
                ' Pupils and teachers are gathered per level only from that level's classes.
                For Each curso As Integer In turmasPreEscolar.Keys
                    alunos(curso) = DaListaAlunos(turmasPreEscolar(curso))
                    professores(curso) = DaListaProfessores(turmasPreEscolar(curso))
                Next

                'DadosAlunos
                Dim rNumAlunosPorCurso = (From curNum In alunos.Values
                                        Select curNum).SelectMany(Function(x) x).GroupBy(Function(x) x.Nivel).ToDictionary(Function(x) x.Key, Function(y) y.AsEnumerable)

                ' These groupings use each pupil's Nivel, not the dictionary key, so a pupil found
                ' in a P3 class but with Nivel 2 lands in group 2; CEI and ReduzTurma counts only
                ' include pupils whose flag is True.
                Dim CEIsPorCurso = (From curNum In alunos.Values
                                    Select curNum).SelectMany(Function(x) x).GroupBy(Function(x) x.Nivel).ToDictionary(Function(x) x.Key, Function(y) y.Count(Function(aluno) aluno.Matricula.CEI))
                Dim RedutoresPorCurso = (From curNum In alunos.Values
                                            Select curNum).SelectMany(Function(x) x).GroupBy(Function(x) x.Nivel).ToDictionary(Function(x) x.Key, Function(y) y.Count(Function(aluno) aluno.Matricula.ReduzTurma))

                ' Teachers are counted once by ID across all levels, so a teacher with the same ID
                ' in a P3 and a P4 class adds 1.
                Dim totalProfessores = (From curNum In professores.Values
                                            Select curNum).SelectMany(Function(x) x).[Select](Function(l) l.ID).Distinct.Count

                'Professor
                With t
                    ' Nivel 2 pupils are folded into the 3-year total, e.g. 10 at level 3 plus 2
                    ' at level 2 gives 12; a missing level counts as 0 instead of throwing.
                    .TotalAlunos3Anos = If(rNumAlunosPorCurso.ContainsKey(3), rNumAlunosPorCurso(3).Count, 0) + If(rNumAlunosPorCurso.ContainsKey(2), rNumAlunosPorCurso(2).Count, 0)
                    .TotalAlunos4Anos = If(rNumAlunosPorCurso.ContainsKey(4), rNumAlunosPorCurso(4).Count, 0)
                    .TotalAlunos5Anos = If(rNumAlunosPorCurso.ContainsKey(5), rNumAlunosPorCurso(5).Count, 0)
                    .TotalAlunos6Anos = If(rNumAlunosPorCurso.ContainsKey(6), rNumAlunosPorCurso(6).Count, 0)
                    ' The same level 2 into 3 folding applies to the CEI and reducer counts.
                    .NumAlunosCEI3anos = If(CEIsPorCurso.ContainsKey(3), CEIsPorCurso(3), 0) + If(CEIsPorCurso.ContainsKey(2), CEIsPorCurso(2), 0)
                    .NumAlunosCEI4anos = If(CEIsPorCurso.ContainsKey(4), CEIsPorCurso(4), 0)
                    .NumAlunosCEI5anos = If(CEIsPorCurso.ContainsKey(5), CEIsPorCurso(5), 0)
                    .NumAlunosCEI6anos = If(CEIsPorCurso.ContainsKey(6), CEIsPorCurso(6), 0)
                    .NumAlunosRedutores3anos = If(RedutoresPorCurso.ContainsKey(3), RedutoresPorCurso(3), 0) + If(RedutoresPorCurso.ContainsKey(2), RedutoresPorCurso(2), 0)
                    .NumAlunosRedutores4anos = If(RedutoresPorCurso.ContainsKey(4), RedutoresPorCurso(4), 0)
                    .NumAlunosRedutores5anos = If(RedutoresPorCurso.ContainsKey(5), RedutoresPorCurso(5), 0)
                    .NumAlunosRedutores6anos = If(RedutoresPorCurso.ContainsKey(6), RedutoresPorCurso(6), 0)
                    ' Class IDs of all four levels are flattened into one list before
                    ' GetContagemRealDeTurmas produces the total.
                    .TotalTurmas = GetContagemRealDeTurmas(turmasPreEscolar.SelectMany(Function(x) x.Value).[Select](Function(x) x.ID).ToList)
                    .TotalProfessores = totalProfessores
                End With

                listaEstatistica_TotaisPre.Add(t)
            Next
            Return listaEstatistica_TotaisPre
        End Function

    End Class
End Namespace
