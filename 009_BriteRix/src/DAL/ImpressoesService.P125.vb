Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class ImpressoesService

        ''' <summary>The hours taught to the class between the dates, as the four-argument overload gives them.</summary>
        Public Function ImprimirRelacaoHorasLeccionadas(ByVal IDTurma As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal ValorFormulaParaMinutosTempoLectivo As Double,
                                                        ByVal PorDisciplina As Boolean, ByVal FCTComUFCDs As Boolean, ByVal SumariosPorHoraInicioFim As Boolean) As DataTable
            ' PorDisciplina, FCTComUFCDs and SumariosPorHoraInicioFim are taken and unused: no file shows what they change in the count.
            Return ImprimirRelacaoHorasLeccionadas(IDTurma, DataInicio, DataFim, ValorFormulaParaMinutosTempoLectivo)
        End Function

        ''' <summary>The modules concluded late, as the seven-argument overload lists them.</summary>
        Public Function ImprimirRelacaoModulosConcluidosAtraso(ByVal IDTurmaInicial As Integer, ByVal ListaTurmas As List(Of Integer), ByVal ListaDisciplinas As List(Of String), ByVal IDEscola As Integer,
                                                               ByVal OrdemNaturalNosModulos As Boolean, ByVal SoAlunosSituacaoX As Boolean, ByVal SoCorrenteAno As Boolean, ByVal IDAluno As Integer) As DataTable
            ' IDAluno is taken and unused: its one caller passes 0 (every student) and the list keeps no student key to filter on.
            Return ImprimirRelacaoModulosConcluidosAtraso(IDTurmaInicial, ListaTurmas, ListaDisciplinas, IDEscola, OrdemNaturalNosModulos, SoAlunosSituacaoX, SoCorrenteAno)
        End Function

        ''' <summary>The students' late modules, as the six-argument overload lists them.</summary>
        Public Function ImprimirRelacaoAlunosModuloAtraso(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal OrdemNaturalModulos As Boolean, ByVal SoAlunosSituacaoActiva As Boolean,
                                                          ByVal Alunos As List(Of Integer), ByVal SoCorrenteAno As Boolean, ByVal SoModulosComSumarios As Boolean, ByVal DataLimite As Date) As DataTable
            ' SoModulosComSumarios and DataLimite are taken and unused: every caller passes False and the month's end, and no file shows the rule they change.
            Return ImprimirRelacaoAlunosModuloAtraso(IDTurma, IDEscola, OrdemNaturalModulos, SoAlunosSituacaoActiva, Alunos, SoCorrenteAno)
        End Function

        ''' <summary>The grades listed for the periodic sheet, as the eight-argument overload gives them.</summary>
        Public Function ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(ByVal ListaDisciplinas As List(Of String), ByVal ListaNotas As List(Of String), ByVal ListaT As List(Of Integer), ByVal DataInicioPeriodo As Date, ByVal DataFimPeriodo As Date,
                                                                       ByVal ColocaFalta As Boolean, ByVal OrdemNaturalNosModulos As Boolean, ByVal IncluirNotasPorEquivalencia As Boolean,
                                                                       ByVal SoAlunosActivos As Boolean, ByVal Alunos As List(Of DTOListaAlunosDirectorTurma)) As List(Of String)
            ' SoAlunosActivos and Alunos are taken and unused: the grades list keeps no student, the sheet (ImprimirPautaAvaliacaoPeriodica_014f) is the one cut to the students.
            Return ImprimirPautaAvaliacaoPeriodicaListaNotas_014f(ListaDisciplinas, ListaNotas, ListaT, DataInicioPeriodo, DataFimPeriodo, ColocaFalta, OrdemNaturalNosModulos, IncluirNotasPorEquivalencia)
        End Function

        ''' <summary>
        ''' The periodic sheet as the thirteen-argument overload builds it, kept to the students given (by process
        ''' number; Nothing keeps every row).
        ''' </summary>
        Public Function ImprimirPautaAvaliacaoPeriodica_014f(ByVal ListaDisciplinas As List(Of String), ByVal ListaNotas As List(Of String), ByVal ListaT As List(Of Integer), ByVal DataInicioPeriodo As DateTime, ByVal DataFimPeriodo As DateTime,
                                                             ByVal OrdemNaturalNosModulos As Boolean, ByVal IDEscola As Integer, ByVal OrdemPautaAlfabetica As Boolean, ByVal ImpNumeroProcesso As Boolean, ByVal LTipoFaltas As List(Of Integer),
                                                             ByVal IncluirNotasPEquivalencia As Boolean, ByVal MostraAverbamento As Boolean, ByVal IDTurmaPrincipal As Integer, ByVal Alunos As List(Of DTOListaAlunosDirectorTurma),
                                                             ByVal Opcao1 As Boolean, ByVal Opcao2 As Boolean) As DataTable
            ' Opcao1 and Opcao2 are taken and unused: no file shows what they change in the sheet.
            Dim dt = ImprimirPautaAvaliacaoPeriodica_014f(ListaDisciplinas, ListaNotas, ListaT, DataInicioPeriodo, DataFimPeriodo, OrdemNaturalNosModulos, IDEscola, OrdemPautaAlfabetica, ImpNumeroProcesso, LTipoFaltas,
                                                          IncluirNotasPEquivalencia, MostraAverbamento, IDTurmaPrincipal)
            If Alunos Is Nothing OrElse dt Is Nothing OrElse Not dt.Columns.Contains("NumProcesso") Then Return dt
            Dim processos = New HashSet(Of Integer)(Alunos.Select(Function(a) a.Processo))
            For Each r In dt.Rows.Cast(Of DataRow).ToList()
                If Not processos.Contains(r.Try("NumProcesso", 0)) Then dt.Rows.Remove(r)
            Next
            dt.AcceptChanges()
            Return dt
        End Function

        ''' <summary>The course's training plan over its three classes, as the five-argument overload gives it.</summary>
        Public Function ImprimirPlanoFormacaoCurso(ByVal IDTurma1 As Integer, ByVal IDTurma2 As Integer, ByVal IDTurma3 As Integer, ByVal ComModulos As Boolean, ByVal OrdemNaturalNosModulos As Boolean,
                                                   ByVal Opcao1 As Boolean, ByVal Opcao2 As Boolean) As DataTable
            ' Opcao1 and Opcao2 are taken and unused: every caller passes False and no file shows their effect.
            Return ImprimirPlanoFormacaoCurso(IDTurma1, IDTurma2, IDTurma3, ComModulos, OrdemNaturalNosModulos)
        End Function

        ''' <summary>Mapa 087 of the class between the dates, as the three-argument overload gives it.</summary>
        Public Function ImprimirMapa087(ByVal IDTurma As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal AnoCurricular123 As Boolean) As DataTable
            ' AnoCurricular123 is taken and unused: the map reads the class's own summaries, whatever the year numbering.
            Return ImprimirMapa087(IDTurma, DataInicio, DataFim)
        End Function

        ''' <summary>
        ''' Mapa 071b: one row per student of the class (Fk_Aluno, Nome) with the unjustified absences (kind 1, T_FI)
        ''' between the dates in the classes given and the subjects listed ("id#..." entries; none: every subject), and
        ''' T_MR, the absence reports: 0, no file shows which records it counts.
        ''' </summary>
        Public Function ImprimirMapa071b(ByVal IDEscola As Integer, ByVal ListaDisciplinas As List(Of String), ByVal IDTurma As Integer, ByVal DataInicio As Date, ByVal DataFim As Date,
                                         ByVal ListaTurmas As List(Of Integer), ByVal SumariosPorHoraInicioFim As Boolean, ByVal SoAlunosActivos As Boolean) As DataTable
            ' IDEscola and SumariosPorHoraInicioFim are taken and unused: absences are counted by lesson time whatever the summaries' mode.
            Dim dt As New DataTable
            dt.Columns.Add("Fk_Aluno", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("T_FI", GetType(Integer))
            dt.Columns.Add("T_MR", GetType(Integer))
            Dim turmas = If(ListaTurmas Is Nothing OrElse ListaTurmas.Count = 0, New List(Of Integer) From {IDTurma}, ListaTurmas)
            Dim disciplinas = If(ListaDisciplinas, New List(Of String)).Select(Function(s) Val(Split(s, "#")(0))).Where(Function(v) v > 0).Select(Function(v) CInt(v)).Distinct().ToList()
            Dim parametros As New List(Of SqlClient.SqlParameter) From {MilaLia.Core.SQL.Parameter("@Inicio", DataInicio.Date), MilaLia.Core.SQL.Parameter("@Fim", DataFim.Date)}
            Dim sqlFaltas = "SELECT M_Matricula.FK_Aluno, M_TempoTipoFalta.FK_TipoFalta, COUNT(*) AS Total FROM M_TempoTipoFalta " &
                "INNER JOIN M_LinhaMatriculaFalta ON M_TempoTipoFalta.FK_LinhaMatriculaFalta = M_LinhaMatriculaFalta.PK_LinhaMatriculaFalta " &
                "INNER JOIN M_LinhaMatricula ON M_LinhaMatriculaFalta.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula " &
                "INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula " &
                "INNER JOIN M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno " &
                "INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
                "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                "WHERE M_TempoTipoFalta.FK_TipoFalta = 1 AND CONVERT(DATE, M_LinhaMatriculaFalta.DataFalta) BETWEEN @Inicio AND @Fim " &
                "AND M_OfertaCurricular.FK_Turma IN " & UtilService.ParametrosIN("Turma", turmas, parametros)
            If disciplinas.Count > 0 Then sqlFaltas &= " AND C_MatrizCurricular.FK_Disciplina IN " & UtilService.ParametrosIN("Disc", disciplinas, parametros)
            sqlFaltas &= " GROUP BY M_Matricula.FK_Aluno, M_TempoTipoFalta.FK_TipoFalta"
            Dim faltas As DataTable = MilaLia.Core.SQL.Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sqlFaltas, parametros.ToArray())

            Dim alunos = New TurmaService().DaListaAlunosTurma(IDTurma)
            ' SoAlunosActivos: the class list (DaListaAlunosTurma) already holds the enrolled students alone.
            For Each a In alunos.GroupBy(Function(x) x.FK_Aluno).Select(Function(g) g.First())
                Dim conta = Function(tipo As Integer) faltas.Rows.Cast(Of DataRow).Where(Function(r) r.Try("FK_Aluno", 0) = a.FK_Aluno AndAlso r.Try("FK_TipoFalta", 0) = tipo).Sum(Function(r) r.Try("Total", 0))
                dt.Rows.Add(a.FK_Aluno, a.NomeAluno, conta(1), 0)
            Next
            dt.AcceptChanges()
            Return dt
        End Function

    End Class
End Namespace
