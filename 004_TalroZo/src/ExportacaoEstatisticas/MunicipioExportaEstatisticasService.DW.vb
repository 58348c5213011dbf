Imports DW
Imports DW.Entities

Namespace ExportacaoEstatisticas

    Partial Public Class MunicipioExportaEstatisticasService

        Private dataCargaDW As Date

        ''' <summary>Loads the warehouse of the school year afresh and notes when.</summary>
        Private Sub RecarregaDW()
            dados = New DataWareHouseV2.DataWareHouseLoaderV2(AnoLectivo, EscolaAcores, NIF, Nothing).GetWareHouse()
            dataCargaDW = Now
        End Sub

        ''' <summary>
        ''' Whether there is a warehouse to count from; one older than HorasDeValidadeDoDW hours is
        ''' loaded again first.
        ''' </summary>
        Private Function ValidaDW() As Boolean
            If dados Is Nothing OrElse Now > dataCargaDW.AddHours(HorasDeValidadeDoDW) Then RecarregaDW()
            Return dados IsNot Nothing
        End Function

        ''' <summary>The classes of that school year in the school named nomeEscola.</summary>
        Private Function DaListaTurmas(ano As LevelEnum, nomeEscola As String) As IEnumerable(Of Classe)
            Return dados.Turmas.Where(Function(x) x.AnoID = ano.ID AndAlso x.Escola = nomeEscola).ToList()
        End Function

        ''' <summary>The students enrolled in those classes whose situation counts for assessment (situacoesValidas).</summary>
        Private Function DaListaAlunos(turmas As IEnumerable(Of Classe)) As IEnumerable(Of Student)
            Dim chaves = New HashSet(Of String)(turmas.Select(Function(x) x.TipoEnsino & "#" & x.ID))
            Return dados.Students.Where(Function(x) x.Matricula IsNot Nothing AndAlso
                                                    chaves.Contains(x.Matricula.Tipo & "#" & x.Matricula.IDClasse) AndAlso
                                                    situacoesValidas.Contains(x.Matricula.Situation)).ToList()
        End Function

        ''' <summary>The teachers of the subjects of those classes, once per subject they teach.</summary>
        Private Function DaListaProfessores(turmas As IEnumerable(Of Classe)) As IEnumerable(Of Professor)
            Return turmas.SelectMany(Function(x) x.Disciplinas).SelectMany(Function(x) x.Teachers).ToList()
        End Function

        Private Function TotaisAlunosNEE(alunos As IEnumerable(Of Student)) As Integer
            Return alunos.Count(Function(x) x.Matricula.NEE)
        End Function

        Private Function TotaisAlunosPCA(alunos As IEnumerable(Of Student)) As Integer
            Return alunos.Count(Function(x) x.Matricula.PCA)
        End Function

        Private Function TotaisAlunosPIEF(alunos As IEnumerable(Of Student)) As Integer
            Return alunos.Count(Function(x) x.Matricula.PIEF)
        End Function

        ''' <summary>
        ''' One record per course of the classes of years 10 to 12 (the keys of turmas) of the school:
        ''' its students, CEI and class-size-reducing students and classes by year, its NEE students
        ''' and its teachers (each once). Classes are counted as the MISI groups them, by the
        ''' modality of their years (vocational, recurrent or regular).
        ''' </summary>
        Private Function GeraDadosEstatisticosSecundarioGenerico(turmas As Dictionary(Of Integer, IEnumerable(Of Classe)), modalidade As String, codigoEscola As Integer) As List(Of Estatistica_TotaisSecundario)
            Dim lista As New List(Of Estatistica_TotaisSecundario)

            For Each curso In turmas.Values.SelectMany(Function(x) x).GroupBy(Function(x) x.CursoID).OrderBy(Function(x) x.Key)
                Dim idCurso = curso.Key
                Dim porAno = {10, 11, 12}.ToDictionary(Function(ano) ano, Function(ano) If(turmas.ContainsKey(ano), turmas(ano).Where(Function(x) x.CursoID = idCurso).ToList(), New List(Of Classe)))
                Dim alunos = porAno.ToDictionary(Function(x) x.Key, Function(x) DaListaAlunos(x.Value))
                Dim turmasContadas = porAno.ToDictionary(Function(x) x.Key, Function(x) ContagemRealDeTurmas(x.Value))

                lista.Add(New Estatistica_TotaisSecundario With {
                    .AnoLetivo = dados.Year.Year,
                    .CodigoMunicipio = codMunicipio,
                    .CodigoAgrupamento = codAgrupamento,
                    .CodigoEscola = codigoEscola,
                    .IdCurso = idCurso,
                    .Curso = curso.First().Curriculo,
                    .Modalidade = modalidade,
                    .TotalAlunos10Ano = alunos(10).Count,
                    .TotalAlunos11Ano = alunos(11).Count,
                    .TotalAlunos12Ano = alunos(12).Count,
                    .NumAlunosCEI10Ano = alunos(10).Count(Function(x) x.Matricula.CEI),
                    .NumAlunosCEI11Ano = alunos(11).Count(Function(x) x.Matricula.CEI),
                    .NumAlunosCEI12Ano = alunos(12).Count(Function(x) x.Matricula.CEI),
                    .NumAlunosRedutores10Ano = alunos(10).Count(Function(x) x.Matricula.ReduzTurma),
                    .NumAlunosRedutores11Ano = alunos(11).Count(Function(x) x.Matricula.ReduzTurma),
                    .NumAlunosRedutores12Ano = alunos(12).Count(Function(x) x.Matricula.ReduzTurma),
                    .TotalAlunosNEE = alunos.Values.Sum(Function(x) TotaisAlunosNEE(x)),
                    .TotalTurmas10Ano = turmasContadas(10),
                    .TotalTurmas11Ano = turmasContadas(11),
                    .TotalTurmas12Ano = turmasContadas(12),
                    .TotalProfessores = DaListaProfessores(curso).Select(Function(x) x.ID).Distinct().Count()
                })
            Next

            Return lista
        End Function

        ''' <summary>The count of those classes by the MISI grouping of their modality.</summary>
        Private Function ContagemRealDeTurmas(turmas As List(Of Classe)) As Double
            Dim ids = turmas.Select(Function(x) x.ID).ToList()
            If turmas.Any(Function(x) LevelEnum.AnosProfissional.Contains(x.Level)) Then Return GetContagemRealDeTurmasProfissional(ids)
            If turmas.Any(Function(x) LevelEnum.AnosRecorrente.Contains(x.Level)) Then Return GetContagemRealDeTurmasRecorrente(ids)
            Return GetContagemRealDeTurmas(ids)
        End Function

    End Class

End Namespace
