' Measures how far a teacher's lesson summaries have covered the planned syllabus content of each
' class and subject in a school year. The per-teacher overload of GetTrackingProfessor lists the
' teacher's shift offerings. For each one it calls the detailed overload, which loads the planned
' content items for the class's course. That overload then adds up the summary weights recorded
' against each item in the summaries database, and the caller turns the totals into a rounded
' percentage. The remaining methods list the summaries behind one planned item and count the
' lessons the class timetable expects up to yesterday.
Imports InovarDal.DataStructRegular
Imports InovarDal.GalmelioDbml.GalmelioDB
Imports InovarDal.GalmelioModel
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_.ConteudosProgramaticos
Public Class TrackingProfessorService

    ''' <summary>
    ''' One report row: class name, subject label and coverage as a whole-number percentage.
    ''' </summary>
    Public Class GenericTracking
        Public Property Turma As String
        Public Property Disciplina As String
        Public Property Cumprimento As Integer
    End Class

    Public Shared Function GetTrackingProfessor(ByVal idProf As Integer, ByVal anoLetivo As Integer) As List(Of GenericTracking)

        ' Yields one row per shift offering the teacher holds that year. MaxTurno counts how many
        ' shifts share the same curricular offering, so the subject label can be told apart when a
        ' class is split.
        Dim dt = SQL.Q(BdItem.Galmelio,
                       "select distinct PK_Turma, FK_Ano, FK_Disciplina, FK_GrupoOpcaoDisciplinar, Fk_TipoDisciplina, PK_OfertaTurno, NomeExtenso, Numero, fk_ofertacurricular, " &
                       "(select count(PK_OfertaTurno) from M_OfertaTurno ottt where ottt.fk_ofertacurricular = t.FK_OfertaCurricular) MaxTurno " &
                       "from M_OfertaProfessor " &
                       "join M_OfertaTurno t on FK_OfertaTurno = PK_OfertaTurno " &
                       "join M_OfertaCurricular on FK_OfertaCurricular = PK_OfertaCurricular " &
                       "join M_Turma on FK_Turma = PK_Turma " &
                       "join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular " &
                       "left join C_CorrespondenciaTipoDisciplinasSecundario c on PK_MatrizCurricular = c.Fk_MatrizCurricular " &
                       "join C_Disciplina on FK_Disciplina = PK_Disciplina " &
                       "where FK_Professor = @idProf and AnoLectivo = @anoLetivo " &
                       "group by PK_Turma, FK_Ano, FK_Disciplina, FK_GrupoOpcaoDisciplinar, Fk_TipoDisciplina, PK_OfertaTurno, NomeExtenso, Numero, FK_OfertaCurricular",
                       SQL.Parameter("idProf", idProf),
                       SQL.Parameter("anoLetivo", anoLetivo))
        Dim lTrack As New List(Of GenericTracking)
        For Each row As DataRow In dt.Rows

            Dim idTurma = DataRows.Try(row, "PK_Turma", 0)
            Dim idAno = DataRows.Try(row, "FK_Ano", 0)
            Dim idDisciplina = DataRows.Try(row, "FK_Disciplina", 0)
            Dim idGrupo = DataRows.Try(row, "FK_GrupoOpcaoDisciplinar", 0)
            Dim idTipo = DataRows.Try(row, "Fk_TipoDisciplina", 0)
            Dim idOt = DataRows.Try(row, "PK_OfertaTurno", 0)
            Dim disciplina = DataRows.Try(row, "NomeExtenso")
            Dim numero = DataRows.Try(row, "Numero", 0)
            Dim maxT = DataRows.Try(row, "MaxTurno", 0)

            ' The detailed overload is called with only this row's shift, so each report row
            ' reflects only the summaries of that one shift.
            Dim l = GetTrackingProfessor(idTurma, idAno, idDisciplina, idGrupo, idTipo, anoLetivo, New List(Of Integer) From {idOt})
            Dim planific = l.Sum(Function(x) x.Planificados)
            Dim leciona = l.Sum(Function(x) x.Lecionados)
            Dim cump As Double = 0
            ' Taught weights can be fractional, for example 12.5 taught of 16 planned gives
            ' 78.125, rounded to 78. With nothing planned the row shows 0 instead of dividing by
            ' zero.
            If planific > 0 Then cump = Math.Round(leciona * 100 / planific, 0, MidpointRounding.AwayFromZero)
            Dim turma = (New TurmaService()).DaNomeTurmaComAno(idTurma)
            ' A split offering gets its shift number appended, for example Numero 1 with MaxTurno
            ' 2 turns the name into "Name (T1)".
            If maxT > 1 Then disciplina = disciplina & " (T" & numero & ")"
            lTrack.Add(New GenericTracking With {
                           .Turma = turma,
                           .Disciplina = disciplina,
                           .Cumprimento = cump})
        Next
        Return lTrack
    End Function

    ''' <summary>
    ''' One planned content item, holding its planned lesson count against the summary weight
    ''' actually taught. Lecionados is a Double because summary weights may be fractions.
    ''' </summary>
    Public Class Conteudo

        Public Property IdPlanificacao As Integer
        Public Property Ordem As Integer
        Public Property Conteudo As String
        Public Property SubConteudo As String
        Public Property Planificados As Integer
        Public Property Lecionados As Double
        Public Property previstas As Integer
        Public Property DataUltimoSumario As Date

        ''' <summary>
        ''' Caps taught at planned, so 5 taught of 4 planned counts as 4.
        ''' </summary>
        Public Function LecionadosDentroDaPlanificacao() As Double
            If Lecionados > Planificados Then Return Planificados
            Return Lecionados
        End Function

        ''' <summary>
        ''' For example 3 taught of 4 planned gives 75. A zero planned count returns 0.
        ''' </summary>
        Public Function Cumprimento() As Double
            If Planificados = 0 Then Return 0
            Return Math.Round(Lecionados * 100 / Planificados, 0, MidpointRounding.AwayFromZero)
        End Function
        ''' <summary>
        ''' Negative when behind schedule: 75 percent coverage gives -25, and an item with nothing
        ''' planned gives -100.
        ''' </summary>
        Public Function Desvio() As Double
            Return Cumprimento() - 100
        End Function

        'apenas o desvio que está para além do realmente planificado
        Public Function DesvioBase() As Double
            ' For example 5.5 taught against 4 planned gives 1.5. Staying within the plan gives 0.
            If Lecionados <= Planificados Then Return 0
            Return Lecionados - Planificados
        End Function
    End Class

    ''' <summary>
    ''' One lesson summary. DataParaOrdenar joins the date and the start time so that summaries from
    ''' the same day can be sorted.
    ''' </summary>
    Public Class Sumario
        Public Property DataSumario As Date
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property DataParaOrdenar As Date
        Public Property DescricaoSumario As String
        Public Property Peso As Double
    End Class

    ''' <summary>
    ''' Builds the per-item coverage for one class, subject, option group and subject type, limited
    ''' to the given shift offerings.
    ''' </summary>
    Public Shared Function GetTrackingProfessor(ByVal idTurma As Integer, ByVal idAno As Integer, ByVal idDisciplina As Integer, ByVal idGrupo As Integer, ByVal idTipo As Integer, ByVal anoLetivo As Integer, ByVal lIdOfertasTurno As List(Of Integer)) As List(Of Conteudo)
        Dim lRetorno As New List(Of Conteudo)
        Dim curso As DTOCursoTurma = (New CurriculosService()).DaCursoDaTurma(idTurma)
        ' The planned items depend on the class's course, so the course is resolved first. An
        ' empty plan returns an empty list before any summary or timetable query runs.
        Dim lPD As List(Of DTOPlanificacaoConteudos) = PlanificacaoConteudosService.DaPlanificacaoDisciplina(curso.PK_Curso, idAno, idDisciplina, idGrupo, idTipo, 0, anoLetivo, AppItem.Alunos).ToList()
        If lPD.Any() = False Then Return lRetorno
        ' Adds up the summary weight for each planned item across the listed shifts, leaving out
        ' summaries flagged SemNumeracao. DataMax is the latest summary date for that item.
        Dim dt = SQL.Q(BdItem.Galmelio, "select FK_PlanificacaoConteudos, sum(isnull(peso,0)) Lecionado, max(datasumario) DataMax from P_ProfessorSumario join " & SQL.GetBdName(BdItem.Sumarios) & ".dbo.D_SumarioPlanificacao on PK_ProfessorSumario = FK_Sumario where P_ProfessorSumario.FK_OfertaTurno in (" & lIdOfertasTurno.ToCsv & ") and isnull(SemNumeracao, 0) = 0 group by FK_PlanificacaoConteudos ", SQL.EmptyParam)
        Dim hService As New HorariosService
        Dim _E = New DadosExtraTurmaService().Get(Of ConfigTurmaAvaliacao)(idTurma)
        ' The timetable runs from the class's first-period start date up to now. It feeds the
        ' expected-lesson count.
        Dim lHorario = hService.Get_HorarioTurma(idTurma, _E.Inicio1P, Now, ModalidadeDeEnsino.Regular)
        ' Expected lessons are summed over all listed shifts, and the same total is stored on
        ' every item.
        Dim qtPrevistas = 0
        For Each ot In lIdOfertasTurno
            qtPrevistas += CalculadorDePrevistas.Calcula(lHorario, ot)
        Next
        For Each pd In lPD
            Dim criar As New Conteudo()
            criar.IdPlanificacao = pd.PK_PlanificacaoConteudos
            criar.Ordem = pd.NumeroOrdem
            criar.Conteudo = pd.Conteudo
            criar.SubConteudo = pd.SubConteudo
            criar.Planificados = pd.TotalSumarios
            criar.previstas = qtPrevistas
            ' Finds this item's aggregate row. An item without summaries keeps Lecionados at 0 and
            ' the 1900-01-01 date.
            Dim row = dt.Select("FK_PlanificacaoConteudos = " & pd.PK_PlanificacaoConteudos)
            criar.DataUltimoSumario = New Date(1900, 1, 1)
            If row.Length > 0 Then
                ' Weights are rounded to three decimals so that fractional sums do not carry
                ' noise.
                criar.Lecionados = Math.Round(DataRows.Try(Of Double)(row.First, "Lecionado", 0), 3, MidpointRounding.AwayFromZero)
                criar.DataUltimoSumario = DataRows.Try(row.First, "DataMax", New Date(1900, 1, 1))
            End If
            lRetorno.Add(criar)
        Next
        Return lRetorno
    End Function

    ''' <summary>
    ''' Lists the summaries linked to one planned item for the given shifts, using the same
    ''' SemNumeracao exclusion as the aggregate query.
    ''' </summary>
    Public Shared Function GetListaSumariosDaPlanificacao(ByVal idPD As Integer, ByVal lIdOfertasTurno As List(Of Integer)) As List(Of Sumario)

        Dim dt = SQL.Q(BdItem.Galmelio, "select DataSumario, DescricaoSumario, HoraInicio, HoraTermo, Peso from P_ProfessorSumario join " & SQL.GetBdName(BdItem.Sumarios) & ".dbo.D_SumarioPlanificacao on PK_ProfessorSumario = FK_Sumario where FK_PlanificacaoConteudos = @idPD and P_ProfessorSumario.FK_OfertaTurno in (" & lIdOfertasTurno.ToCsv & ") and isnull(SemNumeracao, 0) = 0 ", SQL.Parameter("idPD", idPD))

        Dim l As New List(Of Sumario)
        For Each row As DataRow In dt.Rows

            ' DataParaOrdenar is rebuilt as text, a zero-padded day/month/year plus HoraInicio,
            ' and parsed back with CDate under the current culture.
            l.Add(New Sumario With {.DataSumario = DataRows.Try(row, "DataSumario", New Date(1900, 1, 1)),
                  .DescricaoSumario = DataRows.Try(row, "DescricaoSumario"),
                  .HoraInicio = DataRows.Try(row, "HoraInicio"),
                  .HoraTermo = DataRows.Try(row, "HoraTermo"),
                  .Peso = Math.Round(DataRows.Try(Of Double)(row, "Peso", 0), 3, MidpointRounding.AwayFromZero),
                  .DataParaOrdenar = CDate(Dates.To_ddmmyyyy_ZeroPadded(DataRows.Try(row, "DataSumario", New Date(1900, 1, 1))) & " " & DataRows.Try(row, "HoraInicio"))
                 })
        Next

        ' Newest lesson first.
        Return l.OrderByDescending(Function(x) x.DataParaOrdenar).ToList
    End Function
    ''' <summary>
    ''' Counts expected lessons in the same way as the detailed overload, but the timetable stops at
    ''' yesterday, so today's lessons are not yet counted.
    ''' </summary>
    Public Shared Function GetPrevistasAteAoDiaAnterior(ByVal idTurma As Integer, ByVal lIdOfertasTurno As List(Of Integer)) As Double
        Dim prevAteOntem As Double = 0
        Dim _E = New DadosExtraTurmaService().Get(Of ConfigTurmaAvaliacao)(idTurma)
        Dim hService As New HorariosService
        Dim lHorario = hService.Get_HorarioTurma(idTurma, _E.Inicio1P, Now.AddDays(-1), ModalidadeDeEnsino.Regular)
        For Each ot In lIdOfertasTurno
            prevAteOntem += CalculadorDePrevistas.Calcula(lHorario, ot)
        Next
        Return prevAteOntem

    End Function

End Class
