Imports DW
Imports DW.Entities

Namespace ExportacaoEstatisticas

    Partial Public Class MunicipioExportaEstatisticasService

        ''' <summary>
        ''' Loads the school year's warehouse again when there is none yet or when the one held was
        ''' built more than HorasDeValidadeDoDW hours ago.
        ''' </summary>
        Private Sub RecarregaDW()
            If ValidaDW() Then Return
            dados = New DataWareHouseV2.DataWareHouseLoaderV2(AnoLectivo, EscolaAcores, NIF).GetWareHouse()
        End Sub

        ''' <summary>Whether a warehouse is held and is not older than HorasDeValidadeDoDW hours.</summary>
        Private Function ValidaDW() As Boolean
            If dados Is Nothing Then Return False
            Dim dataRecalculo As Date
            If Not Date.TryParseExact(dados.DataRecalculo, "dd-MM-yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, dataRecalculo) Then Return False
            Return dataRecalculo.AddHours(HorasDeValidadeDoDW) >= Date.Now
        End Function

        ''' <summary>The warehouse's classes of the school year level in the school named nomeEscola.</summary>
        Private Function DaListaTurmas(level As LevelEnum, nomeEscola As String) As IEnumerable(Of Classe)
            Return dados.Turmas.Where(Function(x) x.AnoID = level.ID AndAlso x.Escola = nomeEscola).ToList()
        End Function

        ''' <summary>The students enrolled in the classes given whose enrolment situation is one that is evaluated.</summary>
        Private Function DaListaAlunos(turmas As IEnumerable(Of Classe)) As IEnumerable(Of Student)
            Dim idsTurmas = New HashSet(Of String)(turmas.Select(Function(x) x.ID))
            Return dados.Students.Where(Function(x) x.Matricula IsNot Nothing AndAlso idsTurmas.Contains(x.Matricula.IDClasse) AndAlso situacoesValidas.Contains(x.Matricula.Situation)).ToList()
        End Function

        ''' <summary>The teachers of the disciplines of the classes given, each once.</summary>
        Private Function DaListaProfessores(turmas As IEnumerable(Of Classe)) As IEnumerable(Of Professor)
            Return turmas.SelectMany(Function(x) x.Disciplinas).SelectMany(Function(x) x.Teachers).GroupBy(Function(x) x.ID).Select(Function(x) x.First()).ToList()
        End Function

        Private Shared Function TotaisAlunosNEE(alunos As IEnumerable(Of Student)) As Integer
            Return alunos.Count(Function(x) x.Matricula.NEE)
        End Function

        Private Shared Function TotaisAlunosPCA(alunos As IEnumerable(Of Student)) As Integer
            Return alunos.Count(Function(x) x.Matricula.PCA)
        End Function

        Private Shared Function TotaisAlunosPIEF(alunos As IEnumerable(Of Student)) As Integer
            Return alunos.Count(Function(x) x.Matricula.PIEF)
        End Function

        ''' <summary>
        ''' One record per course of the school's classes of the 10th, 11th and 12th years (keys 10 to
        ''' 12 of turmas): the students, CEI and class-size-reducing students and classes of each year,
        ''' and the NEE students and the teachers of the whole course. A course with no class in a year
        ''' has zeros for that year; a school with no classes gives no record.
        ''' </summary>
        Private Function GeraDadosEstatisticosSecundarioGenerico(turmas As Dictionary(Of Integer, IEnumerable(Of Classe)), modalidade As String, codigoEscola As Integer) As List(Of Estatistica_TotaisSecundario)
            Dim lista As New List(Of Estatistica_TotaisSecundario)
            Dim cursos = turmas.Values.SelectMany(Function(x) x).GroupBy(Function(x) x.CursoID)
            For Each curso In cursos
                Dim idCurso = curso.Key
                Dim turmasCurso As New Dictionary(Of Integer, List(Of Classe))
                Dim alunos As New Dictionary(Of Integer, IEnumerable(Of Student))
                For Each ano In {10, 11, 12}
                    turmasCurso(ano) = If(turmas.ContainsKey(ano), turmas(ano).Where(Function(x) x.CursoID = idCurso).ToList(), New List(Of Classe))
                    alunos(ano) = DaListaAlunos(turmasCurso(ano)).ToList()
                Next
                Dim t As New Estatistica_TotaisSecundario With {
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
                    .TotalAlunosNEE = alunos.Values.Sum(Function(x) TotaisAlunosNEE(x)),
                    .TotalTurmas10Ano = GetContagemRealDeTurmas(turmasCurso(10).Select(Function(x) x.ID).ToList),
                    .TotalTurmas11Ano = GetContagemRealDeTurmas(turmasCurso(11).Select(Function(x) x.ID).ToList),
                    .TotalTurmas12Ano = GetContagemRealDeTurmas(turmasCurso(12).Select(Function(x) x.ID).ToList),
                    .TotalProfessores = DaListaProfessores(curso).Count,
                    .NumAlunosCEI10Ano = alunos(10).Count(Function(x) x.Matricula.CEI),
                    .NumAlunosCEI11Ano = alunos(11).Count(Function(x) x.Matricula.CEI),
                    .NumAlunosCEI12Ano = alunos(12).Count(Function(x) x.Matricula.CEI),
                    .NumAlunosRedutores10Ano = alunos(10).Count(Function(x) x.Matricula.ReduzTurma),
                    .NumAlunosRedutores11Ano = alunos(11).Count(Function(x) x.Matricula.ReduzTurma),
                    .NumAlunosRedutores12Ano = alunos(12).Count(Function(x) x.Matricula.ReduzTurma)
                }
                lista.Add(t)
            Next
            Return lista
        End Function

    End Class
End Namespace
