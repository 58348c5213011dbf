' Builds per-school statistics rows for the school year, with one public method for each cycle or
' pathway: second cycle, third cycle, secondary, professional and recurrent. Each method returns
' an empty list unless ValidaDW and the matching SubSistema check both pass. It then walks
' Me.escolasAgrupamento and fetches each year's classes by school name through DaListaTurmas,
' keyed by year number. The second and third cycle methods fill their rows directly from students,
' teachers and flags per year. The secondary, professional and recurrent methods pass their
' year-keyed dictionary to GeraDadosEstatisticosSecundarioGenerico and append whatever rows it
' returns.
Imports DW
Imports TalroZo.GLOBAL_.Escola.Agrupamento.DTO
Imports i9.Services.Utils
Imports DW.Entities

Namespace ExportacaoEstatisticas

    Partial Public Class MunicipioExportaEstatisticasService

        ''' <summary>
        ''' Yields one row per school that has at least one 5th or 6th year class, so the list can
        ''' be shorter than escolasAgrupamento or empty.
        ''' </summary>
        Public Function GeraDadosEstatisticos2Ciclo() As List(Of Estatistica_Totais2Ciclo)
            Dim lista As New List(Of Estatistica_Totais2Ciclo)
            ' OrElse short-circuits, so SubSistema.TemRegular is consulted only when ValidaDW
            ' returns True.
            If Not ValidaDW() OrElse Not SubSistema.TemRegular() Then
                Return lista
            End If

            For Each escola As ConfiguracaoAnoLectivo In Me.escolasAgrupamento

                Dim codigoEscola As Integer = 0
                ' The TryParse result is ignored, so a code that is not a valid integer leaves
                ' codigoEscola at 0 in the row instead of raising an exception.
                Int32.TryParse(escola.CodigoEscolaMISI, codigoEscola)

                'usar o nome da escola para ter todas as turmas do respetivo ano
                Dim dadosEstatisticos = New Estatistica_Totais2Ciclo() With
                    {
                 .AnoLetivo = Me.dados.Year.Year,
                 .CodigoMunicipio = codMunicipio,
                 .CodigoAgrupamento = codAgrupamento,
                 .CodigoEscola = codigoEscola,
                 .IdCurso = 0,
                 .Curso = "Segundo ciclo",
                 .Modalidade = "Ensino básico"
                 }
                'classes         '5, 6 anos
                Dim turmas As New Dictionary(Of Integer, IEnumerable(Of Classe))
                ' The keys 5 and 6 are reused to index alunos, CEI and redutor in the With block
                ' below, so every year read there must be added here or the lookup throws
                ' KeyNotFoundException.
                turmas(5) = DaListaTurmas(LevelEnum.Y5, escola.NomeEscola)
                turmas(6) = DaListaTurmas(LevelEnum.Y6, escola.NomeEscola)

                ' Counts classes across both years, for example 0 in 5th plus 0 in 6th gives 0,
                ' and the school then produces no row at all.
                If turmas.Values.Sum(Function(x) x.Count) = 0 Then
                    Continue For
                End If

                Dim alunos As New Dictionary(Of Integer, IEnumerable(Of Student))
                Dim corpoDocente As New Dictionary(Of Integer, IEnumerable(Of Professor))
                Dim CEI As New Dictionary(Of Integer, Integer)
                Dim redutor As New Dictionary(Of Integer, Integer)

                ' One pass per year fills all four dictionaries under the same key, which keeps
                ' them aligned with turmas.
                For Each m As Integer In turmas.Keys

                    alunos(m) = DaListaAlunos(turmas(m))


                    corpoDocente(m) = DaListaProfessores(turmas(m))

                    ' Counts only students whose Matricula.CEI is True. The redutor line below
                    ' counts Matricula.ReduzTurma the same way.
                    CEI(m) = alunos(m).Count(Function(x) x.Matricula.CEI)

                    redutor(m) = alunos(m).Count(Function(x) x.Matricula.ReduzTurma)

                Next

                ' Flattens both years' teachers and counts distinct IDs, so someone teaching in
                ' both years counts once: IDs {1,2} and {2,3} give 3, not 4.
                Dim corpoDocenteAgrupamento = corpoDocente.Values.SelectMany(Function(x) x).Select(Function(l) l.ID).Distinct.Count

                With dadosEstatisticos
                    .TotalAlunos5Ano = alunos(5).Count
                    .TotalAlunos6Ano = alunos(6).Count

                    .NumAlunosCEI5Ano = CEI(5)
                    .NumAlunosCEI6Ano = CEI(6)

                    .NumAlunosRedutores5Ano = redutor(5)
                    .NumAlunosRedutores6Ano = redutor(6)

                    .TotalAlunosNEE5Ano = TotaisAlunosNEE(alunos(5))
                    .TotalAlunosNEE6Ano = TotaisAlunosNEE(alunos(6))
                    .TotalAlunosPCA5Ano = TotaisAlunosPCA(alunos(5))
                    .TotalAlunosPCA6Ano = TotaisAlunosPCA(alunos(6))
                    .TotalAlunosPIEF5Ano = TotaisAlunosPIEF(alunos(5))
                    .TotalAlunosPIEF6Ano = TotaisAlunosPIEF(alunos(6))

                    ' Each total repeats the per-year helper calls, so it always equals the sum of
                    ' the two per-year fields above.
                    .TotalAlunosNEE = TotaisAlunosNEE(alunos(5)) + TotaisAlunosNEE(alunos(6))
                    .TotalAlunosPCA = TotaisAlunosPCA(alunos(5)) + TotaisAlunosPCA(alunos(6))
                    .TotalAlunosPIEF = TotaisAlunosPIEF(alunos(5)) + TotaisAlunosPIEF(alunos(6))

                    ' The class total comes from GetContagemRealDeTurmas given the class IDs, not
                    ' from turmas(5).Count.
                    .TotalTurmas5Ano = GetContagemRealDeTurmas(turmas(5).Select(Function(x) x.ID).ToList)
                    .TotalTurmas6Ano = GetContagemRealDeTurmas(turmas(6).Select(Function(x) x.ID).ToList)

                    .TotalProfessores = corpoDocenteAgrupamento

                End With

                lista.Add(dadosEstatisticos)

            Next
            Return lista
        End Function

        ''' <summary>
        ''' Follows the same steps as GeraDadosEstatisticos2Ciclo, but over years 7, 8 and 9.
        ''' </summary>
        Public Function GeraDadosEstatisticos3Ciclo() As List(Of Estatistica_Totais3Ciclo)
            Dim lista As New List(Of Estatistica_Totais3Ciclo)
            If Not ValidaDW() OrElse Not SubSistema.TemRegular() Then
                Return lista
            End If

            For Each escola As ConfiguracaoAnoLectivo In Me.escolasAgrupamento

                Dim codigoEscola As Integer = 0
                Int32.TryParse(escola.CodigoEscolaMISI, codigoEscola)

                'usar o nome da escola para ter todas as turmas do respetivo ano
                Dim dadosEstatisticos = New Estatistica_Totais3Ciclo() With
                    {
                 .AnoLetivo = Me.dados.Year.Year,
                 .CodigoMunicipio = Me.codMunicipio,
                 .CodigoAgrupamento = Me.codAgrupamento,
                 .CodigoEscola = codigoEscola,
                 .IdCurso = 0,
                 .Curso = "Terceiro ciclo",
                 .Modalidade = "Ensino básico"
                 }

                'classes
                Dim turmas As New Dictionary(Of Integer, IEnumerable(Of Classe))
                ' The keys 7 to 9 must match the indices read in the With block below.
                turmas(7) = DaListaTurmas(LevelEnum.Y7, escola.NomeEscola)
                turmas(8) = DaListaTurmas(LevelEnum.Y8, escola.NomeEscola)
                turmas(9) = DaListaTurmas(LevelEnum.Y9, escola.NomeEscola)

                ' Skips the school only when all three years have no classes. One non-empty year
                ' is enough to produce a row, and the other years then report zeros.
                If turmas.Values.Sum(Function(x) x.Count) = 0 Then
                    Continue For
                End If

                Dim alunos As New Dictionary(Of Integer, IEnumerable(Of Student))
                Dim corpoDocente As New Dictionary(Of Integer, IEnumerable(Of Professor))
                Dim CEI As New Dictionary(Of Integer, Integer)
                Dim redutor As New Dictionary(Of Integer, Integer)

                For Each m As Integer In turmas.Keys

                    alunos(m) = DaListaAlunos(turmas(m))
                    corpoDocente(m) = DaListaProfessores(turmas(m))


                    CEI(m) = alunos(m).Count(Function(x) x.Matricula.CEI)
                    redutor(m) = alunos(m).Count(Function(x) x.Matricula.ReduzTurma)
                Next


                ' Counts distinct teacher IDs across all three years, so a teacher shared between
                ' years counts once.
                Dim corpoDocenteAgrupamento = corpoDocente.Values.SelectMany(Function(x) x).Select(Function(l) l.ID).Distinct.Count

                With dadosEstatisticos
                    .TotalAlunos7Ano = alunos(7).Count
                    .TotalAlunos8Ano = alunos(8).Count
                    .TotalAlunos9Ano = alunos(9).Count


                    .NumAlunosCEI7Ano = CEI(7)
                    .NumAlunosCEI8Ano = CEI(8)
                    .NumAlunosCEI9Ano = CEI(9)

                    .NumAlunosRedutores7Ano = redutor(7)
                    .NumAlunosRedutores8Ano = redutor(8)
                    .NumAlunosRedutores9Ano = redutor(9)

                    .TotalAlunosNEE7Ano = TotaisAlunosNEE(alunos(7))
                    .TotalAlunosNEE8Ano = TotaisAlunosNEE(alunos(8))
                    .TotalAlunosNEE9Ano = TotaisAlunosNEE(alunos(9))
                    .TotalAlunosPCA7Ano = TotaisAlunosPCA(alunos(7))
                    .TotalAlunosPCA8Ano = TotaisAlunosPCA(alunos(8))
                    .TotalAlunosPCA9Ano = TotaisAlunosPCA(alunos(9))
                    .TotalAlunosPIEF7Ano = TotaisAlunosPIEF(alunos(7))
                    .TotalAlunosPIEF8Ano = TotaisAlunosPIEF(alunos(8))
                    .TotalAlunosPIEF9Ano = TotaisAlunosPIEF(alunos(9))

                    ' Each total is the sum of its three per-year values.
                    .TotalAlunosNEE = TotaisAlunosNEE(alunos(7)) + TotaisAlunosNEE(alunos(8)) + TotaisAlunosNEE(alunos(9))
                    .TotalAlunosPCA = TotaisAlunosPCA(alunos(7)) + TotaisAlunosPCA(alunos(8)) + TotaisAlunosPCA(alunos(9))
                    .TotalAlunosPIEF = TotaisAlunosPIEF(alunos(7)) + TotaisAlunosPIEF(alunos(8)) + TotaisAlunosPIEF(alunos(9))

                    ' As in the second cycle, class totals go through GetContagemRealDeTurmas with
                    ' the list of IDs.
                    .TotalTurmas7Ano = GetContagemRealDeTurmas(turmas(7).Select(Function(x) x.ID).ToList)
                    .TotalTurmas8Ano = GetContagemRealDeTurmas(turmas(8).Select(Function(x) x.ID).ToList)
                    .TotalTurmas9Ano = GetContagemRealDeTurmas(turmas(9).Select(Function(x) x.ID).ToList)
                    .TotalProfessores = corpoDocenteAgrupamento
                End With

                lista.Add(dadosEstatisticos)

            Next
            Return lista
        End Function

        ''' <summary>
        ''' Unlike the cycle methods, this one has no check for an empty school, so the dictionary
        ''' goes to GeraDadosEstatisticosSecundarioGenerico whatever its class count.
        ''' </summary>
        Public Function GeraDadosEstatisticosSecundario() As List(Of Estatistica_TotaisSecundario)
            Dim lista As New List(Of Estatistica_TotaisSecundario)
            If Not ValidaDW() OrElse Not SubSistema.TemRegular() Then
                Return lista
            End If

            'Ensino regular
            For Each escola As ConfiguracaoAnoLectivo In Me.escolasAgrupamento

                Dim codigoEscola As Integer = 0
                Int32.TryParse(escola.CodigoEscolaMISI, codigoEscola)

                'Turmas
                Dim turmas As New Dictionary(Of Integer, IEnumerable(Of Classe))
                ' Uses the same keys 10 to 12 as the professional and recurrent methods, so the
                ' shared generic method reads one key set. Only the LevelEnum values differ.
                turmas(10) = DaListaTurmas(LevelEnum.Y10, escola.NomeEscola)
                turmas(11) = DaListaTurmas(LevelEnum.Y11, escola.NomeEscola)
                turmas(12) = DaListaTurmas(LevelEnum.Y12, escola.NomeEscola)

                ' AddRange lets one school add zero, one or several rows, depending on what the
                ' generic method returns. The label passed in tells this pathway apart from the
                ' other two.
                lista.AddRange(GeraDadosEstatisticosSecundarioGenerico(turmas, "Ensino secundário", codigoEscola))

            Next

            Return lista
        End Function

        ''' <summary>
        ''' Gated by SubSistema.TemProfissional(False) instead of TemRegular. It returns the same
        ''' row type as the secondary method.
        ''' </summary>
        Public Function GeraDadosEstatisticosProfissional() As List(Of Estatistica_TotaisSecundario)
            Dim lista As New List(Of Estatistica_TotaisSecundario)
            If Not ValidaDW() OrElse Not SubSistema.TemProfissional(False) Then
                Return lista
            End If

            'Ensino profissional
            For Each escola As ConfiguracaoAnoLectivo In Me.escolasAgrupamento

                Dim codigoEscola As Integer = 0
                Int32.TryParse(escola.CodigoEscolaMISI, codigoEscola)

                'Turmas
                Dim turmas As New Dictionary(Of Integer, IEnumerable(Of Classe))
                ' Stores the Pro levels under the plain year numbers 10 to 12 that the generic
                ' method expects.
                turmas(10) = DaListaTurmas(LevelEnum.Y10Pro, escola.NomeEscola)
                turmas(11) = DaListaTurmas(LevelEnum.Y11Pro, escola.NomeEscola)
                turmas(12) = DaListaTurmas(LevelEnum.Y12Pro, escola.NomeEscola)

                ' Without "Ensino profissional", these rows would carry the same label as the
                ' regular secondary ones in the shared row type.
                lista.AddRange(GeraDadosEstatisticosSecundarioGenerico(turmas, "Ensino profissional", codigoEscola))

            Next
            Return lista
        End Function

        ''' <summary>
        ''' Gated by SubSistema.TemRecorrente. Otherwise it mirrors the professional method.
        ''' </summary>
        Public Function GeraDadosEstatisticosRecorrente() As List(Of Estatistica_TotaisSecundario)
            Dim lista As New List(Of Estatistica_TotaisSecundario)
            If Not ValidaDW() OrElse Not SubSistema.TemRecorrente() Then
                Return lista
            End If

            'Ensino recorrente
            For Each escola As ConfiguracaoAnoLectivo In Me.escolasAgrupamento

                Dim codigoEscola As Integer = 0
                Int32.TryParse(escola.CodigoEscolaMISI, codigoEscola)

                'Turmas
                Dim turmas As New Dictionary(Of Integer, IEnumerable(Of Classe))
                ' Stores the Rec levels under keys 10 to 12, as the other secondary pathways do.
                turmas(10) = DaListaTurmas(LevelEnum.Y10Rec, escola.NomeEscola)
                turmas(11) = DaListaTurmas(LevelEnum.Y11Rec, escola.NomeEscola)
                turmas(12) = DaListaTurmas(LevelEnum.Y12Rec, escola.NomeEscola)

                ' Rows from this call are marked "Ensino recorrente", which keeps them apart
                ' within the shared Estatistica_TotaisSecundario type.
                lista.AddRange(GeraDadosEstatisticosSecundarioGenerico(turmas, "Ensino recorrente", codigoEscola))

            Next
            Return lista
        End Function
    End Class

End Namespace
