' Reports, for one school year and date range, the lesson summaries teachers wrote for curriculum
' subjects flagged DisciplinaAEC, together with student absences in those classes. The constructor
' loads all matching summary rows into memory once. GetListaProfessores groups those rows by
' teacher, and GetDetalheProfessor breaks one teacher down by class and subject, querying absences
' for that teacher's enrollment lines. GetExcel chains both into rows of cells for a spreadsheet,
' and the nested classes carry the query rows and the results.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports ManageExcel, NPOI.SS.UserModel, PrettyXLSX = ManageExcel.PretyXLS2007
Imports ManageExcel.PretyXLS2007

Namespace Municipios
Public Class MunicipioAECService

    ''' <summary>
    ''' The year and both bounds are kept because GetDetalheProfessor reuses the same range for its
    ''' absence query.
    ''' </summary>
    Dim myAnoLetivo As Integer
    Dim myInicio As DateTime
    Dim myFim As DateTime

    ''' <summary>
    ''' Filled only by LoadData, which runs only from the constructor; every query method reads this
    ''' list.
    ''' </summary>
    Dim myData As List(Of Info)

    ''' <summary>
    ''' Loading happens here, so an instance reflects the database as it was when it was created.
    ''' </summary>
    Public Sub New(anoLetivo As Integer, inicio As DateTime, fim As DateTime)
        myAnoLetivo = anoLetivo
        myInicio = inicio
        myFim = fim
        LoadData()
    End Sub

    Private Sub LoadData()
        ' The query pairs each summary with every enrollment line of its class, so one lesson
        ' appears once per line; that is why the counting code applies Distinct. Only the Date
        ' part of each bound is sent as a parameter.
        myData = SQL.Q(BdItem.Galmelio, "select C_Disciplina.PK_Disciplina, M_Turma.PK_Turma, p.FK_Professor, FK_Ano, Designacao, NomeExtenso, s.HoraInicio, s.HoraTermo, s.DataSumario, s.DescricaoSumario, PK_LinhaMatricula, fk_aluno from C_MatrizCurricular mc join C_Disciplina on mc.FK_Disciplina = PK_Disciplina join M_OfertaCurricular oc on oc.FK_MatrizCurricular = PK_MatrizCurricular join M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join M_Turma on oc.FK_Turma = PK_Turma join M_LinhaMatricula lm on PK_OfertaTurno = lm.FK_OfertaTurno join M_Matricula on lm.fk_matricula = pk_matricula left join P_ProfessorSumario s on s.FK_OfertaTurno = PK_OfertaTurno left join p_professorpresentesumario p on s.pk_professorsumario = fk_professorsumario where mc.DisciplinaAEC = 1 and AnoLectivo = @myAnoLetivo and s.datasumario between @myInicio and @myFim",
                             SQL.Parameter("myAnoLetivo", myAnoLetivo),
                             SQL.Parameter("myInicio", myInicio.Date),
                             SQL.Parameter("myFim", myFim.Date)).ToTypedList(Of Info)()
    End Sub

    Public Function GetListaProfessores() As List(Of Professor)
        ' Distinct gives each teacher id once; the query is enumerated twice, by the name lookup
        ' and by the loop.
        Dim ids = (From l In myData Select l.FK_Professor).Distinct()
        Dim Nomes = EnsinoBasico.UtilService.HashNomesProfessores(ids)
        Dim lstProf As New List(Of Professor)
        For Each id In ids
            ' A lesson is a distinct date, start and end triple, so one 10:00-11:00 summary
            ' repeated over 20 enrollment rows counts as 1.
            Dim aulas = (From l In myData Where l.FK_Professor = id Select l.DataSumario, l.HoraInicio, l.HoraTermo).Distinct.Count
            ' Ids missing from the name lookup get the not-found text passed as the alternative to
            ' Try.
            lstProf.Add(New Professor With {.IdProfessor = id, .Professor = Nomes.Try(id, "Professor não encontrado"), .NumAulas = aulas})
        Next
        Return lstProf
    End Function

    Public Function GetDetalheProfessor(p As Professor) As List(Of ProfessorDetalhe)

        ' One entry per distinct combination of discipline, class, year, designation and subject
        ' name the teacher summarised.
        Dim lst = (From l In myData Where l.FK_Professor = p.IdProfessor Select l.PK_Disciplina, l.PK_Turma, l.FK_Ano, l.Designacao, l.NomeExtenso).Distinct
        ' All of the teacher's enrollment lines go into a single absence query, which is then
        ' split per class in memory.
        Dim linhas = (From l In myData Where l.FK_Professor = p.IdProfessor Select l.PK_LinhaMatricula).Distinct

        ' Absences are filtered by enrollment line, type and the report's date range.
        ' Each absence record counts as one regardless of its length.
        Dim faltas = SQL.Q(BdItem.Galmelio, "select fk_linhamatricula, datafalta, horainicio, horatermo from m_matriculafalta where fk_linhamatricula in (" & linhas.ToCsv & ") and fk_tipofalta in (1, 4) and datafalta between @myInicio and @myFim",
                           SQL.Parameter("myInicio", myInicio.Date),
                           SQL.Parameter("myFim", myFim.Date)).ToTypedList(Of Falta)()

        ' Maps a year id to its abbreviated name; it is reloaded on every call.
        Dim anos = New GalmelioDal.DALIDENT.NomeAnoEscolarCollection().Load().ToDictionary(Function(x) x.Pk_NomeAnoEscolar, Function(f) f.NomeAbreviadoParaTurma)

        Dim lstRes = New List(Of ProfessorDetalhe)

        For Each l In lst
            ' Rows are matched to the entry by subject name, year and designation; the discipline
            ' and class ids are not compared.
            Dim aulas = (From s In myData Where s.FK_Professor = p.IdProfessor And s.NomeExtenso = l.NomeExtenso And s.FK_Ano = l.FK_Ano And s.Designacao = l.Designacao Select s.DataSumario, s.HoraInicio, s.HoraTermo).Distinct
            Dim LinhasTurma = (From s In myData Where s.FK_Professor = p.IdProfessor And s.NomeExtenso = l.NomeExtenso And s.FK_Ano = l.FK_Ano And s.Designacao = l.Designacao Select s.PK_LinhaMatricula).Distinct.ToList()
            Dim numAulas As Integer = aulas.Count
            Dim numHoras = New TimeSpan()
            ' Each distinct lesson adds its end minus its start, so lessons of 10:00-11:30 and
            ' 14:00-15:00 give NumHoras 2.5.
            For Each a In aulas
                Dim inicio = a.DataSumario.AddTime(a.HoraInicio)
                Dim termo = a.DataSumario.AddTime(a.HoraTermo)
                numHoras = numHoras.Add(termo - inicio)
            Next
            ' Keeps the absences whose enrollment line belongs to this class; the duration sum
            ' below follows the same pattern as the lesson hours.
            Dim faltasLinhas = faltas.FindAll(Function(x) LinhasTurma.Contains(x.fk_linhamatricula))
            Dim numFaltasAulas As Integer = faltasLinhas.Count
            Dim numFaltasHoras = New TimeSpan()
            For Each f In faltasLinhas
                Dim inicio = f.datafalta.AddTime(f.horainicio)
                Dim termo = f.datafalta.AddTime(f.horatermo)
                numFaltasHoras = numFaltasHoras.Add(termo - inicio)
            Next
            ' The description is part of the distinct key, so two summaries in the same slot with
            ' different text are listed separately.
            Dim sumarios = (From s In myData Where s.FK_Professor = p.IdProfessor And s.NomeExtenso = l.NomeExtenso And s.FK_Ano = l.FK_Ano And s.Designacao = l.Designacao Select s.DataSumario, s.DescricaoSumario, s.HoraInicio, s.HoraTermo).Distinct
            Dim lstSumarios = New List(Of Sumarios)
            ' DataHora is the date from To_ddmmyyyy_ZeroPadded, a space, then the start and end
            ' strings joined by a hyphen.
            sumarios.ToList.ForEach(Sub(x) lstSumarios.Add(New Sumarios With {.DataHora = x.DataSumario.To_ddmmyyyy_ZeroPadded & " " & x.HoraInicio & "-" & x.HoraTermo, .Sumario = x.DescricaoSumario}))

            lstRes.Add(New ProfessorDetalhe With {.IdDisciplina = l.PK_Disciplina,
                                                  .IdTurma = l.PK_Turma,
                                                  .TurmaDisciplina = anos.Try(l.FK_Ano, "") & " " & l.Designacao & " - " & l.NomeExtenso,
                                                  .Disciplina = l.NomeExtenso,
                                                  .IdAno = l.FK_Ano,
                                                  .IdProfessor = p.IdProfessor,
                                                  .Professor = p.Professor,
                                                  .NumAulas = numAulas,
                                                  .NumHoras = numHoras.TotalHours,
                                                  .NumFaltasAulas = numFaltasAulas,
                                                  .NumFaltasHoras = numFaltasHoras.TotalHours,
                                                  .AlunosIds = New List(Of Integer)(),
                                                  .Sumarios = lstSumarios})
        Next

        Return lstRes
    End Function


    Public Function GetExcel() As List(Of Cell())

        ' The teacher list is built here and each teacher is expanded below.
        Dim lstProf = GetListaProfessores()

        Dim res As New List(Of Cell())
        Dim hc As Short = 64

        Dim Center = HorizontalAlignment.Center
        Dim Left = HorizontalAlignment.Left

        'TITULO
        Dim LinhaTitulo As New List(Of Cell)
        ' The title row holds a single cell; the header and data rows hold six.
        LinhaTitulo.Add(New Cell("Disciplinas AEC", 6, hc, Center))
        res.Add(LinhaTitulo.ToArray)

        'CABEÇALHO
        Dim LinhaCab As New List(Of Cell)
        ' The header order must match the cell order of each data row added in the loop below.
        LinhaCab.Add(New Cell("Professor", 1, hc, Center))
        LinhaCab.Add(New Cell("Turma / Disciplina", 1, hc, Center))
        LinhaCab.Add(New Cell("Horas de sumário (docente)", 1, hc, Center))
        LinhaCab.Add(New Cell("N.º de sumário (docente)", 1, hc, Center))
        LinhaCab.Add(New Cell("Horas de faltas (alunos)", 1, hc, Center))
        LinhaCab.Add(New Cell("N.º de faltas (alunos)", 1, hc, Center))
        res.Add(LinhaCab.ToArray)

        ' Sorted by name; each teacher runs a full GetDetalheProfessor call, including its own
        ' absence query and year lookup.
        For Each prof In lstProf.OrderBy(Function(x) x.Professor)
            Dim PD = GetDetalheProfessor(prof)
            For Each d In PD
                Dim temp2 As New List(Of Cell)
                temp2.Add(New Cell(prof.Professor, 1, hc, Left))
                temp2.Add(New Cell(d.TurmaDisciplina, 1, hc, Left))
                ' CStr formats the hour totals with the current culture, so the decimal separator
                ' depends on the machine.
                temp2.Add(New Cell(CStr(d.NumHoras), 1, hc, Center))
                temp2.Add(New Cell(CStr(d.NumAulas), 1, hc, Center))
                temp2.Add(New Cell(CStr(d.NumFaltasHoras), 1, hc, Center))
                temp2.Add(New Cell(CStr(d.NumFaltasAulas), 1, hc, Center))
                res.Add(temp2.ToArray)
            Next
        Next

        Return res
    End Function

    ''' <summary>
    ''' One row of the constructor query: a summary joined with one enrollment line and one present
    ''' teacher.
    ''' </summary>
    Public Class Info
        Public Property PK_Disciplina As Integer
        Public Property PK_Turma As Integer
        Public Property FK_Professor As Integer
        Public Property FK_Ano As Integer
        Public Property Designacao As String
        Public Property NomeExtenso As String
        Public Property HoraInicio As String
        Public Property HoraTermo As String
        Public Property DataSumario As DateTime
        Public Property DescricaoSumario As String
        Public Property PK_LinhaMatricula As Integer
        Public Property fk_aluno As Integer
    End Class

    ''' <summary>
    ''' One absence record; its times are strings that are combined with datafalta when hours are
    ''' summed.
    ''' </summary>
    Public Class Falta
        Public Property fk_linhamatricula As Integer
        Public Property datafalta As DateTime
        Public Property horainicio As String
        Public Property horatermo As String
    End Class

    ''' <summary>
    ''' One teacher with the count of distinct lessons summarised in the range.
    ''' </summary>
    Public Class Professor
        Public Property IdProfessor As Integer
        Public Property Professor As String
        Public Property NumAulas As Integer
        ''' <summary>The teacher's name (Professor).</summary>
        Public ReadOnly Property Nome As String
            Get
                Return Professor
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Totals for one teacher in one class and subject; hours are TimeSpan.TotalHours values, so
    ''' they may be fractional.
    ''' </summary>
    Public Class ProfessorDetalhe
        Public Property IdDisciplina As Integer
        Public Property IdTurma As Integer
        Public Property TurmaDisciplina As String
        Public Property IdProfessor As Integer
        Public Property IdAno As Integer
        Public Property Disciplina As String
        Public Property Professor As String
        Public Property NumAulas As Integer
        Public Property NumHoras As Double
        Public Property NumFaltasAulas As Integer
        Public Property NumFaltasHoras As Double

        Public Property Sumarios As List(Of Sumarios)
        Public Property AlunosIds As List(Of Integer)
    End Class

    ''' <summary>
    ''' One summary line shown in the teacher detail: a formatted date and time slot plus its text.
    ''' </summary>
    Public Class Sumarios
        Property DataHora As String
        Property Sumario As String
    End Class

End Class
End Namespace
