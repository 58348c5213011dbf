Imports BriteRix.DALDTOs
Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>
    ''' What the web pages ask of a class beyond TurmaService (whose members it keeps): a
    ''' teacher's place in it, its shifts and their students, its summaries by month, and the
    ''' FCT (work placement) lists and marks.
    ''' </summary>
    Partial Public Class TurmaWebService
        Inherits TurmaService

        Private Shared ReadOnly Property Cnn As String
            Get
                Return DataService.GetInstance("SubSonicProvider").DefaultConnectionString
            End Get
        End Property

        ''' <summary>True when the teacher gives (ProfessorTurno) a shift of a subject of the class.</summary>
        Public Function CkeckProfessorDaTurma(ByVal IDProfessor As Integer, ByVal IDTurma As Integer) As Boolean
            Return MilaLia.Core.SQL.S(Of Integer)(Cnn,
                "SELECT COUNT(*) FROM M_ProfessorTurno INNER JOIN M_OfertaTurno ON M_ProfessorTurno.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno " &
                "INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                "WHERE M_ProfessorTurno.FK_Professor = @Professor AND M_OfertaCurricular.FK_Turma = @Turma",
                MilaLia.Core.SQL.Parameter("@Professor", IDProfessor), MilaLia.Core.SQL.Parameter("@Turma", IDTurma)) > 0
        End Function

        ''' <summary>The shifts of all subjects of the class.</summary>
        Public Function DaListaOfertasTurnoTurma(ByVal IDTurma As Integer) As List(Of Integer)
            Return DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).From(OfertaTurno.Schema) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet.Tables(0).Distinct(OfertaTurno.Columns.Pk_OfertaTurno)
        End Function

        ''' <summary>
        ''' True when two shifts have a student in common (an enrolment line of one and of the other
        ''' in the same enrolment), so that lessons of both at the same time would clash.
        ''' </summary>
        Public Function CheckOfertasTurnosDoMesmoGrupoAlunos(ByVal IDOfertaTurno1 As Integer, ByVal IDOfertaTurno2 As Integer) As Boolean
            Return MilaLia.Core.SQL.S(Of Integer)(Cnn,
                "SELECT COUNT(*) FROM M_LinhaMatricula A INNER JOIN M_LinhaMatricula B ON A.FK_Matricula = B.FK_Matricula " &
                "WHERE A.FK_OfertaTurno = @Turno1 AND B.FK_OfertaTurno = @Turno2 AND A.FK_SituacaoMatricula <> 5 AND B.FK_SituacaoMatricula <> 5",
                MilaLia.Core.SQL.Parameter("@Turno1", IDOfertaTurno1), MilaLia.Core.SQL.Parameter("@Turno2", IDOfertaTurno2)) > 0
        End Function

        ''' <summary>The subjects a student of the class takes (his enrolment lines), in the order of the offers.</summary>
        Public Function DaListaDisciplinasAlunoTurmaFrequenta(ByVal IDTurma As Integer, ByVal IDAluno As Integer) As List(Of DTODisciplinaTurmaAluno)
            Dim dt As DataTable = MilaLia.Core.SQL.Q(Cnn,
                "SELECT M_Matricula.PK_Matricula, M_LinhaMatricula.PK_LinhaMatricula, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, M_OfertaCurricular.Ordem, M_OfertaTurno.Numero, M_OfertaTurno.PK_OfertaTurno, " &
                "M_OfertaCurricular.PK_OfertaCurricular, C_MatrizCurricular.FK_ComponenteFormacao, M_LinhaMatricula.FK_SituacaoMatricula, M_LinhaMatricula.DataSituacao " &
                "FROM M_LinhaMatricula INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula " &
                "INNER JOIN M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno " &
                "INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
                "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                "INNER JOIN C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina " &
                "WHERE M_OfertaCurricular.FK_Turma = @Turma AND M_Matricula.FK_Aluno = @Aluno ORDER BY M_OfertaCurricular.Ordem",
                MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Aluno", IDAluno))
            Return dt.Rows.Cast(Of DataRow).Select(Function(r) New DTODisciplinaTurmaAluno(r.Try(Of Integer)("PK_Matricula", 0), r.Try(Of Integer)("PK_LinhaMatricula", 0),
                r.Try(Of Integer)("PK_Disciplina", 0), r.Try(Of String)("NomeExtenso", ""), r.Try(Of Integer)("Ordem", 0), r.Try(Of Integer)("Numero", 0),
                r.Try(Of Integer)("PK_OfertaCurricular", 0), r.Try(Of Integer)("FK_ComponenteFormacao", 0), CStr(r.Try(Of Integer)("FK_SituacaoMatricula", 0)),
                If(r("DataSituacao") Is DBNull.Value, "", CDate(r("DataSituacao")).ToShortDateString())) With {.PK_OfertaTurno = r.Try(Of Integer)("PK_OfertaTurno", 0)}).ToList
        End Function

#Region "Sumários por mês"
        ''' <summary>The days of the month with at least one summary of the class.</summary>
        Public Function DaTotalDiasSumariosNoMes(ByVal IDTurma As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As Integer
            Return MilaLia.Core.SQL.S(Of Integer)(Cnn,
                "SELECT COUNT(DISTINCT CONVERT(DATE, DataSumario)) FROM P_ProfessorSumario WHERE FK_Turma = @Turma AND YEAR(DataSumario) = @Ano AND MONTH(DataSumario) = @Mes",
                MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Ano", Ano), MilaLia.Core.SQL.Parameter("@Mes", Mes))
        End Function

        ''' <summary>The lesson times summarised in the class in the month (one summary per lesson time).</summary>
        Public Function DaTotalTemposLectivosSumariosNoMes(ByVal IDTurma As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As Integer
            Return MilaLia.Core.SQL.S(Of Integer)(Cnn,
                "SELECT COUNT(*) FROM P_ProfessorSumario WHERE FK_Turma = @Turma AND YEAR(DataSumario) = @Ano AND MONTH(DataSumario) = @Mes",
                MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Ano", Ano), MilaLia.Core.SQL.Parameter("@Mes", Mes))
        End Function

        ''' <summary>
        ''' Same, for one student: lessons of his subjects given to the whole class (shift 0) or to
        ''' his shifts, from his enrolment date and, when he left, up to the date of that situation.
        ''' </summary>
        Public Function DaTotalTemposLectivosSumariosNoMes(ByVal IDTurma As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal Disciplinas As List(Of Integer), ByVal Turnos As List(Of Integer),
                                                           ByVal DataMatricula As String, ByVal DataSituacao As String) As Integer
            Dim parametros As New List(Of SqlClient.SqlParameter) From {MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Ano", Ano), MilaLia.Core.SQL.Parameter("@Mes", Mes)}
            Dim sql As String = "SELECT COUNT(*) FROM P_ProfessorSumario WHERE FK_Turma = @Turma AND YEAR(DataSumario) = @Ano AND MONTH(DataSumario) = @Mes" &
                " AND FK_Disciplina IN " & UtilService.ParametrosIN("Disciplina", If(Disciplinas, New List(Of Integer)), parametros) &
                " AND FK_OfertaTurno IN " & UtilService.ParametrosIN("Turno", New List(Of Integer) From {0}.Concat(If(Turnos, New List(Of Integer))), parametros)
            If Trim(DataMatricula & "") <> "" Then
                sql &= " AND CONVERT(DATE, DataSumario) >= @Inicio"
                parametros.Add(MilaLia.Core.SQL.Parameter("@Inicio", UtilService.CDateMinha(DataMatricula).Date))
            End If
            If Trim(DataSituacao & "") <> "" Then
                sql &= " AND CONVERT(DATE, DataSumario) <= @Fim"
                parametros.Add(MilaLia.Core.SQL.Parameter("@Fim", UtilService.CDateMinha(DataSituacao).Date))
            End If
            Return MilaLia.Core.SQL.S(Of Integer)(Cnn, sql, parametros.ToArray())
        End Function
#End Region

#Region "FCT"
        ''' <summary>The class's FCT students whom the teacher supervises.</summary>
        Public Function DaListaAlunosFCT_DoProfessor(ByVal IDTurma As Integer, ByVal IDProfessor As Integer) As List(Of DTOAlunosFCT)
            Return DaListaAlunosFCT(IDTurma).Where(Function(a) a.FK_Orientador = IDProfessor).ToList
        End Function

        ''' <summary>
        ''' The FCT marks of the class's students (of those given, when the list is not empty) in
        ''' each year of the course: the final mark of the FCT subject in that year's class and the
        ''' date of its last module grade; the final FCT mark is that of the qualification.
        ''' </summary>
        Public Function DaListaAlunosParaAvaliacaoFCT(ByVal IDTurma As Integer, ByVal IDEscola As Integer, ByVal Alunos As List(Of Integer)) As List(Of DTOAlunoParaAvaliacaoFCT)
            Dim lista As New List(Of DTOAlunoParaAvaliacaoFCT)
            Dim turmas As List(Of Integer) = DaLista3TurmasCurso(IDTurma, IDEscola)
            Dim habilitacoes As New HabilitacaoService
            For Each aluno In DaListaAlunosTurma(IDTurma)
                If Alunos IsNot Nothing AndAlso Alunos.Count > 0 AndAlso Not Alunos.Contains(aluno.FK_Aluno) Then Continue For
                Dim dto As New DTOAlunoParaAvaliacaoFCT With {.FK_Aluno = aluno.FK_Aluno, .Numero_Processo = aluno.Processo, .Nome_Aluno = aluno.NomeAluno}
                For ano As Integer = 0 To Math.Min(turmas.Count, 3) - 1
                    Dim r As DataRow = NotaFCT(turmas(ano), aluno.FK_Aluno)
                    If r Is Nothing Then Continue For
                    Dim nota As Double = r.Try(Of Double)("ClassificacaoFinal", 0)
                    Dim data As String = If(r("DataNota") Is DBNull.Value, "", CDate(r("DataNota")).ToShortDateString())
                    Dim anoLectivo As Integer = r.Try(Of Integer)("AnoLectivo", 0)
                    Select Case ano
                        Case 0 : dto.FKTurma_1Ano = turmas(ano) : dto.Nota_1Ano = nota : dto.Data_1Ano = data : dto.AnoLectivo_1Ano = anoLectivo
                        Case 1 : dto.FKTurma_2Ano = turmas(ano) : dto.Nota_2Ano = nota : dto.Data_2Ano = data : dto.AnoLectivo_2Ano = anoLectivo
                        Case 2 : dto.FKTurma_3Ano = turmas(ano) : dto.Nota_3Ano = nota : dto.Data_3Ano = data : dto.AnoLectivo_3Ano = anoLectivo
                    End Select
                Next
                Dim h As New Habilitacao(Habilitacao.Columns.Fk_Matricula, aluno.IDMatricula)
                If Not h.IsNew AndAlso h.FctHasValue Then dto.Nota_Final = h.Fct
                lista.Add(dto)
            Next
            Return lista
        End Function

        Private Function NotaFCT(ByVal IDTurma As Integer, ByVal IDAluno As Integer) As DataRow
            Dim dt As DataTable = MilaLia.Core.SQL.Q(Cnn,
                "SELECT M_LinhaMatricula.ClassificacaoFinal, M_Turma.AnoLectivo, (SELECT MAX(M_LinhaMatriculaModulo.DataNota) FROM M_LinhaMatriculaModulo WHERE M_LinhaMatriculaModulo.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula) AS DataNota " &
                "FROM M_LinhaMatricula INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula " &
                "INNER JOIN M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno " &
                "INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular " &
                "INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma " &
                "INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular " &
                "INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular " &
                "INNER JOIN C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina " &
                "WHERE M_OfertaCurricular.FK_Turma = @Turma AND M_Matricula.FK_Aluno = @Aluno AND C_Disciplina.NomeExtenso LIKE @FCT",
                MilaLia.Core.SQL.Parameter("@Turma", IDTurma), MilaLia.Core.SQL.Parameter("@Aluno", IDAluno), MilaLia.Core.SQL.Parameter("@FCT", CursoService.NomeDisciplinaFCT & "%"))
            Return If(dt.Rows.Count = 0, Nothing, dt.Rows(0))
        End Function
#End Region

        ''' <summary>
        ''' The final-project (PAP) students the teacher supervises in every class of the school year,
        ''' as DaListaAlunosPAP gives them; IDTurma's class is not left out (the callers skip the
        ''' students they already have).
        ''' </summary>
        Public Function DaListaAlunosPAP_DoProfessor(ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal IDProfessor As Integer) As List(Of DTOAlunosPAP)
            Dim turmas As List(Of Integer) = DB.Select(MatriculaAlunoPAP.Columns.Fk_Turma).From(MatriculaAlunoPAP.Schema) _
                .InnerJoin(Turma.Pk_TurmaColumn, MatriculaAlunoPAP.Fk_TurmaColumn) _
                .Where(MatriculaAlunoPAP.Columns.Fk_ProfessorOrientador).IsEqualTo(IDProfessor) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                .ExecuteDataSet().Tables(0).Distinct(Of Integer)(MatriculaAlunoPAP.Columns.Fk_Turma)
            Return turmas.SelectMany(Function(t) DaListaAlunosPAP(t)).Where(Function(a) a.FK_Orientador = IDProfessor).ToList()
        End Function

    End Class
End Namespace
