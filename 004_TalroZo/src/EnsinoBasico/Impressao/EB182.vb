' Builds a per-student absence report for vocational modules, with each absence labelled by type
' letter and school-year period. Listar loads the period boundaries for the class's school year
' and clears the per-type absence counter. It then queries one student's absences in one class
' within a date range, fills a fixed column layout row by row while counting each absence type,
' and returns the rows sorted by name and date. ListarContagemDeFaltasTotal reads that counter
' afterwards, so it reflects only the most recent Listar call.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports System.Data.SqlClient

Namespace EnsinoBasico.Impressao
Public Class EB182

    ''' <summary>
    ''' Number of absence rows per absence-type id, keyed by the type id, recreated by every Listar
    ''' call.
    ''' </summary>
    Private absencesCounter As Dictionary(Of Integer, Integer)

    ''' <summary>
    ''' Period boundaries. Each period ends the day before the next one's earliest date, and the
    ''' third ends at its own latest date.
    ''' </summary>
    Private firstPeriodBeginAt As DateTime
    Private firstPeriodEndAt As DateTime
    Private secondPeriodBeginAt As DateTime
    Private secondPeriodEndAt As DateTime
    Private thirdPeriodBeginAt As DateTime
    Private thirdPeriodEndAt As DateTime

    Public Function Listar(pkTurma As Integer, pkAluno As Integer, DataInicio As Date, DataFim As Date) As DataTable

        ' Must run before the loop, because GetPeriodOfDate and SetNewAbsence read the fields it
        ' sets.
        InicializeComponent(pkTurma)

        Dim [Structure] As DataTable = GetStructure()

        Dim Consulta As SubSonic.SqlQuery = DB.Select(MatriculaFaltum.DataFaltaColumn.QualifiedName & " Data",
                                        Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina",
                                        MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " FK_GrupoOpcaoDisciplinar",
                                        MatrizModuloVocacional.DescricaoColumn.QualifiedName & "DesModulo",
                                        MatriculaFaltum.Fk_TipoFaltaColumn.QualifiedName & " FK_TipoFalta",
                                        Curso.AnoLectivoInicioColumn.QualifiedName & "AnoInicio",
                                        Curso.AnoLectivoFimColumn.QualifiedName & "AnoFim",
                                        Curso.NomeColumn.QualifiedName & "NomeCurso",
                                        Matricula.Fk_AlunoColumn.QualifiedName & " FK_Aluno")
        Consulta.From(Disciplina.Schema)
        Consulta.InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn)
        Consulta.InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn)
        Consulta.InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn)
        Consulta.InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn)
        Consulta.InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn)
        Consulta.InnerJoin(MatriculaFaltum.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn)
        Consulta.InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn)
        Consulta.InnerJoin(LinhaMatriculaModuloVocacional.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn)
        Consulta.InnerJoin(MatrizModuloVocacional.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn)

        ' The two module equalities tie the enrolment line's vocational module and the absence's
        ' module to the same module row, so each absence is returned once, for its own module.
        ' Only enrolment lines and module lines whose situation is 1 are included.
        Dim Comando As String = Consulta.BuildSqlStatement() & " WHERE " &
                            LinhaMatriculaModuloVocacional.Fk_MatrizModuloVocacionalColumn.QualifiedName & " = " &
                            MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn.QualifiedName & " AND " &
                            MatriculaFaltum.Fk_MatrizModuloVocacionalColumn.QualifiedName & " = " &
                            MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn.QualifiedName & " AND " &
                            Matricula.Fk_TurmaColumn.QualifiedName & " = @pkTurma AND " &
                            LinhaMatricula.Fk_SituacaoMatriculaColumn.QualifiedName & " = 1 AND " &
                            LinhaMatriculaModuloVocacional.Fk_SituacaoColumn.QualifiedName & " = 1 AND " &
                            Matricula.Fk_AlunoColumn.QualifiedName & " = @pkAluno AND " &
                            MatriculaFaltum.Columns.DataFalta & " >= @DataInicio AND " &
                            MatriculaFaltum.Columns.DataFalta & " <= @DataFim"

        Using Dt As DataTable =
            SQL.Q([Shared].BdItem.BaseSubSonic, Comando, SQL.Parameter(Of Integer)("pkTurma", pkTurma),
                  SQL.Parameter(Of Integer)("pkAluno", pkAluno), SQL.Parameter(Of DateTime)("DataInicio", DataInicio.Date),
                  SQL.Parameter(Of DateTime)("DataFim", DataFim.Date))

            ' Loads identity data in one call for every distinct student id in the result. A
            ' student missing from the dictionary gets an empty IdentAluno at the lookup below.
            Dim iDAL As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(Dt.Distinct("FK_Aluno"))

            For Each R As DataRow In Dt.Rows

                Dim GrupoOpcaoDisciplinar As Integer = R.Try("FK_GrupoOpcaoDisciplinar", 0)
                Dim TipoFalta As Integer = R.Try("FK_TipoFalta", 0)
                Dim fk_aluno As Integer = R.Try("FK_Aluno", 0)
                Dim AnoInicio As Integer = R.Try("AnoInicio", 0)
                ' The course end year is reported as the stored value plus one, so a stored 7
                ' becomes 8, and a missing value becomes 1.
                Dim AnoFim As Integer = R.Try("AnoFim", 0) + 1
                Dim NomeCurso As String = R.Try(Of String)("NomeCurso", "")
                ' A missing absence date falls back to a fixed early date, which GetPeriodOfDate
                ' labels 0 unless a period range covers it.
                Dim Data As DateTime = R.Try(Of DateTime)("Data", New DateTime(1900, 1, 1))
                ' The discipline name gets the option-group suffix built from the group id.
                Dim Disciplina As String = R.Try("Disciplina") & UtilService.ConstroiGrupoOpcaoDisciplinar(GrupoOpcaoDisciplinar, False)
                Dim Modulo As String = R.Try(Of String)("DesModulo", "")
                Dim Faltas As String = GetAbsenceLetter(TipoFalta)
                Dim Periodo As Integer = GetPeriodOfDate(Data)

                Dim Aluno As IdentAluno = iDAL.Try(fk_aluno, New IdentAluno)

                ' Values must follow the column order of GetStructure. Periodo is an Integer
                ' stored in a String column, so 2 becomes "2".
                [Structure].Rows.Add(Aluno.Nome, Aluno.NumeroProcesso, Data, Disciplina, Modulo, Faltas, Periodo, AnoInicio, AnoFim, NomeCurso)

                ' Counted once per output row, so the summary totals match the rows returned.
                SetNewAbsence(TipoFalta)

            Next

        End Using

        ' ToTable copies the rows into a new table in view order, ordered by student name and then
        ' absence date.
        Using Dv As DataView = [Structure].DefaultView
            Dv.Sort = "Nome, Data"
            [Structure] = Dv.ToTable()
        End Using

        Return [Structure]

    End Function

    ''' <summary>
    ''' Produces one "count+letter" entry per absence type, ordered by type id and joined with "; ".
    ''' For example, counts {4:1, 1:3} give "3(I); 1(J)", and an unmapped type 9 with 2 rows adds
    ''' "2n/a". An empty counter gives an empty string. Listar must have run first so that
    ''' absencesCounter is not Nothing.
    ''' </summary>
    Public Function ListarContagemDeFaltasTotal() As String

        Dim result As String

        Dim items As New List(Of String)

        For Each pair In absencesCounter.OrderBy(Function(x) x.Key)
            items.Add(StringExt.FormatWith("{0}{1}", pair.Value, GetAbsenceLetter(pair.Key)))
        Next

        result = String.Join("; ", items).Trim()
        Return result

    End Function

    ''' <summary>
    ''' Empty table whose column order defines the argument order used by Rows.Add in Listar.
    ''' </summary>
    Private Function GetStructure() As DataTable

        Dim [structure] As New DataTable
        [structure].Columns.Add("Nome", GetType(String))
        [structure].Columns.Add("NumProcesso", GetType(Integer))
        [structure].Columns.Add("Data", GetType(DateTime))
        [structure].Columns.Add("Disciplina", GetType(String))
        [structure].Columns.Add("Modulo", GetType(String))
        [structure].Columns.Add("Faltas", GetType(String))
        [structure].Columns.Add("Periodo", GetType(String))
        [structure].Columns.Add("AnoInicio", GetType(Integer))
        [structure].Columns.Add("AnoFim", GetType(Integer))
        [structure].Columns.Add("NomeCurso", GetType(String))

        Return [structure]

    End Function

    Private Sub InicializeComponent(classID As Integer)

        absencesCounter = New Dictionary(Of Integer, Integer)

        FillPeriodRange(classID)

    End Sub

    ''' <summary>
    ''' Derives the period ranges from the dates the service returns for periods 1 to 3 of the
    ''' class's school year. For example, if period 2's earliest date is day D, period 1 covers
    ''' period 1's earliest date through D-1. Each period must return at least one date, since Min
    ''' and Max throw on an empty list.
    ''' </summary>
    Private Sub FillPeriodRange(classID As Integer)

        Dim class_object As New Turma(classID)
        Dim anoLectivoService As New AnoLectivoService()

        Dim firstPeriodDates As List(Of DateTime) = anoLectivoService.DaDatasPeriodoAnoLectivo(1, class_object.AnoLectivo, False)
        Dim secondPeriodDates As List(Of DateTime) = anoLectivoService.DaDatasPeriodoAnoLectivo(2, class_object.AnoLectivo, False)
        Dim thirdPeriodDates As List(Of DateTime) = anoLectivoService.DaDatasPeriodoAnoLectivo(3, class_object.AnoLectivo, False)

        firstPeriodBeginAt = firstPeriodDates.Min()
        firstPeriodEndAt = secondPeriodDates.Min().AddDays(-1)
        secondPeriodBeginAt = secondPeriodDates.Min()
        secondPeriodEndAt = thirdPeriodDates.Min().AddDays(-1)
        thirdPeriodBeginAt = thirdPeriodDates.Min()
        thirdPeriodEndAt = thirdPeriodDates.Max()

    End Sub

    ''' <summary>
    ''' A type not yet seen starts from 0, so its first absence stores 1.
    ''' </summary>
    Private Sub SetNewAbsence(absenceID As Integer)

        Dim foundAbsence = absencesCounter.Try(absenceID, 0)
        foundAbsence += 1
        absencesCounter(absenceID) = foundAbsence

    End Sub

    ''' <summary>
    ''' Ranges are checked in period order and the first match wins. A date outside all three ranges
    ''' returns 0.
    ''' </summary>
    Private Function GetPeriodOfDate(value As DateTime) As Integer

        If (value.IsBetween(firstPeriodBeginAt, firstPeriodEndAt)) Then
            Return 1
        ElseIf value.IsBetween(secondPeriodBeginAt, secondPeriodEndAt) Then
            Return 2
        ElseIf value.IsBetween(thirdPeriodBeginAt, thirdPeriodEndAt) Then
            Return 3
        End If

        Return 0

    End Function

    ''' <summary>
    ''' Maps absence-type ids 1 to 6 to the bracketed letter shown in the report and the summary.
    ''' Any other id, including 0 for a missing type, yields "n/a".
    ''' </summary>
    Private Function GetAbsenceLetter(absenceID As Integer) As String

        Select Case absenceID
            Case 1
                Return "(I)"
            Case 2
                Return "(M)"
            Case 3
                Return "(D)"
            Case 4
                Return "(J)"
            Case 5
                Return "(P)"
            Case 6
                Return "(TPC)"
            Case Else
                Return "n/a"
        End Select

    End Function

End Class
End Namespace
