' Answers enrolment questions for one student against the SubSonic schema: whether an enrolment
' line or class enrolment exists in a given situation, which situation or enrolment id applies,
' and which module grades qualify. Each query joins enrolment lines (LinhaMatricula) to their
' shift offer, curricular offer, class and curriculum matrix. Some queries use the SubSonic fluent
' builder directly, while others take the SQL text it builds, append hand-written WHERE and ORDER
' BY clauses, and run it through ServicoUtil.GetDataSet. The grade lookups call DaIDMatriculaAluno
' once per class, for the classes returned by TurmaService.DaLista3TurmasCurso, before they build
' their IN lists. InsereAlunoProvaRecuperacao is the only method here that writes, and it first
' checks whether a recovery exam already exists.
Imports System.Data.SqlClient
Imports SubSonic
Imports System.Collections.Generic
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions

Imports BriteRix.DALDTOs

Namespace DAL

Partial Public Class MatriculaService

    ''' <summary>
    ''' Creates one ProvaRecuperacao row for a module enrolment line in the given school year,
    ''' unless one already exists. Student, class, discipline and module are copied from the line's
    ''' joined records, and the exam is linked to the school's active recovery period.
    ''' </summary>
    Private Sub InsereAlunoProvaRecuperacao(ByVal IDLinhaMatriculaModulo As Integer, ByVal AnoLectivoActivo As Integer, ByVal IDEscola As Integer)

        Dim ServProvasRecup As New ProvasRecuperacaoService

        Dim Resultado As DataSet

        ' Stays 0 when DaEpocaRecuperacaoActiva returns Nothing, so the exam is saved with
        ' recovery period 0 rather than failing.
        Dim IDEpocaRecupActiva As Integer = 0
        Dim EpocaRecupActiva As DTOEpocasRecuperacao = ServProvasRecup.DaEpocaRecuperacaoActiva(IDEscola, AnoLectivoActivo)
        If EpocaRecupActiva IsNot Nothing Then
            IDEpocaRecupActiva = EpocaRecupActiva.PK_EpocaRecuperacao
        End If

        ' Looks for an existing exam for this line and year. Any row found skips the insert, so
        ' repeated calls for the same line and year never create duplicates.
        Resultado = DB.Select(ProvaRecuperacao.Columns.Pk_ProvaRecuperacao).From(ProvaRecuperacao.Schema).Where(ProvaRecuperacao.Columns.Fk_LinhaMatriculaModulo).IsEqualTo(IDLinhaMatriculaModulo).And(ProvaRecuperacao.Columns.AnoLectivo).IsEqualTo(AnoLectivoActivo).ExecuteDataSet()

        If Resultado.Tables(0).Rows.Count = 0 Then
            Dim AnolectivoAluno As Integer = 0
            Dim IDDisciplina As Integer = 0
            Dim IDModulo As Integer = 0
            Dim IDAluno As Integer = 0
            Dim IDTurma As Integer = 0
            Dim ResultadoModulos As DataSet
            ' Joins from the module line up to its enrolment, shift offer, curricular offer,
            ' class, curriculum matrix and module distribution. Every join is INNER, so a break
            ' anywhere in the chain yields no rows.
            ResultadoModulos = DB.Select(Turma.Columns.AnoLectivo, Matricula.Columns.Fk_Aluno, Turma.Columns.Pk_Turma, MatrizCurricular.Columns.Fk_Disciplina, DistribuicaoModulo.Columns.Fk_ModuloCurricular).From(LinhaMatriculaModulo.Schema).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn).Where(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).IsEqualTo(IDLinhaMatriculaModulo).ExecuteDataSet()

            ' With no joined row nothing is saved. The method returns silently and gives the
            ' caller no signal that the exam was not created.
            If ResultadoModulos.Tables(0).Rows.Count <> 0 Then
                ' The year stored is the caller's active year, not the class year selected in
                ' column 0. That column is read but never used.
                AnolectivoAluno = AnoLectivoActivo
                ' Columns are read by position in the Select order: 1 is Fk_Aluno, 2 is Pk_Turma,
                ' 3 is Fk_Disciplina and 4 is Fk_ModuloCurricular. Reordering the Select changes
                ' what lands in each field.
                IDAluno = ResultadoModulos.Tables(0).Rows(0)(1)
                IDTurma = ResultadoModulos.Tables(0).Rows(0)(2)
                IDDisciplina = ResultadoModulos.Tables(0).Rows(0)(3)
                IDModulo = ResultadoModulos.Tables(0).Rows(0)(4)

                ' Starts from key 0 and sets every field before Save. The exam begins with a zero
                ' grade, no grade date and FaltouProva False.
                Dim ProvaRecup = New ProvaRecuperacao(0)
                ProvaRecup.AnoLectivo = AnolectivoAluno
                ProvaRecup.Fk_LinhaMatriculaModulo = IDLinhaMatriculaModulo
                ProvaRecup.Fk_Aluno = IDAluno
                ProvaRecup.Fk_Turma = IDTurma
                ProvaRecup.Fk_Disciplina = IDDisciplina
                ProvaRecup.Fk_Modulo = IDModulo
                ProvaRecup.Nota = 0
                ProvaRecup.DataNotaHasValue = False
                ProvaRecup.Fk_EpocaRecuperacao = IDEpocaRecupActiva
                ProvaRecup.FaltouProva = False
                ProvaRecup.Save()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the enrolment line exists and its situation abbreviation does not
    ''' match "NF". A missing line and an "NF" line both give False.
    ''' </summary>
    Public Function VerificaAlunoFrequentaDisciplina(ByVal IDLinhaMatricula As Integer) As Boolean

        Dim Resultado As DataSet
        ' NotLike has no wildcard here, so it behaves as a not-equal test on the abbreviation. How
        ' case is compared depends on the database collation.
        Resultado = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula).From(LinhaMatricula.Schema).InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn).Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(IDLinhaMatricula).And(SituacaoMatricula.Columns.Abreviatura).NotLike("NF").ExecuteDataSet()
        If Resultado.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Diz qual a situacao do aluno numa disciplina, entre as turmas LTurmas
    ''' </summary>
    ''' <param name="IDAluno"></param>
    ''' <param name="IDMatriz"></param>
    ''' <param name="LTurmas"></param>
    ''' <returns>ID da Situacao. Se o aluno nao tiver matricula retorna 0</returns>
    ''' <remarks></remarks>
    Public Function GetSituacaoAlunoDisciplina(ByVal IDAluno As Integer, ByVal IDMatriz As Integer, ByVal LTurmas As List(Of Integer)) As Integer
        Dim Resultado As DataSet
        ' Collects the situation ids of every enrolment line the student has for this matrix
        ' within the given classes.
        Resultado = DB.Select(LinhaMatricula.Columns.Fk_SituacaoMatricula).From(OfertaTurno.Schema) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .Where(MatrizCurricular.Columns.Pk_MatrizCurricular).IsEqualTo(IDMatriz) _
            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
            .And(OfertaCurricular.Columns.Fk_Turma).In(LTurmas) _
            .OrderDesc(LinhaMatricula.Columns.Fk_SituacaoMatricula) _
        .ExecuteDataSet()

        ' No matching line in any listed class gives 0, the no-enrolment value promised in the
        ' summary.
        If Resultado.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        Return CInt(Resultado.Tables(0).Rows(0).Item(0))
    End Function

    ''' <summary>
    ''' Verifica se o aluno esta matriculado na turma e disciplina (exclui matriculas com situacao 5)
    ''' </summary>
    ''' <param name="IDOfertaCurricular"></param>
    ''' <param name="IDAluno"></param>
    ''' <param name="IDTurma"></param>
    ''' <param name="IDDisciplina"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VerificaAlunoFrequentaDisciplinaPelaOfertaCurr(ByVal IDOfertaCurricular As Integer, ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal IDDisciplina As Integer) As Boolean
        Dim Resultado As DataSet
        ' Applies all four filters at once: curricular offer, student, class and discipline,
        ' joined through the matrix to Disciplina.
        Resultado = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula).From(OfertaTurno.Schema).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular).And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(Disciplina.Columns.Pk_Disciplina).IsEqualTo(IDDisciplina).And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).ExecuteDataSet()

        If Resultado.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        ' The selected column is the line's primary key, so this DBNull test only matters if the
        ' provider returns a null key.
        If Resultado.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Verifica se o aluno esta matriculado na turma e disciplina (exclui matriculas com situacao 5)
    ''' </summary>
    ''' <param name="IDOfertaCurricular"></param>
    ''' <param name="IDAluno"></param>
    ''' <param name="ListaIDTurmas"></param>
    ''' <param name="IDDisciplina"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function VerificaAlunoFrequentaDisciplinaPelaOfertaCurr(ByVal IDOfertaCurricular As Integer, ByVal IDAluno As Integer, ByVal ListaIDTurmas As List(Of Integer), ByVal IDDisciplina As Integer) As Boolean

        Dim Resultado As DataSet
        ' Matches the single-class overload except that the class must be one of ListaIDTurmas,
        ' through an IN clause.
        Resultado = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula).From(OfertaTurno.Schema) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
            .InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(IDOfertaCurricular) _
            .And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
            .And(OfertaCurricular.Columns.Fk_Turma).In(ListaIDTurmas) _
            .And(Disciplina.Columns.Pk_Disciplina).IsEqualTo(IDDisciplina) _
            .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5) _
        .ExecuteDataSet()

        If Resultado.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        If Resultado.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Checks whether enrolment IDMatricula has a line, not in situation 5, that is linked to the
    ''' module distribution. When NumeroTurno is nonzero, that line must also belong to the shift
    ''' with that number.
    ''' </summary>
    Public Function VerificaAlunoFrequentaDisciplinaPelaDistribTurno(ByVal IDDistribuicaoModulo As Integer, ByVal NumeroTurno As Integer, ByVal IDMatricula As Integer) As Boolean

        Dim Resultado As DataSet
        Dim SQLstring As String

        ' Only the SELECT and JOIN text comes from SubSonic. The filters are appended as raw SQL,
        ' because the shift condition is optional.
        SQLstring = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula).From(OfertaTurno.Schema) _
                    .InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                    .InnerJoin(LinhaMatriculaModulo.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).BuildSqlStatement()

        ' The integer ids are concatenated straight into the SQL text.
        SQLstring = SQLstring & "WHERE (" & LinhaMatriculaModulo.Columns.Fk_DistribuicaoModulo & " = " & IDDistribuicaoModulo & ") AND (" & LinhaMatricula.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5) "

        ' For an Integer, Nothing is 0. So 0 means "any shift", and for example 2 adds the
        ' condition that the shift Numero equals 2.
        If NumeroTurno <> Nothing Then

            SQLstring = SQLstring & " AND (" & OfertaTurno.Columns.Numero & " = " & NumeroTurno & ") "

        End If

        ' Runs the hand-built text against the default connection string of the "SubSonicProvider"
        ' data provider.
        Resultado = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLstring)

        If Resultado.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        If Resultado.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' True when the student has at least one line in a curricular offer of the class whose
    ''' situation abbreviation matches "X". With no wildcard, that is an exact match.
    ''' </summary>
    Public Function VerificaAlunoMatriculado(ByVal IDAluno As Integer, ByVal IDTurma As Integer) As Boolean
        Dim Resultado As DataSet
        Resultado = DB.Select(LinhaMatricula.Columns.Pk_LinhaMatricula).From(LinhaMatricula.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(SituacaoMatricula.Columns.Abreviatura).Like("X").ExecuteDataSet()


        If Resultado.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        Return True
    End Function

    Public Function GetAlunosMatriculados(ByVal IDTurma As Integer) As List(Of Integer)

        Dim LIDAlunos As New List(Of Integer)
        Dim Resultado As DataSet
        ' Uses the same "X" situation filter as VerificaAlunoMatriculado, but returns every
        ' student in the class rather than testing one.
        Resultado = DB.Select(Matricula.Columns.Fk_Aluno).From(LinhaMatricula.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(SituacaoMatricula.Pk_SituacaoMatriculaColumn, LinhaMatricula.Fk_SituacaoMatriculaColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(SituacaoMatricula.Columns.Abreviatura).Like("X").ExecuteDataSet()

        ' The query returns one row per enrolment line, so the rows are passed through the
        ' Distinct extension on the FK_Aluno column before they become the list.
        LIDAlunos = Resultado.Tables(0).Distinct("FK_Aluno").ToList

        Return LIDAlunos

    End Function

    ''' <summary>
    ''' Devolve o ID da Matricula de um Aluno numa turma
    ''' </summary>
    ''' <param name="IDAluno"></param>
    ''' <param name="IDTurma"></param>
    ''' <returns>ID da Matricula. Se o aluno nao tiver matricula retorna 0</returns>
    ''' <remarks></remarks>
    Public Function DaIDMatriculaAluno(ByVal IDAluno As Integer, ByVal IDTurma As Integer) As Integer

        Dim Resultado As DataSet
        ' Grouping by enrolment id, class and student collapses the many lines of one enrolment
        ' into a single row. The enrolment id is aliased as IDMatricula so it can be read by name.
        Resultado = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy), New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).ExecuteDataSet()

        If Resultado.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        ' Takes the first grouped row. With no ORDER BY, if the student had two enrolments in the
        ' class, the database decides which one comes first.
        Return CInt(Resultado.Tables(0).Rows(0)("IDMatricula"))

    End Function

    ''' <summary>
    ''' Devolve o ID da Ultima Matricula de um Aluno num ano lectivo.
    ''' </summary>
    ''' <param name="IDAluno"></param>
    ''' <param name="AnoLectivo"></param>
    ''' <returns>ID da Matricula. Se o aluno nao tiver matricula retorna 0</returns>
    ''' <remarks></remarks>
    Public Function DaIDMatriculaAlunoAnoLectivo(ByVal IDAluno As Integer, ByVal AnoLectivo As Integer, ByVal SoMatriculaAtiva As Boolean) As Integer
        Dim Resultado As DataSet
        ' Groups lines by enrolment, active flag and enrolment date, joined through the class to
        ' filter by school year. Descending DataMatricula puts the most recent enrolment in row 0.
        Resultado = DB.Select(New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy), New Aggregate(Matricula.MatriculaActivaColumn, "MatriculaAtiva", AggregateFunction.GroupBy), New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).OrderDesc(Matricula.Columns.DataMatricula).ExecuteDataSet()

        If Resultado.Tables(0).Rows.Count = 0 Then
            Return 0
        Else
            ' Reads the active flag of the most recent enrolment, with True as the fallback
            ' argument of TryGetValue.
            Dim Actva As Boolean = ServicoUtil.TryGetValue(Of Boolean)(Resultado.Tables(0).Rows(0)("MatriculaAtiva"), True)
            ' When only active enrolments are wanted and the newest one is inactive, the result is
            ' 0. An older active enrolment in the same year is never considered.
            If SoMatriculaAtiva = True Then
                If Actva = True Then
                    Return CInt(Resultado.Tables(0).Rows(0)("IDMatricula"))
                Else
                    Return 0 'coloco 0 pq o aluno com matricula inactiva nao deve aparecer caso SoMatriculaAtiva = True
                End If
            Else 'mesmo que a matricula nao esteja activa vou buscar sempre a que foi feita a data + recente
                Return CInt(Resultado.Tables(0).Rows(0)("IDMatricula"))
            End If

        End If
    End Function


    ''' <summary>
    ''' Devolve as Notas dos Modulos de uma Disciplina lecionada numa Turma e terminada em 3 Turmas posteriores do mesmo curso e onde obteve Nota>9 ou está em recuperação
    ''' </summary>
    ''' <param name="IDTurma"></param>    
    ''' <param name="IDDisciplina"></param>
    ''' <param name="IDComponenteFormacao"></param>
    ''' <param name="IDMatricula"></param> 
    ''' <param name="OrdemNaturalNosModulos"></param>
    ''' <param name="IDEscola"></param>
    ''' <returns>Dataset com as notas dos Modulos de uma Disciplina. Campos Devolvidos: Nota (double),IDModulo (int),IDTurma (int),DataNota (datetime),IDSituacao (int) </returns>
    ''' <remarks></remarks>
    Public Function DaNotasModulosAlunoTurmaDisciplina(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDComponenteFormacao As Integer, ByVal IDMatricula As Integer, ByVal OrdemNaturalNosModulos As Boolean, ByVal IDEscola As Integer) As DataSet

        ' Returns the module grades of the student in one discipline and training component. The
        ' search covers the classes from DaLista3TurmasCurso and the student's enrolment in each
        ' of those classes.
        Dim ServicoTurmas As New TurmaService
        Dim NotasModulos As DataSet
        Dim LIDTurmas As New List(Of Integer)
        LIDTurmas = ServicoTurmas.DaLista3TurmasCurso(IDTurma, IDEscola)
        Dim LIDMatriculasTodas As New List(Of Integer)
        ' Only Fk_Aluno is taken from the reference enrolment. Each class then gets its own
        ' enrolment id for the same student.
        Dim MatriculaDeReferencia As Matricula = New Matricula(IDMatricula)
        For i = 0 To LIDTurmas.Count - 1
            ' A class where the student has no enrolment adds 0 to the list, so the list keeps one
            ' entry per class.
            LIDMatriculasTodas.Add(DaIDMatriculaAluno(MatriculaDeReferencia.Fk_Aluno, LIDTurmas.Item(i)))
        Next
        Dim SQLstring As String = ""
        ' The natural-order branch also joins ModuloCurricular, which is needed for ordering by
        ' module Numero. The other branch leaves row order to the database.
        If OrdemNaturalNosModulos = True Then
            SQLstring = DB.Select(LinhaMatriculaModulo.Columns.Nota, DistribuicaoModulo.Columns.Fk_ModuloCurricular, OfertaCurricular.Columns.Fk_Turma, LinhaMatriculaModulo.Columns.DataNota, LinhaMatriculaModulo.Columns.Fk_SituacaoModulo).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
        .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
        .InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn) _
        .BuildSqlStatement()

            ' A module row qualifies when its grade is above 9 or its module status id is 4. A
            ' Nota of 9.5 is kept, but 9 is dropped unless its status is 4. Rows are ordered by
            ' module number.
            SQLstring = SQLstring & " WHERE (" & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
                 MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " In " & UtilService.BuildIN(LIDTurmas, "") & ") AND (" & LinhaMatricula.Columns.Fk_Matricula & " In " & UtilService.BuildIN(LIDMatriculasTodas, "") & ") AND ((" & LinhaMatriculaModulo.Columns.Nota & " > 9) OR (" & LinhaMatriculaModulo.Columns.Fk_SituacaoModulo & " = 4)) "
            ' The column is qualified with its table name, so Numero is not ambiguous against
            ' other joined tables.
            SQLstring = SQLstring & "ORDER BY " & Tables.ModuloCurricular & "." & ModuloCurricular.Columns.Numero & " "
        Else
            SQLstring = DB.Select(LinhaMatriculaModulo.Columns.Nota, DistribuicaoModulo.Columns.Fk_ModuloCurricular, OfertaCurricular.Columns.Fk_Turma, LinhaMatriculaModulo.Columns.DataNota, LinhaMatriculaModulo.Columns.Fk_SituacaoModulo).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
        .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
        .BuildSqlStatement()

            ' Uses the same filter as the ordered branch: grade above 9 or module status 4,
            ' restricted to the class list and enrolment list built from BuildIN.
            SQLstring = SQLstring & " WHERE (" & MatrizCurricular.Columns.Fk_Disciplina & " = " & IDDisciplina & ") AND (" & _
                  MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " In " & UtilService.BuildIN(LIDTurmas, "") & ") AND (" & LinhaMatricula.Columns.Fk_Matricula & " In " & UtilService.BuildIN(LIDMatriculasTodas, "") & ") AND ((" & LinhaMatriculaModulo.Columns.Nota & " > 9) OR (" & LinhaMatriculaModulo.Columns.Fk_SituacaoModulo & " = 4)) "
        End If
        ' Columns come back in Select order: Nota, Fk_ModuloCurricular, Fk_Turma, DataNota and
        ' Fk_SituacaoModulo.
        NotasModulos = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLstring)

        Return NotasModulos

    End Function

    ''' <summary>
    ''' Verifica se o aluno tem nota num Modulo de uma Disciplina, obtida entre duas datas, nas 3 Turmas do mesmo curso
    ''' </summary>
    ''' <param name="IDTurma"></param>    
    ''' <param name="IDDisciplina"></param>
    ''' <param name="IDComponenteFormacao"></param>
    ''' <param name="IDMatricula"></param> 
    ''' <param name="IDModulo"></param>
    ''' <param name="IDEscola"></param>
    ''' <param name="DataInicioPeriodo"></param>
    ''' <param name="DataFimPeriodo"></param>
    ''' <returns>True se existir nota no periodo</returns>
    ''' <remarks></remarks>
    Public Function DaNotaModuloAlunoTurmaDisciplinaEntreDatas(ByVal IDTurma As Integer, ByVal IDDisciplina As Integer, ByVal IDComponenteFormacao As Integer, ByVal IDMatricula As Integer, ByVal IDModulo As Integer, ByVal IDEscola As Integer, ByVal DataInicioPeriodo As Date, ByVal DataFimPeriodo As Date) As Boolean

        ' Returns True when the student has a grade row for the module, dated within the period,
        ' in any of the three classes from DaLista3TurmasCurso.
        Dim Resultado As New DataSet

        Dim ServicoTurmas As New TurmaService
        Dim LIDTurmas As New List(Of Integer)
        ' The IN clauses below index positions 0, 1 and 2 directly. Both this list and
        ' LIDMatriculasTodas must therefore hold at least three entries, and any beyond the third
        ' are ignored.
        LIDTurmas = ServicoTurmas.DaLista3TurmasCurso(IDTurma, IDEscola)
        Dim LIDMatriculasTodas As New List(Of Integer)
        Dim MatriculaDeReferencia As Matricula = New Matricula(IDMatricula)
        For i = 0 To LIDTurmas.Count - 1
            LIDMatriculasTodas.Add(DaIDMatriculaAluno(MatriculaDeReferencia.Fk_Aluno, LIDTurmas.Item(i)))
        Next

        Dim SQLstring As String

        SQLstring = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoModulo.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
        .InnerJoin(LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn, DistribuicaoModulo.Pk_DistribuicaoModuloColumn) _
        .InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn) _
        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
        .BuildSqlStatement()

        ' Dates are written as dd-MM-yyyy and read back with SQL Server style 105, which uses the
        ' same day-month-year order. The time part is dropped, so a grade stamped at 10:00 on the
        ' end day falls outside the BETWEEN range.
        SQLstring = SQLstring & "WHERE (" & LinhaMatriculaModulo.Columns.DataNota & " BETWEEN CONVERT(DATETIME,'" & DataInicioPeriodo.ToString("dd-MM-yyyy") & "',105) AND " & _
             "CONVERT(DATETIME,'" & DataFimPeriodo.ToString("dd-MM-yyyy") & "',105)) AND (" & MatrizCurricular.Columns.Fk_Disciplina & _
                 " = " & IDDisciplina & ") AND (" & MatrizCurricular.Columns.Fk_ComponenteFormacao & " = " & IDComponenteFormacao & ") AND (" & OfertaCurricular.Columns.Fk_Turma & " IN (" & LIDTurmas(0) & ", " & LIDTurmas(1) & ", " & LIDTurmas(2) & "))  AND (" & LinhaMatricula.Columns.Fk_Matricula & " IN (" & LIDMatriculasTodas(0) & ", " & LIDMatriculasTodas(1) & ", " & LIDMatriculasTodas(2) & ")) AND (" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.CargaHoraria & " <> 0) AND (" & Tables.DistribuicaoModulo & "." & DistribuicaoModulo.Columns.Fk_ModuloCurricular & " = " & IDModulo & ") "

        ' Grouping on the line key returns each matching module line once, however many joined
        ' rows it produced.
        SQLstring = SQLstring & "GROUP BY " & LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo & " "

        Resultado = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLstring)

        If Resultado.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        If Resultado.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Loads the enrolment line by id and returns its situation date as text. The Date is
    ''' implicitly converted to String using the current culture's format.
    ''' </summary>
    Public Function DaDataSituacaoAlunoPelaLinhaMatricula(ByVal IDLinhaMatricula As Integer) As String

        Dim LMat As New LinhaMatricula(IDLinhaMatricula)

        If LMat.DataSituacaoHasValue Then
            Return LMat.DataSituacao
        Else
            ' A line with no situation date, including one whose id matches no record, gives an
            ' empty string instead of a date.
            Return ""
        End If

    End Function

End Class

End Namespace
