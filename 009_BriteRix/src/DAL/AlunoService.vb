Imports SubSonic
Imports System.Data.SqlClient
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT
Imports BriteRix.DALIMAGENS
Imports BriteRix.DALMiretec
Imports BriteRix.DALPortal
Imports MilaLia.Core.Extensions.Data
Imports System.Drawing


Namespace DAL
''' <summary>
''' AlunoService gathers student data access across several databases: identification records
''' through DALIDENT, enrolments and classes through the default SubSonic provider, documents
''' through DALIMAGENS, and a legacy source through DALMiretec. Reads use SubSonic query builders or
''' raw SQL and return lists, DataTables or "#"-joined strings. Writes go through ActiveRecord Save
''' or Delete calls or through direct UPDATE statements.
''' </summary>
Public Class AlunoService
    ''' <summary>
    ''' Each AlunoService instance creates its own helper services, and its methods share them.
    ''' ServicoUtil supplies raw DataSet queries and code lookups. ServicoTurma supplies the
    ''' director checks used by the search filter.
    ''' </summary>
    Dim ServicoUtil As New UtilService
    Dim ServicoTurma As New TurmaService


    ''' <summary>
    ''' ServicoMatricula and ServicoImpressoes are used by the FSE export and the class transfer,
    ''' which take enrolment ids and print-map totals from them.
    ''' </summary>
    Dim ServicoMatricula As New MatriculaService
    Dim ServicoImpressoes As New ImpressoesService


#Region "Reset/Recuperar Password"

    ''' <summary>
    ''' Resetting a password deletes every LoginDoAluno row whose Fk_Aluno matches instead of
    ''' writing a new password, so afterwards the student has no login row at all. For a student
    ''' with no login rows the delete simply matches nothing.
    ''' </summary>
    Public Sub ResetPasswordAluno(IDAluno As Integer)
        LoginDoAluno.Delete(LoginDoAluno.Columns.Fk_Aluno, IDAluno)
    End Sub

#End Region

#Region "Programa Inovar Alunos"

    ''' <summary>
    ''' Picks the Inovar Alunos connection string by probing. A SELECT on M_LinhaMatriculaNotas runs
    ''' first on the SubSonicProviderEnsinoBasico connection and, if that throws, on
    ''' SubSonicProvider. The first connection where the query succeeds is returned, and if both
    ''' fail the result is "". DaListaPercursoEscolarDoAluno reads "" as no basic-education data.
    ''' The DataSets are discarded, so the query only proves that the table is reachable.
    ''' </summary>
    Public Function DaConnectionStringProgramaInovarAlunos() As String
        Dim Query As String = "SELECT * FROM M_LinhaMatriculaNotas"
        Try
            Dim Ds As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProviderEnsinoBasico").DefaultConnectionString, Query)
            Return DataService.GetInstance("SubSonicProviderEnsinoBasico").DefaultConnectionString
        Catch ex As Exception
            Try
                Dim Ds As DataSet = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Query)
                Return DataService.GetInstance("SubSonicProvider").DefaultConnectionString
            Catch ex2 As Exception
                Return ""
            End Try
        End Try

    End Function

#End Region


#Region "IDENTIFICAÇÃO ALUNO"

    Public Function DaListaAlunosProcura(ByVal IDEscola As Integer, TodosNiveisEnsino As Boolean, ValorPesquisaNumero As Boolean, TextoProcura As String, AnoLectivo As Integer, ByVal IDProfessor As Integer) As List(Of DTOProcuraAlunos)
        Dim lista As New List(Of DTOProcuraAlunos)
        Dim Ds As New DataSet
        Dim EntidadeX As New Entidade
        Dim ServicoTurmaWeb As New TurmaWebService

        ' When ValorPesquisaNumero is True, TextoProcura goes through CInt here and again in the
        ' match checks below, so it must hold an integer. Text such as "12a" makes CInt throw,
        ' which ends the whole search.
        If TodosNiveisEnsino = True Then
            If ValorPesquisaNumero = True Then
                Ds = EntidadeX.DaDataSetListaPK_AlunosFiltroNumero(CInt(TextoProcura), IDEscola)
            Else
                Ds = EntidadeX.DaDataSetListaPK_AlunosFiltroTexto(TextoProcura, IDEscola)
            End If

        Else
            ' In this branch Entidade returns only the SQL text of the filter. That text becomes
            ' the IN (...) subquery of DaListaAlunosSistemaEnsino, so it must select a single
            ' column of student ids.
            Dim Qr As String = ""

            If ValorPesquisaNumero = True Then
                Qr = EntidadeX.DaQueryListaPK_AlunosFiltroNumero(CInt(TextoProcura), IDEscola)
            Else
                Qr = EntidadeX.DaQueryListaPK_AlunosFiltroTexto(TextoProcura, IDEscola)
            End If

            Ds = DaListaAlunosSistemaEnsino(Qr, 2)

        End If


        ' Every row must carry Fk_Aluno. EntidadeX is reused, so each LoadAluno call replaces the
        ' fields loaded for the previous student.
        For Each Rw As DataRow In Ds.Tables(0).Rows
            Dim Nome As String = ""
            Dim Ano As String = ""
            Dim IDTurma As Integer = 0

            EntidadeX.LoadAluno(CInt(Rw("Fk_Aluno")))


            Dim Lista2 As New List(Of String)
            Lista2 = DaAnoTurmaAluno(EntidadeX.PK_Alunos, AnoLectivo)

            ' DaAnoTurmaAluno yields entries shaped "Ano#Turma#IDTurma", at most one of them, so
            ' this loop runs zero or one times. The first field goes into Nome and the second into
            ' Ano; several entries would be joined with " / ", and IDTurma keeps the last id. With
            ' no entry, Nome and Ano stay empty and IDTurma stays 0.
            For J As Integer = 0 To Lista2.Count - 1
                Dim X() As String = Split(Lista2.Item(J), "#")

                If Trim(Nome) = "" Then
                    Nome = X(0)
                Else
                    Nome = Nome & " / " & X(0)
                End If

                If Trim(Ano) = "" Then
                    Ano = X(1)
                Else
                    Ano = Ano & " / " & X(1)
                End If

                IDTurma = X(2)
            Next


            Dim TextoApresentacao As String = EntidadeX.Nome

            ' In numeric mode only the first identifier equal to the searched number is shown,
            ' because Select Case True stops at the first matching case. The order is BI, own tax
            ' number, father's, mother's, then archive number. For example, if the value equals
            ' both NFiscal and NFiscalMae, only the "Nº Contrib.:" line is appended.
            If ValorPesquisaNumero = True Then
                Select Case True
                    Case CBool(EntidadeX.BI = CInt(TextoProcura))
                        TextoApresentacao = TextoApresentacao & vbNewLine & "     BI: " & EntidadeX.BI

                    Case CBool(EntidadeX.NFiscal = CInt(TextoProcura))
                        TextoApresentacao = TextoApresentacao & vbNewLine & "     Nº Contrib.: " & EntidadeX.NFiscal

                    Case CBool(EntidadeX.NFiscalPai = CInt(TextoProcura))
                        TextoApresentacao = TextoApresentacao & vbNewLine & "     Nº Contrib. (Pai): " & EntidadeX.NFiscalPai

                    Case CBool(EntidadeX.NFiscalMae = CInt(TextoProcura))
                        TextoApresentacao = TextoApresentacao & vbNewLine & "     Nº Contrib. (Mãe): " & EntidadeX.NFiscalMae

                    Case CBool(EntidadeX.Numero_Arquivo = TextoProcura)
                        TextoApresentacao = TextoApresentacao & vbNewLine & "     Nº Arquivo : " & EntidadeX.Numero_Arquivo

                End Select
            Else
                ' In text mode each field is checked on its own with a case-insensitive InStr, so
                ' every field containing the text adds its own line. A search for "silva" could
                ' add both the Pai and the Mae lines. The archive number, unlike the others, needs
                ' an exact match.
                If InStr(EntidadeX.Pai, TextoProcura, CompareMethod.Text) <> 0 Then
                    TextoApresentacao = TextoApresentacao & vbNewLine & "     Pai: " & EntidadeX.Pai
                End If

                If InStr(EntidadeX.Mae, TextoProcura, CompareMethod.Text) <> 0 Then
                    TextoApresentacao = TextoApresentacao & vbNewLine & "     Mãe: " & EntidadeX.Mae
                End If

                If InStr(EntidadeX.N_Benef, TextoProcura, CompareMethod.Text) <> 0 Then
                    TextoApresentacao = TextoApresentacao & vbNewLine & "     Nº Benef.: " & EntidadeX.N_Benef
                End If

                If InStr(EntidadeX.Cedula, TextoProcura, CompareMethod.Text) <> 0 Then
                    TextoApresentacao = TextoApresentacao & vbNewLine & "     Cédula: " & EntidadeX.Cedula
                End If

                If InStr(EntidadeX.Passaporte, TextoProcura, CompareMethod.Text) <> 0 Then
                    TextoApresentacao = TextoApresentacao & vbNewLine & "     Passaporte: " & EntidadeX.Passaporte
                End If

                If InStr(EntidadeX.NIB, TextoProcura, CompareMethod.Text) <> 0 Then
                    TextoApresentacao = TextoApresentacao & vbNewLine & "     NIB: " & EntidadeX.NIB
                End If

                If EntidadeX.Numero_Arquivo = TextoProcura Then
                    TextoApresentacao = TextoApresentacao & vbNewLine & "     Nº Arquivo : " & EntidadeX.Numero_Arquivo
                End If

            End If


            ' With a teacher id the student is kept only when a class was found and the teacher is
            ' course director, class director or a teacher of that class. The checks run in that
            ' order and the first True stops them. IDProfessor 0 skips this filter, so every
            ' matched student is returned.
            If IDProfessor <> 0 Then
                If IDTurma = 0 Then
                    Continue For
                End If

                If ServicoTurma.VerificaDirectorCursoDaTurma(IDTurma, IDProfessor) = False Then
                    If ServicoTurma.VerificaDirectorTumaDaTurma(IDTurma, IDProfessor) = False Then
                        If ServicoTurmaWeb.CkeckProfessorDaTurma(IDProfessor, IDTurma) = False Then
                            Continue For
                        End If
                    End If
                End If
            End If

            ' The DTO receives Nome (holding the year designation) and Ano (holding the class
            ' name) in that order, exactly as the loop above filled them.
            lista.Add(New DTOProcuraAlunos(EntidadeX.PK_Alunos, EntidadeX.Processo, TextoApresentacao, EntidadeX.Nome, Nome, Ano, IDTurma))
        Next

        Return lista
    End Function


    ''' <summary>
    ''' Runs the enrolment join Turma → OfertaCurricular → OfertaTurno → LinhaMatricula → Matricula,
    ''' plus the curriculum chain up to Curso, grouped by student and teaching system. It keeps only
    ''' groups of the given SistemaEnsino whose student id appears in QueryAlunos. The filter is
    ''' appended as raw HAVING text after the built statement, so QueryAlunos must be a complete
    ''' SELECT returning one id column.
    ''' </summary>
    Function DaListaAlunosSistemaEnsino(ByVal QueryAlunos As String, ByVal SistemaEnsino As Integer) As DataSet
        Dim qAluno As QueryCommand
        Dim resultado As DataSet
        Dim Qr As String

        Qr = DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "FK_ALuno", AggregateFunction.GroupBy),
                       New Aggregate(Curso.Fk_SistemaEnsinoColumn, AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).BuildSqlStatement

        Qr = Qr & "HAVING (" & Curso.Columns.Fk_SistemaEnsino & " = " & SistemaEnsino & ") AND (" & Matricula.Columns.Fk_Aluno & " IN (" & QueryAlunos & "))"

        qAluno = New QueryCommand(Qr, "SubSonicProvider")
        resultado = DataService.GetDataSet(qAluno)
        Return resultado
    End Function


    ''' <summary>
    ''' Returns the student's class in AnoLectivo as a one-item list
    ''' "AnoDesignacao#TurmaDesignacao#IDTurma", or an empty list. The grouping includes
    ''' DataMatricula and rows are sorted newest enrolment first, so if the student had several
    ''' classes that year only the latest enrolment's class is reported. NULL designations become
    ''' empty text.
    ''' </summary>
    Public Function DaAnoTurmaAluno(ByVal PKAluno As Integer, AnoLectivo As Integer) As List(Of String)
        Dim Lista As New List(Of String)
        Dim Ds As DataSet

        Dim Ano As String
        Dim IDTurma As Integer
        Dim NomeTurma As String

        Ds = DB.Select(New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy),
                       New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy),
                       New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                       New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy),
                       New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy),
                       New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).OrderDesc(Matricula.Columns.DataMatricula).ExecuteDataSet


        If Ds.Tables(0).Rows.Count = 0 Then
            Return Lista
        End If

        IDTurma = 0
        Ano = ""
        NomeTurma = ""

        If Ds.Tables(0).Rows(0).Item(0) IsNot System.DBNull.Value Then
            Ano = Ds.Tables(0).Rows(0).Item(0)
        End If

        If Ds.Tables(0).Rows(0).Item(1) IsNot System.DBNull.Value Then
            NomeTurma = Ds.Tables(0).Rows(0).Item(1)
        End If

        If Ds.Tables(0).Rows(0).Item(2) IsNot System.DBNull.Value Then
            IDTurma = Ds.Tables(0).Rows(0).Item(2)
        End If

        ' Example: a first row ("10", "A", 57) gives "10#A#57". A NULL class id leaves IDTurma at
        ' 0, so nothing is added and the caller gets an empty list.
        If IDTurma <> 0 Then
            Lista.Add(Ano & "#" & NomeTurma & "#" & CStr(IDTurma))
        End If

        Return Lista
    End Function


    ''' <summary>
    ''' Same lookup and "Ano#Turma#IDTurma" format as DaAnoTurmaAluno, but only enrolments with
    ''' MatriculaActiva = 1 count. A student whose only enrolment that year is inactive therefore
    ''' gets an empty list.
    ''' </summary>
    Public Function DaAnoTurmaAlunoMatriculasAtivas(ByVal PKAluno As Integer, AnoLectivo As Integer) As List(Of String)
        Dim Lista As New List(Of String)
        Dim Ds As DataSet

        Dim Ano As String
        Dim IDTurma As Integer
        Dim NomeTurma As String

        Ds = DB.Select(New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy),
                       New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy),
                       New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                       New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy),
                       New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy),
                       New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(Matricula.Columns.MatriculaActiva).IsEqualTo(1).OrderDesc(Matricula.Columns.DataMatricula).ExecuteDataSet


        If Ds.Tables(0).Rows.Count = 0 Then
            Return Lista
        End If

        IDTurma = 0
        Ano = ""
        NomeTurma = ""

        If Ds.Tables(0).Rows(0).Item(0) IsNot System.DBNull.Value Then
            Ano = Ds.Tables(0).Rows(0).Item(0)
        End If

        If Ds.Tables(0).Rows(0).Item(1) IsNot System.DBNull.Value Then
            NomeTurma = Ds.Tables(0).Rows(0).Item(1)
        End If

        If Ds.Tables(0).Rows(0).Item(2) IsNot System.DBNull.Value Then
            IDTurma = Ds.Tables(0).Rows(0).Item(2)
        End If

        If IDTurma <> 0 Then
            Lista.Add(Ano & "#" & NomeTurma & "#" & CStr(IDTurma))
        End If

        Return Lista
    End Function
    ''' <summary>
    ''' Like DaAnoTurmaAluno, but only curricular offers with CargaHoraria &gt; 0 are followed.
    ''' Within each group it also takes the highest enrolment-line situation id and the highest
    ''' situation date. The latest enrolment's class is returned as "Ano#Turma#IDTurma", with a note
    ''' added to the class name for situations 2, 3 and 6.
    ''' </summary>
    Public Function GetAnoTurmaSituacaoAluno(ByVal PKAluno As Integer, ByVal AnoLectivo As Integer) As List(Of String)

        Dim Lista As New List(Of String)
        Dim Ds As DataSet
        Dim Ano As String
        Dim IDTurma As Integer
        Dim NomeTurma As String


        Ds = DB.Select(
            New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy),
            New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy),
            New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
            New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula", AggregateFunction.Max),
            New Aggregate(LinhaMatricula.DataSituacaoColumn, "DataSituacaoMatricula", AggregateFunction.Max),
            New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy),
            New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy),
            New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(OfertaCurricular.Columns.CargaHoraria).IsGreaterThan(0).OrderDesc(Matricula.Columns.DataMatricula).ExecuteDataSet


        If Ds.Tables(0).Rows.Count = 0 Then
            Return Lista
        End If

        IDTurma = 0
        Ano = ""
        NomeTurma = ""

        If Ds.Tables(0).Rows(0).Item(0) IsNot System.DBNull.Value Then
            Ano = Ds.Tables(0).Rows(0).Item(0)
        End If

        If Ds.Tables(0).Rows(0).Item(1) IsNot System.DBNull.Value Then
            NomeTurma = Ds.Tables(0).Rows(0).Item(1)
        End If

        If Ds.Tables(0).Rows(0).Item(2) IsNot System.DBNull.Value Then
            IDTurma = Ds.Tables(0).Rows(0).Item(2)
        End If


        If IDTurma <> 0 Then
            ' Both maxima are taken independently by the query, so the date shown need not belong
            ' to the same line as the situation. A missing situation falls back to 0, which adds
            ' no note. A missing date falls back to the constant date given here, in short date
            ' form.
            Dim IDSituacaoMatricula As Integer = Ds.Tables(0).Rows(0).Try("IDSituacaoMatricula", 0)
            Dim DataSituacao As String = Ds.Tables(0).Rows(0).Try("DataSituacaoMatricula", New Date(1900, 1, 1)).ToShortDateString()

            ' Example: class "B" with lines in situations 1 and 3 has maximum 3, so the name
            ' becomes "B (Transferido  <date>)", keeping the double space. Any other maximum, such
            ' as 1, leaves the name unchanged.
            Select Case IDSituacaoMatricula
                Case 2
                    NomeTurma = NomeTurma & " (Anulou Matricula  " & DataSituacao & ")"
                Case 3
                    NomeTurma = NomeTurma & " (Transferido  " & DataSituacao & ")"
                Case 6
                    NomeTurma = NomeTurma & " (Mudou Turma  " & DataSituacao & ")"
            End Select

            Lista.Add(Ano & "#" & NomeTurma & "#" & CStr(IDTurma))
        End If

        Return Lista
    End Function

    ''' <summary>
    ''' Despite the local name, the value returned is Turma.Fk_Ano, the year id of the student's
    ''' class in AnoLectivo. It returns 0 when there is no enrolment or the value is NULL. There is
    ''' no ORDER BY, so when classes of different years match, the row used is whichever the
    ''' database returns first.
    ''' </summary>
    Public Function DaIDAnoTurmaAluno(ByVal PKAluno As Integer, AnoLectivo As Integer) As Integer
        Dim IDTurma As Integer
        Dim Ds As DataSet
        Ds = DB.Select(New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                       New Aggregate(Matricula.Fk_AlunoColumn, AggregateFunction.GroupBy),
                       New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet

        If Ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        If Ds.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then
            Return 0
        Else
            IDTurma = Ds.Tables(0).Rows(0).Item(0)
        End If

        Return IDTurma
    End Function

    ''' <summary>
    ''' Maps each student enrolled in a class of IDEscola for AnoLectivo to that class's year id
    ''' (Turma.Fk_Ano). A student who appears with several year ids keeps the first row returned.
    ''' The ContainsKey check skips later rows instead of raising on a duplicate key.
    ''' </summary>
    Public Function DaIDAnosTurmasAlunos(ByVal IDEscola As Integer, AnoLectivo As Integer) As Dictionary(Of Integer, Integer)
        Dim Lista As New Dictionary(Of Integer, Integer)

        Dim Ds As DataSet
        Dim Drw As DataRow

        Ds = DB.Select(New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                       New Aggregate(Matricula.Fk_AlunoColumn, "IDAluno", AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).Where(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet

        For Each Drw In Ds.Tables(0).Rows
            If Lista.ContainsKey(Drw("IDAluno")) = False Then
                Lista.Add(Drw("IDAluno"), Drw("IDAno"))
            End If
        Next

        Return Lista
    End Function

    ''' <summary>
    ''' Looks up a student in IDEscola whose name matches Nome through LIKE and returns the first
    ''' match's process number, or 0 if there is none. With a non-zero Processo, the student's own
    ''' process number is excluded, so editing an existing record does not report the record as its
    ''' own duplicate.
    ''' </summary>
    Public Function VerificaAlunoJaExiste(ByVal Processo As Integer, ByVal Nome As String, ByVal IDEscola As Integer) As Integer
        Dim Ds As New DataSet

        If Processo = 0 Then
            Ds = DALIDENT.DB.Select(IdentAluno.Columns.NumeroProcesso).From(IdentAluno.Schema).Where(IdentAluno.Columns.Nome).Like(Nome).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
        Else
            Ds = DALIDENT.DB.Select(IdentAluno.Columns.NumeroProcesso).From(IdentAluno.Schema).Where(IdentAluno.Columns.Nome).Like(Nome).And(IdentAluno.Columns.NumeroProcesso).IsNotEqualTo(Processo).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet
        End If


        If Ds.Tables(0).Rows.Count = 0 Then Return 0

        Return Ds.Tables(0).Rows(0).Item(0)
    End Function

    ''' <summary>
    ''' Returns True when another student of the same school, with a different Pk_IdentAluno,
    ''' already uses Processo. With IDAluno 0, as for a record not yet saved, the check runs against
    ''' every student of the school.
    ''' </summary>
    Public Function VerificaJaExisteProcesso(ByVal IDAluno As Integer, ByVal Processo As Integer, ByVal IDEscola As Integer) As Boolean
        Dim Ds As DataSet

        Ds = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno).From(IdentAluno.Schema).Where(IdentAluno.Columns.NumeroProcesso).IsEqualTo(Processo).And(IdentAluno.Columns.Pk_IdentAluno).IsNotEqualTo(IDAluno).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet

        If Ds.Tables(0).Rows.Count = 0 Then
            Return False
        End If

        If Ds.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Resolves a process number to the identification primary key within one school, returning 0
    ''' when none exists. SincronizaDadosAlunosWinga relies on this 0 to start a new IdentAluno.
    ''' </summary>
    Public Function DaIdAlunoPeloProcesso(Processo As Integer, ByVal IDEscola As Integer) As Integer
        Dim Ds As DataSet

        Ds = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno).From(IdentAluno.Schema).Where(IdentAluno.Columns.NumeroProcesso).IsEqualTo(Processo).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet

        If Ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        If Ds.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then
            Return 0
        End If

        Return Ds.Tables(0).Rows(0).Item(0)
    End Function

    ''' <summary>
    ''' Finds the process number from the archive number NArquivoMorto within one school. It returns
    ''' 0 both when nothing matches and when the matching process number is NULL.
    ''' </summary>
    Public Function GetProcessoAlunoPeloArquivo(ByVal NArquivo As Integer, ByVal IDEscola As Integer) As Integer
        Dim Ds As DataSet
        Ds = DALIDENT.DB.Select(IdentAluno.Columns.NumeroProcesso).From(IdentAluno.Schema).Where(IdentAluno.Columns.NArquivoMorto).IsEqualTo(NArquivo).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).ExecuteDataSet

        If Ds.Tables(0).Rows.Count = 0 Then
            Return 0
        End If

        If Ds.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then
            Return 0
        End If

        Return Ds.Tables(0).Rows(0).Item(0)
    End Function

    Public Function LerIdentificacao(ByVal PKAluno As Integer) As DALIDENT.IdentAluno
        Return New DALIDENT.IdentAluno(PKAluno)
    End Function


    ''' <summary>
    ''' Reads the student's vaccine bulletin rows and turns each into a DTO with the vaccine name
    ''' and mandatory flag from TipoVacina, costing one extra query per row. Dates become the first
    ''' ten characters of their string form, so text shaped "dd-MM-yyyy hh:mm:ss" keeps its
    ''' "dd-MM-yyyy" part. The exact text depends on the current culture. NULL dates become "".
    ''' </summary>
    Public Function LoadVacinasAluno(ByVal PK_Aluno As Integer) As List(Of DTOAlunoVacinas)
        Dim Ds As DataSet
        Ds = DALIDENT.DB.Select().From(BoletimVacina.Schema).Where(BoletimVacina.Columns.Id_Aluno).IsEqualTo(PK_Aluno).ExecuteDataSet

        Dim Lista As New List(Of DTOAlunoVacinas)

        For Each Drw As DataRow In Ds.Tables(0).Rows
            Dim Data As String = ""
            Dim DataProxima As String = ""

            If Drw.Item(BoletimVacina.Columns.Ultima_Dose) IsNot DBNull.Value Then
                Data = Mid(Drw.Item(BoletimVacina.Columns.Ultima_Dose), 1, 10)
            End If

            If Drw.Item(BoletimVacina.Columns.Proxima_Dose) IsNot DBNull.Value Then
                DataProxima = Mid(Drw.Item(BoletimVacina.Columns.Proxima_Dose), 1, 10)
            End If

            Dim TipoVacina As New TipoVacina(Drw.Item(BoletimVacina.Columns.Id_Vacina))
            Lista.Add(New DTOAlunoVacinas(Drw.Item(BoletimVacina.Columns.Pk_BoletimVacina), Drw.Item(BoletimVacina.Columns.Id_Vacina), TipoVacina.Vacina, Data, DataProxima, TipoVacina.Obrigatoria))
        Next

        Return Lista
    End Function

    ''' <summary>
    ''' Same data as LoadVacinasAluno, flattened into a DataTable for binding. GravaVacinasDataSet
    ''' reads these column names back, so renaming one breaks the round trip.
    ''' </summary>
    Public Function LoadVacinasAlunoDataTable(ByVal PK_Aluno As Integer) As DataTable
        Dim DT As New DataTable
        DT.Columns.Add("PK_BoletimVacinas", GetType(Int32))
        DT.Columns.Add("FK_Vacina", GetType(Int32))
        DT.Columns.Add("Vacina", GetType(String))
        DT.Columns.Add("DataTexto", GetType(String))
        DT.Columns.Add("ProximaDoseTexto", GetType(String))
        DT.Columns.Add("Obrigatoria", GetType(Boolean))
        DT.AcceptChanges()

        For Each Vacina As DTOAlunoVacinas In LoadVacinasAluno(PK_Aluno)
            DT.Rows.Add(Vacina.PK_BoletimVacinas, Vacina.FK_Vacina, Vacina.Vacina, Vacina.DataTexto, Vacina.ProximaDoseTexto, Vacina.Obrigatoria)
        Next

        Return DT
    End Function

    ''' <summary>
    ''' Returns True only when a TipoVacina whose name matches Descricao by LIKE exists and the
    ''' first such row has Obrigatoria set. An empty description returns False without querying.
    ''' </summary>
    Public Function VerificaVacinaObrigatoria(ByVal Descricao As String) As Boolean
        If Descricao = "" Then Return False
        Dim Ds As DataSet
        Ds = DB.Select().From(TipoVacina.Schema).Where(TipoVacina.Columns.Vacina).Like(Descricao).ExecuteDataSet
        If Ds.Tables(0).Rows.Count = 0 Then Return False
        If CBool(Ds.Tables(0).Rows(0).Item("Obrigatoria")) = True Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Deletes one bulletin row by key and reports True whether or not a row existed.
    ''' </summary>
    Public Function ApagaVacina(PKBoletimVacinas As Integer) As Boolean
        BoletimVacina.Delete(PKBoletimVacinas)
        Return True
    End Function

    ''' <summary>
    ''' Saves every vaccine DTO for PKAluno: key 0 gives a new row and an existing key updates that
    ''' row. A date text equal to "  -  -", or blank, clears the date through its HasValue flag;
    ''' other text is parsed by UtilService.CDateMinha. Each row is saved on its own with
    ''' UtilizadorLog, so an exception midway leaves earlier rows saved.
    ''' </summary>
    Public Sub GravaVacinas(ByVal Lista As List(Of DTOAlunoVacinas), PKAluno As Integer, UtilizadorLog As String)
        For Each Vac As DTOAlunoVacinas In Lista
            Dim Bol As New BoletimVacina(Vac.PK_BoletimVacinas)
            Bol.Id_Aluno = PKAluno
            Bol.Id_Vacina = Vac.FK_Vacina
            If Vac.DataTexto = "  -  -" Or Trim(Vac.DataTexto) = "" Then
                Bol.Ultima_DoseHasValue = False
            Else
                Bol.Ultima_Dose = UtilService.CDateMinha(Vac.DataTexto)
            End If

            If Vac.ProximaDoseTexto = "  -  -" Or Trim(Vac.ProximaDoseTexto) = "" Then
                Bol.Proxima_DoseHasValue = False
            Else
                Bol.Proxima_Dose = UtilService.CDateMinha(Vac.ProximaDoseTexto)
            End If

            Bol.Save(UtilizadorLog)
        Next
    End Sub

    ''' <summary>
    ''' Converts the DataTable from LoadVacinasAlunoDataTable, possibly edited, back into DTOs and
    ''' saves them with an empty user name. The name and mandatory flag are filled with "" and False
    ''' because GravaVacinas reads only the key, vaccine id and date texts. CStr on a NULL date cell
    ''' throws, so those cells must hold strings.
    ''' </summary>
    Public Sub GravaVacinasDataSet(ByVal DSVacinas As DataSet, ByVal PKAluno As Integer)
        Dim Lista As New List(Of DTOAlunoVacinas)
        For Each DRW As DataRow In DSVacinas.Tables(0).Rows
            Lista.Add(New DTOAlunoVacinas(DRW("Pk_BoletimVacinas"), CInt(DRW("FK_Vacina")), "", CStr(DRW("DataTexto")), CStr(DRW("ProximaDoseTexto")), False))
        Next
        GravaVacinas(Lista, PKAluno, "")
    End Sub

    ''' <summary>
    ''' Computes the school's next process number as MAX(NumeroProcesso) + 1 on the identification
    ''' database. The CASE turns a school with no students into 0, so its first number is 1; a
    ''' highest process of 347 gives 348. GravaAluno calls this inside its lock.
    ''' </summary>
    Public Function DaUltimoNumeroProcesso(ByVal IDEscola As Integer) As Integer
        Dim Ds As DataSet
        Dim Qr As String = ""

        Qr = "SELECT CASE WHEN (MAX(" & IdentAluno.Columns.NumeroProcesso & ") IS NULL) THEN 0 ELSE MAX(" & IdentAluno.Columns.NumeroProcesso & ") END AS Ultimo "
        Qr = Qr & "FROM " & DALIDENT.Tables.IdentAluno & " "
        Qr = Qr & "WHERE (" & IdentAluno.Columns.Fk_Escola & " = " & IDEscola & ")"
        Ds = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, Qr)
        If Ds.Tables(0).Rows.Count = 0 Then Return 1

        Return CInt(Ds.Tables(0).Rows(0).Item(0)) + 1
    End Function

    ''' <summary>
    ''' Deletes the vaccine bulletin rows first and then the identification row. Other data keyed by
    ''' the student, such as enrolments or photos, is not deleted by this method.
    ''' </summary>
    Public Sub ApagaAluno(ByVal IDAluno As Integer)
        ' APAGA VACINAS DE VACINAÇÂO
        BoletimVacina.Delete(BoletimVacina.Columns.Id_Aluno, IDAluno)
        ' APAGA IDENTIFICAÇÃO
        IdentAluno.Delete(IDAluno)
    End Sub

    ''' <summary>
    ''' Returns the father's data as a fixed list of twelve slots. The slots are: 0 name, 1 mobile,
    ''' 2 e-mail, 3 tax number, 4 nationality id, 5 birthplace id, 6–8 district, municipality and
    ''' parish codes, 9 level code, 10 socio code, 11 employment-situation id. Text slots default to
    ''' "" and the rest to "0", so a missing student or a NULL column leaves the defaults and
    ''' callers can index all twelve slots.
    ''' </summary>
    Public Function DaDadosPaiAluno(PKAluno As Integer) As List(Of String)
        Dim Lista As New List(Of String)
        Lista.Add("")
        Lista.Add("")
        Lista.Add("")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")

        Dim Ds As DataSet
        Ds = DALIDENT.DB.Select(IdentAluno.Columns.Pai, IdentAluno.Columns.Telemovel_Pai, IdentAluno.Columns.Email_Pai, IdentAluno.Columns.NFiscalPAI, IdentAluno.Columns.Id_Nacionalidade_Pai, IdentAluno.Columns.Id_Naturalidade_Pai, IdentAluno.Columns.Id_Freguesia_Residencia, IdentAluno.Columns.Codigo_Nivel_Pai, IdentAluno.Columns.Codigo_Socio_Pai, IdentAluno.Columns.Id_SituacaoEmp_Pai).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(PKAluno).ExecuteDataSet

        If Ds.Tables(0).Rows.Count = 0 Then
            Return Lista
        End If

        If Ds.Tables(0).Rows(0).Item(0) IsNot System.DBNull.Value Then
            Lista(0) = Ds.Tables(0).Rows(0).Item(0)
        End If

        If Ds.Tables(0).Rows(0).Item(1) IsNot System.DBNull.Value Then
            Lista(1) = Ds.Tables(0).Rows(0).Item(1)
        End If

        If Ds.Tables(0).Rows(0).Item(2) IsNot System.DBNull.Value Then
            Lista(2) = Ds.Tables(0).Rows(0).Item(2)
        End If

        If Ds.Tables(0).Rows(0).Item(3) IsNot System.DBNull.Value Then
            Lista(3) = Ds.Tables(0).Rows(0).Item(3)
        End If

        If Ds.Tables(0).Rows(0).Item(4) IsNot System.DBNull.Value Then
            Lista(4) = Ds.Tables(0).Rows(0).Item(4)
        End If

        If Ds.Tables(0).Rows(0).Item(5) IsNot System.DBNull.Value Then
            Lista(5) = Ds.Tables(0).Rows(0).Item(5)
        End If

        ' The parish comes from the student's residence. DaCodFreguesia turns the id into a code
        ' string: its first four characters are taken as the municipality and its first two as the
        ' district. For a code "011234" that gives "01" and "0112".
        If Ds.Tables(0).Rows(0).Item(6) IsNot System.DBNull.Value Then
            Dim Concelho As String = "0"
            Dim Distrito As String = "0"
            Dim Freguesia As String = "0"

            Freguesia = ServicoUtil.DaCodFreguesia(CLng(Ds.Tables(0).Rows(0).Item(6)))
            Concelho = Mid(Freguesia, 1, 4)
            Distrito = Mid(Freguesia, 1, 2)
            Lista(6) = Distrito
            Lista(7) = Concelho
            Lista(8) = Freguesia
        End If

        If Ds.Tables(0).Rows(0).Item(7) IsNot System.DBNull.Value Then
            Lista(9) = Ds.Tables(0).Rows(0).Item(7)
        End If

        If Ds.Tables(0).Rows(0).Item(8) IsNot System.DBNull.Value Then
            Lista(10) = Ds.Tables(0).Rows(0).Item(8)
        End If

        If Ds.Tables(0).Rows(0).Item(9) IsNot System.DBNull.Value Then
            Lista(11) = Ds.Tables(0).Rows(0).Item(9)
        End If

        Return Lista
    End Function


    ''' <summary>
    ''' Mirror of DaDadosPaiAluno for the mother, with the same twelve slots and defaults but the
    ''' _Mae columns. Slots 6–8 come from the same residence parish, so both lists carry the same
    ''' district, municipality and parish values.
    ''' </summary>
    Public Function DaDadosMaeAluno(PKAluno As Integer) As List(Of String)
        Dim Lista As New List(Of String)
        Lista.Add("")
        Lista.Add("")
        Lista.Add("")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")
        Lista.Add("0")

        Dim Ds As DataSet
        Ds = DALIDENT.DB.Select(IdentAluno.Columns.Mae, IdentAluno.Columns.Telemovel_Mae, IdentAluno.Columns.Email_Mae, IdentAluno.Columns.NFiscalMAE, IdentAluno.Columns.Id_Nacionalidade_Mae, IdentAluno.Columns.Id_Naturalidade_Mae, IdentAluno.Columns.Id_Freguesia_Residencia, IdentAluno.Columns.Codigo_Nivel_Mae, IdentAluno.Columns.Codigo_Socio_Mae, IdentAluno.Columns.Id_SituacaoEmp_Mae).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(PKAluno).ExecuteDataSet

        If Ds.Tables(0).Rows.Count = 0 Then
            Return Lista
        End If

        If Ds.Tables(0).Rows(0).Item(0) IsNot System.DBNull.Value Then
            Lista(0) = Ds.Tables(0).Rows(0).Item(0)
        End If

        If Ds.Tables(0).Rows(0).Item(1) IsNot System.DBNull.Value Then
            Lista(1) = Ds.Tables(0).Rows(0).Item(1)
        End If

        If Ds.Tables(0).Rows(0).Item(2) IsNot System.DBNull.Value Then
            Lista(2) = Ds.Tables(0).Rows(0).Item(2)
        End If

        If Ds.Tables(0).Rows(0).Item(3) IsNot System.DBNull.Value Then
            Lista(3) = Ds.Tables(0).Rows(0).Item(3)
        End If

        If Ds.Tables(0).Rows(0).Item(4) IsNot System.DBNull.Value Then
            Lista(4) = Ds.Tables(0).Rows(0).Item(4)
        End If

        If Ds.Tables(0).Rows(0).Item(5) IsNot System.DBNull.Value Then
            Lista(5) = Ds.Tables(0).Rows(0).Item(5)
        End If

        If Ds.Tables(0).Rows(0).Item(6) IsNot System.DBNull.Value Then
            Dim Concelho As String = "0"
            Dim Distrito As String = "0"
            Dim Freguesia As String = "0"

            Freguesia = ServicoUtil.DaCodFreguesia(CLng(Ds.Tables(0).Rows(0).Item(6)))
            Concelho = Mid(Freguesia, 1, 4)
            Distrito = Mid(Freguesia, 1, 2)
            Lista(6) = Distrito
            Lista(7) = Concelho
            Lista(8) = Freguesia
        End If

        If Ds.Tables(0).Rows(0).Item(7) IsNot System.DBNull.Value Then
            Lista(9) = Ds.Tables(0).Rows(0).Item(7)
        End If

        If Ds.Tables(0).Rows(0).Item(8) IsNot System.DBNull.Value Then
            Lista(10) = Ds.Tables(0).Rows(0).Item(8)
        End If

        If Ds.Tables(0).Rows(0).Item(9) IsNot System.DBNull.Value Then
            Lista(11) = Ds.Tables(0).Rows(0).Item(9)
        End If

        Return Lista
    End Function

    ''' <summary>
    ''' Lists the pre-registrations of one school and school year that are still not marked
    ''' Inscrito. The course name is loaded with one Curso query per row.
    ''' </summary>
    Public Function DaListaAlunosPreInscricao(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As List(Of DTOAlunosPreInscricao)
        Dim Ds As DataSet
        Ds = DALIDENT.DB.Select(
            PreInscricaoAluno.Columns.Pk_PreInscricaoAluno,
            PreInscricaoAluno.Columns.Nome,
            PreInscricaoAluno.Columns.Fk_Curso).From(PreInscricaoAluno.Schema).Where(PreInscricaoAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).And(PreInscricaoAluno.Columns.Inscrito).IsEqualTo(False).And(PreInscricaoAluno.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet

        Dim Lista As New List(Of DTOAlunosPreInscricao)
        Dim Cso As Curso
        Dim NomeCurso As String
        For Each Drw As DataRow In Ds.Tables(0).Rows
            Cso = New Curso(Drw("FK_Curso"))
            NomeCurso = Cso.Nome
            Lista.Add(New DTOAlunosPreInscricao(Drw("Nome"), Drw("FK_Curso"), NomeCurso, Drw("Pk_PreInscricaoAluno")))
        Next

        Return Lista
    End Function

    ''' <summary>
    ''' DataTable form of DaListaAlunosPreInscricao for binding, with one row per DTO in the same
    ''' order.
    ''' </summary>
    Public Function DaListaAlunosPreInscricaoDataTable(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As DataTable
        Dim DT As New DataTable
        DT.Columns.Add("Nome", GetType(String))
        DT.Columns.Add("FK_Curso", GetType(Int32))
        DT.Columns.Add("Curso", GetType(String))
        DT.Columns.Add("PK_PreInscricaoAluno", GetType(Int32))
        DT.AcceptChanges()

        For Each PreInscricao As DTOAlunosPreInscricao In DaListaAlunosPreInscricao(AnoLectivo, IDEscola)
            DT.Rows.Add(PreInscricao.Nome, PreInscricao.FK_Curso, PreInscricao.Curso, PreInscricao.PK_PreInscricaoAluno)
        Next

        Return DT
    End Function

    Public Function LerPreInscricaoAluno(ByVal PKPreInscricao As Integer) As PreInscricaoAluno
        Return New PreInscricaoAluno(PKPreInscricao)
    End Function

    ''' <summary>
    ''' Reads the e-mail of the guardian linked to enrolment IDMatricula through
    ''' Matricula.EncarregadoEducacao. No row, or a NULL e-mail, returns "".
    ''' </summary>
    Public Function DaEmailEncarregadoEducacao(IDMatricula As Integer) As String
        Dim Ds As DataSet
        Ds = DB.Select(EncarregadoEducacao.Columns.Email).From(EncarregadoEducacao.Schema).InnerJoin(Matricula.EncarregadoEducacaoColumn, EncarregadoEducacao.Pk_EncarregadoEducacaoColumn).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet
        If Ds.Tables(0).Rows.Count = 0 Then Return ""
        If Ds.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then Return ""
        Return CStr(Ds.Tables(0).Rows(0).Item(0))
    End Function

    ''' <summary>
    ''' Same join as DaEmailEncarregadoEducacao, returning the guardian's name, or "" when the
    ''' enrolment has no linked guardian row.
    ''' </summary>
    Public Function DaNomeEncarregadoEducacao(IDMatricula As Integer) As String
        Dim Ds As DataSet
        Ds = DB.Select(EncarregadoEducacao.Columns.Nome).From(EncarregadoEducacao.Schema).InnerJoin(Matricula.EncarregadoEducacaoColumn, EncarregadoEducacao.Pk_EncarregadoEducacaoColumn).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet
        If Ds.Tables(0).Rows.Count = 0 Then Return ""
        Return CStr(Ds.Tables(0).Rows(0).Item(0))
    End Function

    ''' <summary>
    ''' With a non-zero Processo the list holds the students with that process number. Otherwise
    ''' Letra is used as the LIKE pattern on the name, and results are ordered by name. For each
    ''' student the Imagem row is loaded by Fk_Aluno and its bytes are converted to an Image. A
    ''' student without a photo has Pk_Imagem 0.
    ''' </summary>
    Public Function DaListaAlunosFotos(ByVal Processo As Integer, ByVal Letra As String, ByVal IDEscola As Integer) As List(Of DTOFotosAlunos)
        Dim Ds As New DataSet

        If Processo <> 0 Then
            Ds = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso, IdentAluno.Columns.Nome).From(IdentAluno.Schema).Where(IdentAluno.Columns.NumeroProcesso).IsEqualTo(Processo).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(IdentAluno.Columns.Nome).ExecuteDataSet
        Else
            Ds = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso, IdentAluno.Columns.Nome).From(IdentAluno.Schema).Where(IdentAluno.Columns.Nome).Like(Letra).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(IdentAluno.Columns.Nome).ExecuteDataSet
        End If

        Dim Imagens As Imagem

        Dim Lista As New List(Of DTOFotosAlunos)

        For Each Drw As DataRow In Ds.Tables(0).Rows
            Imagens = New Imagem(Imagem.Fk_AlunoColumn.ColumnName, Drw("PK_IdentAluno"))

            Lista.Add(New DTOFotosAlunos(Drw("PK_IdentAluno"), Drw("NumeroProcesso"), Drw.Item("Nome"), Drw.Item("Nome"), ServicoUtil.ConvertByteArrayToImage(Imagens.ImagemX), Imagens.Pk_Imagem))
        Next

        Return Lista
    End Function


    ''' <summary>
    ''' DataTable form of DaListaAlunosFotos. TemFoto is derived from PK_Imagem: non-zero gives "Com
    ''' Foto" and 0 gives "Sem Foto".
    ''' </summary>
    Public Function DaListaAlunosFotosDataTable(ByVal Processo As Integer, ByVal Letra As String, ByVal IDEscola As Integer) As DataTable
        Dim DT As New DataTable
        DT.Columns.Add("PK_Aluno", GetType(Int32))
        DT.Columns.Add("Processo", GetType(Int32))
        DT.Columns.Add("Nome", GetType(String))
        DT.Columns.Add("NomeAluno", GetType(String))
        DT.Columns.Add("Foto", GetType(Image))
        DT.Columns.Add("PK_Imagem", GetType(Int32))
        DT.Columns.Add("TemFoto", GetType(String))
        DT.AcceptChanges()

        For Each Boletim As DTOFotosAlunos In DaListaAlunosFotos(Processo, Letra, IDEscola)
            Dim TemFoto As String = "Sem Foto"
            If Boletim.PK_Imagem <> 0 Then TemFoto = "Com Foto"

            DT.Rows.Add(Boletim.PK_Aluno, Boletim.Processo, Boletim.Nome, Boletim.NomeAluno, Boletim.Foto, Boletim.PK_Imagem, TemFoto)

        Next

        Return DT
    End Function


#End Region


#Region "SINCRONIZAÇÂO DADOS WINGA"

    ''' <summary>
    ''' Copies student identification records from the legacy Ident table into IdentAluno for
    ''' IDEscola. An empty LProcessos syncs every source row; otherwise only rows whose Numero is
    ''' listed. Each row is matched by process number, so existing students are updated, unknown
    ''' ones created, and then the student's vaccine rows are upserted. The return value counts the
    ''' source rows processed. The log entry is written before any work, so it exists even if the
    ''' sync fails later.
    ''' </summary>
    Public Function SincronizaDadosAlunosWinga(ByVal LProcessos As List(Of Integer), IDEscola As Integer, Utilizador As String, EnderecoIP As String) As Integer
        Dim I As Integer = 0
        Dim Ds As New DataSet
        Dim LP As Dictionary(Of Integer, Integer)

        Dim Srv As New LogService
        Srv.SaveLog("SINCRONIZAÇÃO DADOS WINGA", EnderecoIP, "Sincronizou dados com o WINGA", "", Nothing, Utilizador)

        If LProcessos.Count = 0 Then
            Ds = DALMiretec.DB.Select().From(Ident.Schema).OrderAsc(Ident.Columns.Numero).ExecuteDataSet
        Else
            Ds = DALMiretec.DB.Select().From(Ident.Schema).Where(Ident.Columns.Numero).In(LProcessos).OrderAsc(Ident.Columns.Numero).ExecuteDataSet
        End If

        Dim SrvMISI As New MISIService
        ' Socio codes from both parent columns are gathered and translated in a single call into a
        ' map from source code to profession id. Later lookups use LP.Item, so a non-NULL code
        ' missing from this map raises KeyNotFoundException and stops the sync at that row.
        LP = SrvMISI.DaProfissoesDisponiveis(Ds.Tables(0).Distinct(Of Integer)("Codigo_Socio_Pai").Concat(Ds.Tables(0).Distinct(Of Integer)("Codigo_Socio_Mae")).ToList)

        For Each Drw As DataRow In Ds.Tables(0).Rows
            Dim BI As String = ""
            Dim CEDULA As String = ""
            Dim PASSAPORTE As String = ""
            I = I + 1

            ' DaIdAlunoPeloProcesso returns 0 for a process number unknown in this school, which
            ' gives a new IdentAluno. Otherwise the existing record is loaded and its fields are
            ' overwritten below.
            Dim A As New IdentAluno(DaIdAlunoPeloProcesso(CInt(Drw("Numero")), IDEscola))

            ' Every source column follows the same rule: NULL becomes "", 0, False, or HasValue =
            ' False for dates, and any other value is assigned with implicit conversion. BI,
            ' Passaporte and Cedula are also kept in local strings so the document type can be
            ' chosen below.
            If Drw("NOME") Is System.DBNull.Value Then
                A.Nome = ""
            Else
                A.Nome = Drw("NOME")
            End If

            If Drw("PAI") Is System.DBNull.Value Then
                A.Pai = ""
            Else
                A.Pai = Drw("PAI")
            End If

            If Drw("MAE") Is System.DBNull.Value Then
                A.Mae = ""
            Else
                A.Mae = Drw("MAE")
            End If

            If Drw("Sexo") Is System.DBNull.Value Then
                A.Sexo = ""
            Else
                A.Sexo = Drw("Sexo")
            End If

            If Drw("Nascimento") Is System.DBNull.Value Then
                A.NascimentoHasValue = False
            Else
                ' The birth date is kept only when the value returned by CDateMinha passes IsDate;
                ' otherwise the field is cleared.
                If IsDate(UtilService.CDateMinha(Drw("Nascimento"))) Then
                    A.Nascimento = UtilService.CDateMinha(Drw("Nascimento"))
                Else
                    A.NascimentoHasValue = False
                End If
            End If

            If Drw("BI") Is System.DBNull.Value Then
                A.Bi = 0
            Else
                BI = Drw("BI")
                A.Bi = Drw("BI")
            End If

            If Drw("DATA_BI") Is System.DBNull.Value Then
                A.Data_BiHasValue = False
            Else
                A.Data_Bi = UtilService.CDateMinha(Drw("DATA_BI"))
            End If

            If Drw("RESIDENCIA") Is System.DBNull.Value Then
                A.Residencia = ""
            Else
                A.Residencia = Drw("RESIDENCIA")
            End If

            If Drw("TELEFONE1") Is System.DBNull.Value Then
                A.TELEFONE1 = ""
            Else
                A.TELEFONE1 = Drw("TELEFONE1")
            End If

            If Drw("TELEFONE2") Is System.DBNull.Value Then
                A.TELEFONE2 = ""
            Else
                A.TELEFONE2 = Drw("TELEFONE2")
            End If

            If Drw("TELEFONE3") Is System.DBNull.Value Then
                A.TELEFONE3 = ""
            Else
                A.TELEFONE3 = Drw("TELEFONE3")
            End If

            If Drw("FAX") Is System.DBNull.Value Then
                A.Fax = ""
            Else
                A.Fax = Drw("FAX")
            End If

            If Drw("EMAIL") Is System.DBNull.Value Then
                A.Email = ""
            Else
                A.Email = Drw("EMAIL")
            End If

            If Drw("Deslocado") Is System.DBNull.Value Then
                A.Deslocado = False
            Else
                A.Deslocado = Drw("Deslocado")
            End If

            If Drw("Tempo_Percurso") Is System.DBNull.Value Then
                A.Tempo_Percurso = 0
            Else
                A.Tempo_Percurso = Drw("Tempo_Percurso")
            End If

            If Drw("N_BENEF") Is System.DBNull.Value Then
                A.N_Benef = ""
            Else
                A.N_Benef = Drw("N_BENEF")
            End If

            If Drw("FOTOGRAFIA") Is System.DBNull.Value Then
                A.Fotografia = False
            Else
                A.Fotografia = Drw("FOTOGRAFIA")
            End If

            If Drw("ID_Servico_Social") Is System.DBNull.Value Then
                A.Id_Servico_Social = 0
            Else
                A.Id_Servico_Social = Drw("ID_Servico_Social")
            End If

            If Drw("ID_Naturalidade") Is System.DBNull.Value Then
                A.Id_Naturalidade = 0
            Else
                A.Id_Naturalidade = Drw("ID_Naturalidade")
            End If

            If Drw("ID_Nacionalidade") Is System.DBNull.Value Then
                A.Id_Nacionalidade = 0
            Else
                A.Id_Nacionalidade = Drw("ID_Nacionalidade")
            End If

            If Drw("ID_Codigo_Postal") Is System.DBNull.Value Then
                A.Id_Codigo_Postal = 0
            Else
                A.Id_Codigo_Postal = Drw("ID_Codigo_Postal")
            End If

            If Drw("Codigo_deficiencia") Is System.DBNull.Value Then
                A.Codigo_Deficiencia = 0
            Else
                A.Codigo_Deficiencia = Drw("Codigo_deficiencia")
            End If

            If Drw("Codigo_transporte") Is System.DBNull.Value Then
                A.Codigo_Transporte = 0
            Else
                A.Codigo_Transporte = Drw("Codigo_transporte")
            End If

            If Drw("Codigo_Nivel_Pai") Is System.DBNull.Value Then
                A.Codigo_Nivel_Pai = 0
            Else
                A.Codigo_Nivel_Pai = Drw("Codigo_Nivel_Pai")
            End If

            If Drw("Codigo_Nivel_Mae") Is System.DBNull.Value Then
                A.Codigo_Nivel_Mae = 0
            Else
                A.Codigo_Nivel_Mae = Drw("Codigo_Nivel_Mae")
            End If

            If Drw("Codigo_Socio_Pai") Is System.DBNull.Value Then
                A.Codigo_Socio_Pai = 0
            Else
                A.Codigo_Socio_Pai = LP.Item(Drw("Codigo_Socio_Pai"))
            End If

            If Drw("Codigo_Socio_Mae") Is System.DBNull.Value Then
                A.Codigo_Socio_Mae = 0
            Else
                A.Codigo_Socio_Mae = LP.Item(Drw("Codigo_Socio_Mae"))
            End If

            If Drw("ID_Utilizador") Is System.DBNull.Value Then
                A.Id_Utilizador = 0
            Else
                A.Id_Utilizador = Drw("ID_Utilizador")
            End If

            If Drw("ID_Posto") Is System.DBNull.Value Then
                A.Id_Posto = 0
            Else
                A.Id_Posto = Drw("ID_Posto")
            End If

            If Drw("Data_Alt") Is System.DBNull.Value Then
                A.Data_AltHasValue = False
            Else
                A.Data_Alt = UtilService.CDateMinha(Drw("Data_Alt"))
            End If

            If Drw("Hora_Alt") Is System.DBNull.Value Then
                A.Hora_AltHasValue = False
            Else
                A.Hora_Alt = CDate(Drw("Hora_Alt"))
            End If

            If Drw("ID_GrupoCultural") Is System.DBNull.Value Then
                A.Id_GrupoCultural = 0
            Else
                A.Id_GrupoCultural = Drw("ID_GrupoCultural")
            End If

            If Drw("ID_NaturalidadePais") Is System.DBNull.Value Then
                A.Id_NaturalidadePais = 0
            Else
                A.Id_NaturalidadePais = Drw("ID_NaturalidadePais")
            End If

            If Drw("Observ") Is System.DBNull.Value Then
                A.Observ = ""
            Else
                A.Observ = Drw("Observ")
            End If

            If Drw("Telemovel") Is System.DBNull.Value Then
                A.Telemovel = ""
            Else
                A.Telemovel = Drw("Telemovel")
            End If

            If Drw("ID_Arquivo") Is System.DBNull.Value Then
                A.Id_Arquivo = 0
            Else
                A.Id_Arquivo = Drw("ID_Arquivo")
            End If

            If Drw("Codigo_Prof_Pai") Is System.DBNull.Value Then
                A.Codigo_Prof_Pai = 0
            Else
                A.Codigo_Prof_Pai = Drw("Codigo_Prof_Pai")
            End If

            If Drw("Codigo_Prof_Mae") Is System.DBNull.Value Then
                A.Codigo_Prof_Mae = 0
            Else
                A.Codigo_Prof_Mae = Drw("Codigo_Prof_Mae")
            End If

            If Drw("Passaporte") Is System.DBNull.Value Then
                A.Passaporte = ""
            Else
                A.Passaporte = Drw("Passaporte")
                PASSAPORTE = Drw("Passaporte")
            End If

            If Drw("Cedula") Is System.DBNull.Value Then
                A.Cedula = ""
            Else
                A.Cedula = Drw("Cedula")
                CEDULA = Drw("Cedula")
            End If

            If Drw("NElementosAgregado") Is System.DBNull.Value Then
                A.NElementosAgregado = 0
            Else
                A.NElementosAgregado = Drw("NElementosAgregado")
            End If

            If Drw("NFiscal") Is System.DBNull.Value Then
                A.NFiscal = 0
            Else
                A.NFiscal = Drw("NFiscal")
            End If

            If Drw("NFiscalPAI") Is System.DBNull.Value Then
                A.NFiscalPAI = 0
            Else
                A.NFiscalPAI = Drw("NFiscalPAI")
            End If

            If Drw("NFiscalMAE") Is System.DBNull.Value Then
                A.NFiscalMAE = 0
            Else
                A.NFiscalMAE = Drw("NFiscalMAE")
            End If

            If Drw("ID_Nacionalidade_Pai") Is System.DBNull.Value Then
                A.Id_Nacionalidade_Pai = 0
            Else
                A.Id_Nacionalidade_Pai = Drw("ID_Nacionalidade_Pai")
            End If

            If Drw("ID_Nacionalidade_Mae") Is System.DBNull.Value Then
                A.Id_Nacionalidade_Mae = 0
            Else
                A.Id_Nacionalidade_Mae = Drw("ID_Nacionalidade_Mae")
            End If

            If Drw("ID_Freguesia_Residencia") Is System.DBNull.Value Then
                A.Id_Freguesia_Residencia = 0
            Else
                A.Id_Freguesia_Residencia = Drw("ID_Freguesia_Residencia")
            End If

            If Drw("ID_SituacaoEmp_Pai") Is System.DBNull.Value Then
                A.Id_SituacaoEmp_Pai = 0
            Else
                A.Id_SituacaoEmp_Pai = Drw("ID_SituacaoEmp_Pai")
            End If

            If Drw("ID_SituacaoEmp_Mae") Is System.DBNull.Value Then
                A.Id_SituacaoEmp_Mae = 0
            Else
                A.Id_SituacaoEmp_Mae = Drw("ID_SituacaoEmp_Mae")
            End If

            If Drw("ID_Naturalidade_Mae") Is System.DBNull.Value Then
                A.Id_Naturalidade_Mae = 0
            Else
                A.Id_Naturalidade_Mae = Drw("ID_Naturalidade_Mae")
            End If

            If Drw("ID_Naturalidade_Pai") Is System.DBNull.Value Then
                A.Id_Naturalidade_Pai = 0
            Else
                A.Id_Naturalidade_Pai = Drw("ID_Naturalidade_Pai")
            End If

            If Drw("Falecido_Pai") Is System.DBNull.Value Then
                A.Falecido_Pai = False
            Else
                A.Falecido_Pai = Drw("Falecido_Pai")
            End If

            If Drw("Falecido_Mae") Is System.DBNull.Value Then
                A.Falecido_Mae = False
            Else
                A.Falecido_Mae = Drw("Falecido_Mae")
            End If

            If Drw("SubsidioEntidade") Is System.DBNull.Value Then
                A.SubsidioEntidade = 0
            Else
                ' A non-zero subsidy entity is stored shifted up by one, so a source value of 3
                ' becomes 4. Source values 0 and NULL both stay 0.
                If CInt(Drw("SubsidioEntidade")) = 0 Then
                    A.SubsidioEntidade = 0
                Else
                    A.SubsidioEntidade = CInt(Drw("SubsidioEntidade")) + 1
                End If
            End If

            If Drw("SubsidioNumero") Is System.DBNull.Value Then
                A.SubsidioNumero = ""
            Else
                A.SubsidioNumero = Drw("SubsidioNumero")
            End If

            If Drw("NIB") Is System.DBNull.Value Then
                A.Nib = ""
            Else
                A.Nib = Drw("NIB")
            End If

            If Drw("EMAIL_Pai") Is System.DBNull.Value Then
                A.Email_Pai = ""
            Else
                A.Email_Pai = Drw("EMAIL_Pai")
            End If

            If Drw("EMAIL_Mae") Is System.DBNull.Value Then
                A.Email_Mae = ""
            Else
                A.Email_Mae = Drw("EMAIL_Mae")
            End If

            If Drw("Telemovel_Pai") Is System.DBNull.Value Then
                A.Telemovel_Pai = ""
            Else
                A.Telemovel_Pai = Drw("Telemovel_Pai")
            End If

            If Drw("Telemovel_Mae") Is System.DBNull.Value Then
                A.Telemovel_Mae = ""
            Else
                A.Telemovel_Mae = Drw("Telemovel_Mae")
            End If

            ' When the source has no document type (NULL or 0), the type is inferred from which
            ' number is filled. The order is BI → 1, passport → 3, cedula → 2, none → 0, and a
            ' number equal to "0" counts as empty. Example: BI "0" with a non-empty passport gives
            ' type 3.
            If Drw("ID_TipoDocIdent") Is System.DBNull.Value Then
                Select Case True
                    Case (BI <> "" And BI <> "0")
                        A.Id_TipoDocIdent = 1  ' BI
                    Case (PASSAPORTE <> "" And PASSAPORTE <> "0")
                        A.Id_TipoDocIdent = 3  ' Passaporte
                    Case (CEDULA <> "" And CEDULA <> "0")
                        A.Id_TipoDocIdent = 2
                    Case Else
                        A.Id_TipoDocIdent = 0
                End Select
            ElseIf CInt(Drw("ID_TipoDocIdent")) = 0 Then
                Select Case True
                    Case (BI <> "" And BI <> "0")
                        A.Id_TipoDocIdent = 1  ' BI
                    Case (PASSAPORTE <> "" And PASSAPORTE <> "0")
                        A.Id_TipoDocIdent = 3  ' Passaporte
                    Case (CEDULA <> "" And CEDULA <> "0")
                        A.Id_TipoDocIdent = 2
                    Case Else
                        A.Id_TipoDocIdent = 0
                End Select
            Else
                ' An explicit source type is renumbered as 0→1, 1→2, 2→3, 3→4, 4→9, 5→5. Any other
                ' value falls into the empty Case Else and leaves Id_TipoDocIdent as loaded from
                ' the existing record.
                Select Case CInt(Drw("ID_TipoDocIdent"))
                    Case 0
                        A.Id_TipoDocIdent = 1  ' BI
                    Case 1
                        A.Id_TipoDocIdent = 2
                    Case 2
                        A.Id_TipoDocIdent = 3
                    Case 3
                        A.Id_TipoDocIdent = 4
                    Case 4
                        A.Id_TipoDocIdent = 9
                    Case 5
                        A.Id_TipoDocIdent = 5
                    Case Else
                End Select

            End If


            If Drw("NArquivoMorto") Is System.DBNull.Value Then
                A.NArquivoMorto = ""
            Else
                A.NArquivoMorto = Drw("NArquivoMorto")
            End If

            ' When the source value is NULL or blank, OutroDocIdent follows the same
            ' BI/passport/cedula priority. When the source has text, the type decides: types 1 and
            ' 5 take BI, 2 takes cedula, 3 takes passport, and only other types keep the source
            ' text. For example, an explicit source type 0 becomes 1, so OutroDocIdent receives
            ' the BI string.
            If Drw("OutroDocIdent") Is System.DBNull.Value Then
                Select Case True
                    Case (BI <> "" And BI <> "0")
                        A.OutroDocIdent = BI
                    Case (PASSAPORTE <> "" And PASSAPORTE <> "0")
                        A.OutroDocIdent = PASSAPORTE
                    Case (CEDULA <> "" And CEDULA <> "0")
                        A.OutroDocIdent = CEDULA
                    Case Else
                        A.OutroDocIdent = ""
                End Select
            Else
                If Trim(CStr(Drw("OutroDocIdent"))) = "" Then
                    Select Case True
                        Case (BI <> "" And BI <> "0")
                            A.OutroDocIdent = BI
                        Case (PASSAPORTE <> "" And PASSAPORTE <> "0")
                            A.OutroDocIdent = PASSAPORTE
                        Case (CEDULA <> "" And CEDULA <> "0")
                            A.OutroDocIdent = CEDULA
                        Case Else
                            A.OutroDocIdent = ""
                    End Select
                Else
                    Select Case A.Id_TipoDocIdent
                        Case 1, 5
                            A.OutroDocIdent = BI
                        Case 2
                            A.OutroDocIdent = CEDULA
                        Case 3
                            A.OutroDocIdent = PASSAPORTE
                        Case Else
                            A.OutroDocIdent = Drw("OutroDocIdent")
                    End Select

                End If

            End If


            ' Process number and school are set right before Save, so a new record is created
            ' under the source's Numero within IDEscola.
            A.NumeroProcesso = Drw("Numero")
            A.Fk_Escola = IDEscola

            Dim BNov As Boolean = A.IsNew
            A.Save()

            Dim DSVacinas As DataSet
            ' Source vaccine rows are keyed by process number (Id_Aluno = NumeroProcesso), while
            ' BoletimVacina is keyed by the identification key. A must therefore be saved first so
            ' that Pk_IdentAluno exists. Each source vaccine updates the target row with the same
            ' student and vaccine, or creates one if none exists. Target vaccines absent from the
            ' source are left unchanged.
            DSVacinas = DB.Select().From(Ident_Boletim.Schema).Where(Ident_Boletim.Columns.Id_Aluno).IsEqualTo(A.NumeroProcesso).ExecuteDataSet

            For Each Dvac As DataRow In DSVacinas.Tables(0).Rows
                Dim DsBol As DataSet = DALIDENT.DB.Select(BoletimVacina.Columns.Pk_BoletimVacina).From(BoletimVacina.Schema).Where(BoletimVacina.Columns.Id_Aluno).IsEqualTo(A.Pk_IdentAluno).And(BoletimVacina.Columns.Id_Vacina).IsEqualTo(Dvac("ID_Vacina")).ExecuteDataSet
                Dim IDBol As Integer = 0
                If DsBol.Tables(0).Rows.Count <> 0 Then IDBol = CInt(DsBol.Tables(0).Rows(0).Item(0))
                Dim B As New BoletimVacina(IDBol)
                B.Id_Aluno = A.Pk_IdentAluno
                B.Id_Vacina = Dvac("ID_Vacina")

                If Dvac("Ultima_Dose") Is System.DBNull.Value Then
                    B.Ultima_DoseHasValue = False
                Else
                    B.Ultima_Dose = UtilService.CDateMinha(Dvac("Ultima_Dose"))
                End If

                If Dvac("Proxima_Dose") Is System.DBNull.Value Then
                    B.Proxima_DoseHasValue = False
                Else
                    B.Proxima_Dose = UtilService.CDateMinha(Dvac("Proxima_Dose"))
                End If

                If Dvac("Atrasada") Is System.DBNull.Value Then
                    B.Atrasada = False
                Else
                    B.Atrasada = CBool(Dvac("Atrasada"))
                End If

                If Dvac("Terminada") Is System.DBNull.Value Then
                    B.Terminada = False
                Else
                    B.Terminada = Dvac("Terminada")
                End If

                If Dvac("ID_Utilizador") Is System.DBNull.Value Then
                    B.Id_Utilizador = 0
                Else
                    B.Id_Utilizador = Dvac("ID_Utilizador")
                End If

                If Dvac("ID_Posto") Is System.DBNull.Value Then
                    B.Id_Posto = 0
                Else
                    B.Id_Posto = Dvac("ID_Posto")
                End If

                If Dvac("Data_Hora_Alt") Is System.DBNull.Value Then
                    B.Data_Hora_AltHasValue = False
                Else
                    B.Data_Hora_Alt = UtilService.CDateMinha(Dvac("Data_Hora_Alt"))
                End If

                B.Save()
            Next

        Next

        Return I
    End Function


    ''' <summary>
    ''' For the school year, copies identification data into the guardian records of enrolments
    ''' whose guardian type is 1 (Pai), 2 (Mae) or 9 (Outro). The type decides which I_IdentAluno
    ''' columns are read. The row read becomes one UPDATE of D_EncarregadoEducacao, and the return
    ''' value counts the updates executed.
    ''' </summary>
    Public Function ActualizaDadosEEQuandoPaiMaeAluno(ByVal AnoLectivo As Integer) As Integer
        Dim QrIdent As String
        Dim DSAlunos As DataSet
        Dim DSAluno As DataSet
        Dim Contador As Integer = 0
        Dim ListaTipoEE As New List(Of Integer)

        ListaTipoEE.Add(1)
        ListaTipoEE.Add(2)
        ListaTipoEE.Add(9)

        DSAlunos = DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "FKAluno", AggregateFunction.GroupBy),
                             New Aggregate(Matricula.EncarregadoEducacaoColumn, "IDEE", AggregateFunction.GroupBy),
                             New Aggregate(EncarregadoEducacao.TipoColumn, "TipoEE", AggregateFunction.GroupBy),
                             New Aggregate(EncarregadoEducacao.Fk_FormacaoProfissionalColumn, "IDFormacao", AggregateFunction.GroupBy),
                             New Aggregate(EncarregadoEducacao.Fk_ProfissaoColumn, "IDProfissao", AggregateFunction.GroupBy),
                             New Aggregate(EncarregadoEducacao.Fk_SituacaoEmpregoColumn, "IDSituacao", AggregateFunction.GroupBy)).From(OfertaTurno.Schema).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(EncarregadoEducacao.Pk_EncarregadoEducacaoColumn, Matricula.EncarregadoEducacaoColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(EncarregadoEducacao.Columns.Tipo).In(ListaTipoEE).ExecuteDataSet

        For Each Rw As DataRow In DSAlunos.Tables(0).Rows
            Dim FKAluno As Integer = CInt(Rw.Item("FKAluno"))
            Dim FKEncarregadoEducacao As Integer = 0
            If Rw.Item("IDEE") IsNot System.DBNull.Value Then FKEncarregadoEducacao = CInt(Rw.Item("IDEE"))

            Dim TipoEE As Integer

            Dim BDadosEEDeMae As Boolean = False

            If FKAluno <> 0 Then
                If FKEncarregadoEducacao <> 0 Then
                    Dim Localidade As String = ""
                    Dim Nome As String = ""
                    Dim Nacionalidade As String = ""
                    Dim SituacaoEmprego As String = ""
                    Dim Naturalidade As String = ""
                    Dim Profissao As String = ""
                    Dim Categoria As String = ""
                    Dim CodigoPostal As String = ""
                    Dim Morada As String = ""
                    Dim NIF As String = ""
                    ' The starting values 13, 9998 and 8 apply only to type 9, and only when the
                    ' guardian's own formation, profession or situation is NULL.
                    Dim IDGrauFormacaoEE As Integer = 13
                    Dim IDProfissaoEE As Integer = 9998
                    Dim IDSituacaoProfissionalFK As Integer = 8

                    TipoEE = CInt(Rw.Item("TipoEE"))

                    ' For types 1 and 2 every value comes from the student's father or mother
                    ' columns. Type 9 reads the student's own name, nationality and tax number,
                    ' but takes formation, profession and employment situation from the guardian
                    ' row itself, through BDadosEEDeMae. This overrides the mother columns
                    ' selected for those slots.
                    Select Case TipoEE
                        Case 1 ' Pai
                            Localidade = "ID_Freguesia_Residencia"
                            Nacionalidade = "ID_Nacionalidade_Pai"
                            SituacaoEmprego = "ID_SituacaoEmp_Pai"
                            Naturalidade = "ID_Naturalidade_Pai"
                            Profissao = "Codigo_Socio_Pai"
                            Categoria = "Codigo_Nivel_Pai"
                            CodigoPostal = "ID_Codigo_Postal"
                            Morada = "RESIDENCIA"
                            NIF = "NFiscalPAI"
                            Nome = "PAI"
                        Case 2 ' Mae 
                            Localidade = "ID_Freguesia_Residencia"
                            Nacionalidade = "ID_Nacionalidade_Mae"
                            SituacaoEmprego = "ID_SituacaoEmp_Mae"
                            Naturalidade = "ID_Naturalidade_Mae"
                            Profissao = "Codigo_Socio_Mae"
                            Categoria = "Codigo_Nivel_Mae"
                            CodigoPostal = "ID_Codigo_Postal"
                            Morada = "RESIDENCIA"
                            NIF = "NFiscalMAE"
                            Nome = "MAE"
                        Case 9 ' Outro
                            BDadosEEDeMae = True
                            Localidade = "ID_Freguesia_Residencia"
                            Nacionalidade = "ID_Nacionalidade"
                            SituacaoEmprego = "ID_SituacaoEmp_Mae"
                            Naturalidade = "ID_Naturalidade_Mae"
                            Profissao = "Codigo_Socio_Mae"
                            Categoria = "Codigo_Nivel_Mae"
                            CodigoPostal = "ID_Codigo_Postal"
                            Morada = "RESIDENCIA"
                            NIF = "NFiscal"
                            Nome = "Nome"

                            If Rw.Item("IDFormacao") IsNot System.DBNull.Value Then
                                IDGrauFormacaoEE = CInt(Rw.Item("IDFormacao"))
                            End If

                            If Rw.Item("IDProfissao") IsNot System.DBNull.Value Then
                                IDProfissaoEE = CInt(Rw.Item("IDProfissao"))
                            End If

                            If Rw.Item("IDSituacao") IsNot System.DBNull.Value Then
                                IDSituacaoProfissionalFK = CInt(Rw.Item("IDSituacao"))
                            End If


                        Case Else
                            Continue For
                    End Select

                    QrIdent = ""
                    ' The column names come only from the fixed strings chosen above, and FKAluno
                    ' is an Integer, so the query text depends on the guardian type and the
                    ' student key alone.
                    QrIdent = "SELECT " & Localidade & ", " & Nacionalidade & ", " & SituacaoEmprego & ", " & Naturalidade & ", " & Profissao & ", " & Categoria & ", " & CodigoPostal & ", " & Morada & ", " & NIF & ", " & Nome & "  "
                    QrIdent = QrIdent & "FROM I_IdentAluno "
                    QrIdent = QrIdent & "WHERE (PK_IdentAluno = " & FKAluno & ")"

                    DSAluno = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, QrIdent)

                    For Each R As DataRow In DSAluno.Tables(0).Rows
                        Dim Localidade1 As Integer = 0
                        Dim Nacionalidade1 As Integer = 0
                        Dim SituacaoEmprego1 As Integer = 0
                        Dim Naturalidade1 As Integer = 0
                        Dim Profissao1 As Integer = 0
                        Dim Categoria1 As Integer = 0
                        Dim CodigoPostal1 As Integer = 0
                        Dim Morada1 As String = ""
                        Dim NIF1 As Integer = 0
                        Dim Nome1 As String = ""

                        If R(Localidade) IsNot System.DBNull.Value Then Localidade1 = CInt(R(Localidade))
                        If R(Nacionalidade) IsNot System.DBNull.Value Then Nacionalidade1 = CInt(R(Nacionalidade))
                        If R(SituacaoEmprego) IsNot System.DBNull.Value Then SituacaoEmprego1 = CInt(R(SituacaoEmprego))
                        If R(Naturalidade) IsNot System.DBNull.Value Then Naturalidade1 = CInt(R(Naturalidade))
                        If R(Profissao) IsNot System.DBNull.Value Then Profissao1 = CInt(R(Profissao))
                        If R(Categoria) IsNot System.DBNull.Value Then Categoria1 = CInt(R(Categoria))
                        If R(CodigoPostal) IsNot System.DBNull.Value Then CodigoPostal1 = CInt(R(CodigoPostal))
                        ' Apostrophes are adjusted before the UPDATE literal is built. In the
                        ' address each ' becomes a space; in the name it is doubled, so SQL reads
                        ' it back as one quote. "D'Ávila" is therefore stored as "D'Ávila" for the
                        ' name but as "D Ávila" for the address.
                        If R(Morada) IsNot System.DBNull.Value Then Morada1 = Replace(CStr(R(Morada)), "'", " ")
                        If R(NIF) IsNot System.DBNull.Value Then NIF1 = CInt(R(NIF))
                        If R(Nome) IsNot System.DBNull.Value Then Nome1 = Replace(CStr(R(Nome)), "'", "''")

                        If BDadosEEDeMae = True Then
                            SituacaoEmprego1 = IDSituacaoProfissionalFK
                            Profissao1 = IDProfissaoEE
                            Categoria1 = IDGrauFormacaoEE
                        End If


                        ' The parish id is left-padded with zeros to six digits. Its first four
                        ' and first two digits become the municipality and district ids: 11234 →
                        ' "011234" → municipality 112, district 1. A parish id of 0 gives "000000"
                        ' and both ids 0; an id already longer than six digits is not padded.
                        Dim Freg As String = CStr(Localidade1)
                        Dim deZ As Integer

                        For deZ = Len(Freg) To 6
                            If Len(Freg) = 6 Then Exit For
                            Freg = "0" & Freg
                        Next

                        Dim IDConc As Integer = CInt(Mid(Freg, 1, 4))
                        Dim IDDist As Integer = CInt(Mid(Freg, 1, 2))
                        Dim Qv As String

                        Qv = "UPDATE D_EncarregadoEducacao SET Nome = '" & Nome1 & "', FK_Distrito = " & IDDist & ", FK_Concelho = " & IDConc & ", FK_Freguesia = " & Localidade1 & ", FK_Nacionalidade = " & Nacionalidade1 & ", "
                        Qv = Qv & "FK_Naturalidade = " & Naturalidade1 & ", FK_FormacaoProfissional = " & Categoria1 & ", FK_Profissao = " & Profissao1 & ", FK_SituacaoEmprego = " & SituacaoEmprego1 & ", FK_CodigoPostal = " & CodigoPostal1 & ", "
                        Qv = Qv & "Residencia = '" & Morada1 & "', NIF = " & NIF1 & " WHERE (PK_EncarregadoEducacao = " & FKEncarregadoEducacao & ")"

                        ' The UPDATE runs on the default SubSonicProvider database, while the
                        ' source row came from the identification database. Each update is
                        ' independent, so a failure leaves the earlier guardians already updated.
                        UtilService.ExecuteSQL(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qv)

                        Contador = Contador + 1
                    Next
                End If
            End If
        Next


        Return Contador
    End Function

    ''' <summary>
    ''' Builds the per-trainee table for the FSE Excel export of one class. For each student listed
    ''' in the class, it combines identification data, the enrolment's scholarship tier, classroom
    ''' hours from ImprimirMapa026, classroom days from lesson summaries, FCT hours and days, and a
    ''' trainee situation from enrolment annotations. Several columns get fixed texts or blanks, and
    ''' the column names declared here are the export's titles.
    ''' </summary>
    Public Function PreencheInformacaoExcelDadosFormandos(ByVal IDTurma As Integer, ByVal AnoLectivo As Integer, ByVal AnoCivil As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal ValorFormulaParaMinutosTempoLectivo As Double, ByVal Plica As String) As DataTable
        Dim ServicoFCT As New FCTService
        Dim ServicoUtilTmp As New UtilService

        Dim DtsreultadosFCT As DataTable
        Dim DttresultadosFCT As DataTable

        DttresultadosFCT = New DataTable
        DttresultadosFCT.Columns.Add("Curso", GetType(String))
        DttresultadosFCT.Columns.Add("Acção", GetType(String))
        DttresultadosFCT.Columns.Add("Nacionalidade", GetType(String))
        DttresultadosFCT.Columns.Add("Doc Identificação", GetType(String))
        DttresultadosFCT.Columns.Add("Tipo Doc", GetType(String))
        DttresultadosFCT.Columns.Add("Nome", GetType(String))
        DttresultadosFCT.Columns.Add("Data Nasc", GetType(String))
        DttresultadosFCT.Columns.Add("Género", GetType(String))
        DttresultadosFCT.Columns.Add("Morada", GetType(String))
        DttresultadosFCT.Columns.Add("Código Postal", GetType(String))
        DttresultadosFCT.Columns.Add("E-Mail", GetType(String))
        DttresultadosFCT.Columns.Add("Telefone", GetType(String))
        DttresultadosFCT.Columns.Add("Habilitações", GetType(String))
        DttresultadosFCT.Columns.Add("Sit Emprego", GetType(String))
        DttresultadosFCT.Columns.Add("Dim Empresa", GetType(String))
        DttresultadosFCT.Columns.Add("Serviço/Organismo", GetType(String))
        DttresultadosFCT.Columns.Add("Vínculo Laboral", GetType(String))
        DttresultadosFCT.Columns.Add("Categoria Profissional", GetType(String))
        DttresultadosFCT.Columns.Add("Escalão Rendimento", GetType(String))
        DttresultadosFCT.Columns.Add("Abrangido Accao Social Escolar", GetType(String))
        DttresultadosFCT.Columns.Add("Nivel Ensino/Função", GetType(String))
        DttresultadosFCT.Columns.Add("Grupo Docência", GetType(String))
        DttresultadosFCT.Columns.Add("Tipo Formando", GetType(String))
        DttresultadosFCT.Columns.Add("Desc Tipo Formando Outro", GetType(String))
        DttresultadosFCT.Columns.Add("Ano Realização", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Form Sala", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Form PCT", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Form Sinc", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Form Assinc", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Estrangeiro", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Estagio", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Form Base", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Form Tecnologica", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Form (Hor Laboral)", GetType(String))
        DttresultadosFCT.Columns.Add("Horas Form (Hor Pós-Laboral)", GetType(String))
        DttresultadosFCT.Columns.Add("Dias Form Sala", GetType(String))
        DttresultadosFCT.Columns.Add("Dias Form PCT", GetType(String))
        DttresultadosFCT.Columns.Add("Dias Estrangeiro", GetType(String))
        DttresultadosFCT.Columns.Add("Dias Estagio", GetType(String))
        DttresultadosFCT.Columns.Add("Dias Form (Hor Laboral)", GetType(String))
        DttresultadosFCT.Columns.Add("Dias Form (Hor Pós-Laboral)", GetType(String))
        DttresultadosFCT.Columns.Add("Total Dias Formação", GetType(String))
        DttresultadosFCT.Columns.Add("Situação Formando", GetType(String))
        DttresultadosFCT.AcceptChanges()

        ' The print map is built with ConstroiValorFormulaParaMinutosTempoLectivo(1), not with the
        ' ValorFormulaParaMinutosTempoLectivo argument; that argument is used only later, to
        ' derive classroom days. Map rows are matched to students by NumeroProcesso, with HTotal
        ' as their hours.
        DtsreultadosFCT = ServicoImpressoes.ImprimirMapa026(IDTurma, ServicoUtilTmp.ConstroiValorFormulaParaMinutosTempoLectivo(1), False, DataInicio, DataFim)

        Dim ListaAlunosMatriculados As List(Of Integer) = ServicoMatricula.GetAlunosMatriculados(IDTurma)
        Dim ListaAlunos = ServicoTurma.DaListaAlunosTurma(IDTurma)


        ' MATRICULAS SEM AVERBAMENTO DE TRANSFERENCIAS/MUDANÇAS DE CURSO/TURMA ...

        Dim Qrs As String
        Dim DsTurmaAln As DataSet
        Dim TurmaDasMatriculas As Dictionary(Of Integer, Integer)

        ' For each student enrolled in the class, the highest Fk_Averbamento across their
        ' enrolment lines becomes the situation code read later through TurmaDasMatriculas.
        Qrs = "select distinct " & Matricula.Columns.Fk_Aluno & ", max(" & Matricula.Columns.Fk_Averbamento & ")"
        Qrs = Qrs & " from " & Tables.Matricula
        Qrs = Qrs & "    join " & Tables.LinhaMatricula & " on " & Matricula.Columns.Pk_Matricula & " = " & LinhaMatricula.Columns.Fk_Matricula
        Qrs = Qrs & "    join " & Tables.OfertaTurno & " on " & LinhaMatricula.Columns.Fk_OfertaTurno & " = " & OfertaTurno.Columns.Pk_OfertaTurno
        Qrs = Qrs & "    join " & Tables.OfertaCurricular & " on " & OfertaTurno.Columns.Fk_OfertaCurricular & " = " & OfertaCurricular.Columns.Pk_OfertaCurricular
        Qrs = Qrs & " where " & OfertaCurricular.Columns.Fk_Turma & " = " & IDTurma
        Qrs = Qrs & " group by " & Matricula.Columns.Fk_Aluno
        DsTurmaAln = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qrs)
        TurmaDasMatriculas = DsTurmaAln.Tables(0).ToDictionary(Of Integer, Integer)()

        ' The FSE nationality table is loaded once, then searched in memory by Fk_Misi for each
        ' student.
        Dim nacionalidadesFSE As NacionalidadeFSECollection = DB.Select().From(NacionalidadeFSE.Schema).ExecuteAsCollection(Of NacionalidadeFSECollection)()

        For Each ALND As DTOListaAlunosDirectorTurma In ListaAlunos
            Dim A As New IdentAluno(ALND.FK_Aluno)
            Dim DataNascimento As String = ""
            Dim TipDoc As String = "1 - BI"
            Dim DocIdent As String = ""
            Dim CodPos As String = ""
            Dim Genero As String = ""
            Dim Nacionalidade As String = "99 - Outra"
            Dim ABrangBool As Boolean = False
            Dim EscRend As String = "6 - Não aplicável"
            Dim HorasSala As Double = 0
            Dim HorasEst As Double = 0
            Dim contaSumariosSala As Integer = 0
            Dim DiasSala As Integer = 0
            Dim DiasEst As Integer = 0

            ' A - A (Abrangido com ajudas de custo superior à propina) 
            '  B - B (Abrangido isento de propina e com abono de ajudas de custo inferior à propina) 
            ' C - abrangido, mas sem indicação do escalão

            If A.OutroDocIdent IsNot System.DBNull.Value Then DocIdent = A.OutroDocIdent
            ' The identification type maps to the export code: 1 → "1 - BI", 3 → "4 - Passaporte",
            ' 5 → "5 - Cartão de Cidadão". Any other type, or no type, gives "2 - Outros".
            If A.Id_TipoDocIdentHasValue Then
                Select Case A.Id_TipoDocIdent
                    Case 1
                        TipDoc = "1 - BI"
                    Case 3
                        TipDoc = "4 - Passaporte"
                    Case 5
                        TipDoc = "5 - Cartão de Cidadão"
                    Case Else
                        TipDoc = "2 - Outros"
                End Select
            Else
                TipDoc = "2 - Outros"

            End If

            If A.NascimentoHasValue = True Then
                ' The birth date is written as year-month-day with month and day padded to two
                ' digits, so day 7 of month 3 ends in "-03-07". It is emitted with Plica in front.
                DataNascimento = CStr(Year(A.Nascimento)) & "-" & CStr(IIf(Month(A.Nascimento) < 10, "0", "")) & CStr(Month(A.Nascimento)) & "-" & CStr(IIf(Day(A.Nascimento) < 10, "0", "")) & CStr(Day(A.Nascimento))
            End If

            If A.Sexo = "F" Then
                Genero = "F - Feminino"
            Else
                Genero = "M - Masculino"
            End If

            If A.Id_Codigo_PostalHasValue Then
                Dim CoPos As New T_Codigos_Postai(A.Id_Codigo_Postal)
                CodPos = CoPos.Codigo & "-" & CoPos.CP3
            End If

            ' Nationality stays "99 - Outra" unless the student's nationality id matches an FSE
            ' entry; that entry's code and designation are then used.
            If A.Id_NacionalidadeHasValue AndAlso nacionalidadesFSE.Where(Function(x) x.Fk_Misi = A.Id_Nacionalidade).Count() > 0 Then
                Dim nac As List(Of NacionalidadeFSE) = nacionalidadesFSE.Where(Function(x) x.Fk_Misi = A.Id_Nacionalidade).ToList()
                Nacionalidade = nac(0).CodigoFSE & " - " & nac(0).Designacao
            End If


            Dim LMats As List(Of Integer) = ServicoMatricula.DaDadosMatriculaAluno(A.Pk_IdentAluno, AnoLectivo, IDTurma)
            Dim IDMatr As Integer = 0
            Dim DataInicioTmp As Date = DataInicio
            ' Element 1 of DaDadosMatriculaAluno's list is taken as the enrolment id, as
            ' TransfereMatriculaAlunoParaOutraTurma also does. With no enrolment, IDMatr stays 0
            ' and the bracket, flag and start date keep their defaults.
            If LMats.Count <> 0 Then
                IDMatr = LMats(1)

                Dim M As New Matricula(IDMatr)

                ' Tier "A" or "POPHA" gives bracket 1, "B" or "POPHB" bracket 2, and "C" bracket
                ' 3, each marked as abrangido. Other values keep "6 - Não aplicável" and "N -
                ' Não".
                If M.EscalaoAse IsNot System.DBNull.Value Then
                    Select Case M.EscalaoAse
                        Case "A", "POPHA"
                            ABrangBool = True
                            EscRend = "1 - 1.º - Rendimentos iguais ou inferiores a 0,5 x IAS x 14"
                        Case "B", "POPHB"
                            ABrangBool = True
                            EscRend = "2 - 2.º - Rendimentos superiores a 0,5 x IAS x 14 e iguais ou inferiores a 1 x IAS x 14"
                        Case "C"
                            ABrangBool = True
                            EscRend = "3 - 3.º - Rendimentos superiores a 1 x IAS x 14 e iguais ou inferiores a 1,5 x IAS x 14"
                    End Select
                End If

                ' A contract start later than DataInicio moves this student's period start to the
                ' contract date. That later start then bounds both the summary count and the FCT
                ' totals below.
                If M.DataInicioContratoHasValue Then
                    If M.DataInicioContrato > DataInicio Then
                        DataInicioTmp = M.DataInicioContrato
                    End If
                End If
            End If

            ' HORAS TOTAIS DO ALUNO QUE VÊM DA FORMAÇÃO GERAL, PORVALOR DA TABELA
            For Each Rw As DataRow In DtsreultadosFCT.Select("NumeroProcesso = '" & A.NumeroProcesso & "'")
                ' If several print-map rows share the process number the last one wins; a student
                ' absent from the map keeps 0 hours.
                HorasSala = ServicoUtil.ArredondaParaValoresFSE(Rw.Item("HTotal"))
            Next

            ' DIAS SALA DO ALUNO QUE VEM SENDO DIVIDIDO PELO TEMPO LECTIVO

            Dim DsTemposSumarios As DataSet
            Dim Qr As String = ""

            ' Counts lesson summaries (tempos) and distinct summary dates for the class between
            ' this student's start and DataFim. A summary tied to a turno counts only if that
            ' turno belongs to one of the student's enrolment lines in situation 1 to 4; summaries
            ' with turno 0 always count. Dates are sent as dd-MM-yyyy with CONVERT style 105,
            ' which reads that format.
            Qr = "SELECT COUNT(" & ProfessorSumario.Columns.Pk_ProfessorSumario & ") AS TotalTempos, COUNT(DISTINCT " & ProfessorSumario.Columns.DataSumario & ") AS Dias "
            Qr = Qr & "FROM " & Tables.ProfessorSumario & " "
            Qr = Qr & "WHERE(" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ")"
            Qr = Qr & " AND (" & ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,'" & DataInicioTmp.ToString("dd-MM-yyyy") & "',105) AND CONVERT(DATETIME,'" & DataFim.ToString("dd-MM-yyyy") & "',105)) "
            Qr = Qr & " AND ((" & ProfessorSumario.Columns.Fk_OfertaTurno & " = 0) OR (" & ProfessorSumario.Columns.Fk_OfertaTurno & " IN (SELECT " & LinhaMatricula.Columns.Fk_OfertaTurno & " FROM " & Tables.LinhaMatricula & " WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " = " & IDMatr & ") "
            Qr = Qr & "AND (" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " IN (1, 2, 3, 4)) GROUP BY " & LinhaMatricula.Columns.Fk_OfertaTurno & "))) "

            DsTemposSumarios = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, Qr)

            If DsTemposSumarios.Tables(0).Rows.Count > 0 Then
                If Not DsTemposSumarios.Tables(0).Rows(0).Item(0) Is System.DBNull.Value Then
                    contaSumariosSala = DsTemposSumarios.Tables(0).Rows(0).Item(0)
                End If

                If Not DsTemposSumarios.Tables(0).Rows(0).Item(1) Is System.DBNull.Value Then
                    DiasSala = DsTemposSumarios.Tables(0).Rows(0).Item(1)
                End If

                ' Classroom days are recomputed as hours divided by the average time per day.
                ' Tempos × ValorFormula gives the total, and dividing by distinct days gives the
                ' daily time. Example: 120 tempos × 0.75 = 90, over 30 days = 3 per day, so 60
                ' hours / 3 = 20 days. With a daily time of 0 the raw distinct-day count is kept.
                If DiasSala <> 0 Then
                    Dim Tmpo As Double = Math.Round(contaSumariosSala * ValorFormulaParaMinutosTempoLectivo, 2)
                    Tmpo = Math.Round(Tmpo / DiasSala, 2)
                    If Tmpo <> 0 Then
                        DiasSala = CInt(Math.Round(HorasSala / Tmpo, 0))
                    End If

                End If
            End If


            ' HORAS TOTAIS DO ALUNO QUE VÊM DO ESTRANGEIRO E ESTAGIO, PARA APRESENTAÇÂO
            HorasEst = ServicoUtil.ArredondaParaValoresFSE(ServicoFCT.DaTotalHorasFrequentadasFCTAluno(ALND.FK_Aluno, IDTurma, DataInicioTmp, DataFim))

            ' DIAS FCT - COD DUMMY CONTROLADO A 2 //// PORQUE SE ALTERAR O CODIGO DUMMY, ALTERA TBM HORAS/DIAS NA HORASPOR DIA...
            DiasEst = ServicoFCT.DaTotalDiasFrequentadasFCTAluno(ALND.FK_Aluno, IDTurma, DataInicioTmp, DataFim, 2)


            ' SITUAÇÂO DO FORMANDO
            Dim SituacaoAluno As Integer = 0
            ' TryGetValue leaves 0 for a student missing from the dictionary, which keeps "2 - Em
            ' formação". Codes 1 to 4 map to the labels below, and absence from
            ' GetAlunosMatriculados overrides all of them with "5 - Desistente".
            TurmaDasMatriculas.TryGetValue(ALND.FK_Aluno, SituacaoAluno)

            Dim SituFinal As String = "2 - Em formação"
            If SituacaoAluno = 1 Then
                SituFinal = "3 - Transitou de ano curricular"
            End If

            If SituacaoAluno = 2 Then
                SituFinal = "4 - Retido no ano curricular"
            End If
            If SituacaoAluno = 3 Then
                SituFinal = "7 - Aprovado"
            End If

            If SituacaoAluno = 4 Then
                SituFinal = "6 - Reprovado"
            End If

            If ListaAlunosMatriculados.Contains(ALND.FK_Aluno) = False Then
                SituFinal = "5 - Desistente"
            End If

            ' The row is filled by position, matching the column order declared above. Total days
            ' is classroom days plus FCT days.
            DttresultadosFCT.Rows.Add("7", "1", Nacionalidade, DocIdent, TipDoc, A.Nome, Plica & DataNascimento, Genero, Replace(A.Residencia, vbNewLine, ""), CodPos, _
        A.Email, A.TELEFONE1, "4 - 3º ciclo (9º ano)", _
        "30 - Inactivos - A frequentarem acções de educação ou formação", _
        "", "", "", "", _
        EscRend, _
        IIf(ABrangBool, "S - Sim", "N - Não"), "", "", "", "", _
        AnoCivil, HorasSala, HorasEst, "", "", "0", "0", "", "", "", "", _
        DiasSala, DiasEst, "0", "0", "", "", DiasSala + DiasEst, SituFinal)

            DttresultadosFCT.AcceptChanges()

        Next

        Return DttresultadosFCT
    End Function

#End Region


#Region "Transferência de Matriculas de Turmas"

    ''' <summary>
    ''' Moves a student's enrolment from IDTurmaAntiga to IDTurmaNova within AnoLectivo by
    ''' repointing existing rows rather than creating a new enrolment. Nothing happens if the
    ''' student has no enrolment in the old class or already has one in the new class. Each
    ''' enrolment line in the old class moves to the new class's turno number 1 of the same
    ''' discipline. Each module line of that discipline moves to the new class's distribution for
    ''' the same curricular module.
    ''' </summary>
    Public Sub TransfereMatriculaAlunoParaOutraTurma(ByVal IDAluno As Integer, ByVal IDTurmaAntiga As Integer, ByVal IDTurmaNova As Integer, ByVal AnoLectivo As Integer)
        Dim DSLM As New DataSet
        Dim Ds, Ds2, Ds3 As DataSet

        Dim IDMatricula As Integer
        Dim LstIDMatricula As List(Of Integer)

        LstIDMatricula = ServicoMatricula.DaDadosMatriculaAluno(IDAluno, AnoLectivo, IDTurmaAntiga)

        If LstIDMatricula.Count = 0 Then Exit Sub
        IDMatricula = LstIDMatricula(1)

        If ServicoMatricula.DaDadosMatriculaAluno(IDAluno, AnoLectivo, IDTurmaNova).Count <> 0 Then Exit Sub

        DSLM = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno, MatrizCurricular.Columns.Fk_Disciplina, LinhaMatricula.Columns.Pk_LinhaMatricula).From(OfertaTurno.Schema).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurmaAntiga).And(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet

        For Each DRW As DataRow In DSLM.Tables(0).Rows

            Ds = DB.Select(OfertaTurno.Columns.Pk_OfertaTurno).From(OfertaTurno.Schema).LeftOuterJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).LeftOuterJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurmaNova).And(OfertaTurno.Columns.Numero).IsEqualTo(1).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(CInt(DRW.Item("FK_Disciplina"))).ExecuteDataSet

            ' A discipline with no turno number 1 in the new class leaves that line in the old
            ' class, though the module step below still runs for it.
            If Ds.Tables(0).Rows.Count <> 0 Then
                Dim LM As New LinhaMatricula(CInt(DRW.Item("Pk_LinhaMatricula")))
                LM.Fk_OfertaTurno = CInt(Ds.Tables(0).Rows(0).Item(0))
                LM.Save()
            End If

            Ds3 = DB.Select(DistribuicaoModulo.Columns.Pk_DistribuicaoModulo, DistribuicaoModulo.Columns.Fk_ModuloCurricular).From(DistribuicaoModulo.Schema).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn).LeftOuterJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).LeftOuterJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurmaNova).And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(CInt(DRW.Item("FK_Disciplina"))).ExecuteDataSet

            For Each DRW3 As DataRow In Ds3.Tables(0).Rows
                ' Finds the student's existing module line for this discipline and module through
                ' the enrolment id. Only the first match is repointed, and a module with no
                ' existing line is skipped rather than created.
                Ds2 = DB.Select(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo).From(LinhaMatriculaModulo.Schema).InnerJoin(DistribuicaoModulo.Pk_DistribuicaoModuloColumn, LinhaMatriculaModulo.Fk_DistribuicaoModuloColumn).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, DistribuicaoModulo.Fk_ModuloCurricularColumn).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaModulo.Fk_LinhaMatriculaColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, DistribuicaoModulo.Fk_OfertaCurricularColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(CInt(DRW.Item("FK_Disciplina"))).And(DistribuicaoModulo.Columns.Fk_ModuloCurricular).IsEqualTo(CInt(DRW3.Item("Fk_ModuloCurricular"))).And(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet

                If Ds2.Tables(0).Rows.Count <> 0 Then
                    Dim LMM As New LinhaMatriculaModulo(CInt(Ds2.Tables(0).Rows(0).Item(0)))
                    LMM.Fk_DistribuicaoModulo = CInt(DRW3.Item("Pk_DistribuicaoModulo"))
                    LMM.Save()
                End If
            Next
        Next

    End Sub

#End Region

#Region "Fotografia"

    ''' <summary>
    ''' IsNew means no Imagem row is linked to the student. A student counts as having a photo
    ''' whenever a row exists, regardless of the bytes it holds.
    ''' </summary>
    Public Function VerificaAlunoTemFoto(ByVal IDAluno As Integer) As Boolean
        Dim TabelaImagem As New Imagem(Imagem.Columns.Fk_Aluno, IDAluno)
        If TabelaImagem.IsNew = True Then Return False
        Return True
    End Function

#End Region

#Region "Gravação comum"

    ''' <summary>
    ''' The lock is shared across all AlunoService instances, so GravaAluno calls within this
    ''' process run one at a time.
    ''' </summary>
    Private Shared lockObj As New Object

    ''' <summary>
    ''' For a new student, the process number is computed and the record saved inside the same lock,
    ''' so two concurrent saves in this process cannot read the same maximum. Saves from other
    ''' processes are outside this lock. With NovoAluno False the caller's NumeroProcesso is kept.
    ''' The log user is prefixed with "(P) ".
    ''' </summary>
    Public Function GravaAluno(ByVal AlunoIdent As IdentAluno, ByVal IDEscola As Integer, ByVal NovoAluno As Boolean, ByVal UtilizadorLog As String) As IdentAluno
        SyncLock lockObj
            If NovoAluno = True Then
                AlunoIdent.NumeroProcesso = DaUltimoNumeroProcesso(IDEscola)
            End If

            AlunoIdent.Save("(P) " & UtilizadorLog)
            Return AlunoIdent
        End SyncLock
    End Function

    ''' <summary>
    ''' Lists, for one year and school, the students in classes of teaching system 2, one entry per
    ''' distinct group of student, class, year and system. Each student is reloaded through Entidade
    ''' for process number and name. Year designations "10", "11" and "12" are shown as "10(1)",
    ''' "11(2)" and "12(3)"; other designations become "".
    ''' </summary>
    Public Function DaListagemGeralAlunosProfissional(ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As List(Of DTOProcuraAlunos)
        Dim Lista As New List(Of DTOProcuraAlunos)
        Dim Ds As DataSet

        Dim EntidadeX As Entidade
        Dim AnoEmStr As String
        Dim AnoEmInt As Integer

        Ds = DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy),
                       New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy),
                       New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy),
                       New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy),
                       New Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                       New Aggregate(Curso.Fk_SistemaEnsinoColumn, AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(OfertaCurricular.Columns.Fk_Turma).In(DB.Select(OfertaCurricular.Columns.Fk_Turma).From(OfertaCurricular.Schema).Where(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola)).And(Curso.Columns.Fk_SistemaEnsino).IsEqualTo(2).ExecuteDataSet

        For Each DRW As DataRow In Ds.Tables(0).Rows
            AnoEmInt = 0
            AnoEmStr = ""

            EntidadeX = New Entidade
            EntidadeX.LoadAluno(CInt(DRW.Item("FK_Aluno")))

            If EntidadeX.DataNascimento IsNot DBNull.Value Then
                If EntidadeX.DataNascimento <> "" Then
                    AnoEmInt = ServicoUtil.CalculaIdade(UtilService.CDateMinha(EntidadeX.DataNascimento), Date.Now)
                End If
            End If

            Select Case CStr(DRW.Item("Ano"))
                Case "10"
                    AnoEmStr = "10(1)"
                Case "11"
                    AnoEmStr = "11(2)"
                Case "12"
                    AnoEmStr = "12(3)"
            End Select

            Lista.Add(New DTOProcuraAlunos(DRW.Item("FK_Aluno"), EntidadeX.Processo, EntidadeX.Nome, EntidadeX.Nome, AnoEmStr, CStr(DRW.Item("Turma")), CInt(DRW.Item("IDTurma"))))
        Next

        Return Lista
    End Function


    ''' <summary>
    ''' Returns one DTO per distinct student–enrolment pair in any class of AnoLectivo, across all
    ''' schools. Only FK_Aluno and PK_Matricula are filled; the other fields are zero or empty.
    ''' </summary>
    Public Function GetListaAlunosMatriculados(ByVal AnoLectivo As Integer) As List(Of DTOListaAlunosDirectorTurma)
        Dim Ds As DataSet
        Dim Lista As New List(Of DTOListaAlunosDirectorTurma)

        Ds = DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy),
                       New Aggregate(Matricula.Pk_MatriculaColumn, "PK_Matricula", AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet

        For Each DRW As DataRow In Ds.Tables(0).Rows
            Lista.Add(New DTOListaAlunosDirectorTurma(0, DRW.Try("FK_Aluno", 0), "", 0, 0, DRW.Try("PK_Matricula", 0)))
        Next

        Return Lista
    End Function

    ''' <summary>
    ''' Returns Nothing when the student has no teaching-system-2 enrolment in that year and school.
    ''' Otherwise it returns a DTO holding only the student id and the class of the most recent
    ''' enrolment.
    ''' </summary>
    Public Function VerificaAlunoMatriculadoAnoLectivo(ByVal IDAluno As Integer, ByVal AnoLectivo As Integer, ByVal IDEscola As Integer) As DTOProcuraAlunos
        Dim Ds As DataSet
        Dim Obj As DTOProcuraAlunos = Nothing


        Ds = DB.Select(New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy),
                       New Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy),
                       New Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy),
                       New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy),
                       New Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                       New Aggregate(Curso.Fk_SistemaEnsinoColumn, AggregateFunction.GroupBy),
                       New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).And(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(OfertaCurricular.Columns.Fk_Turma).In(DB.Select(OfertaCurricular.Columns.Fk_Turma).From(OfertaCurricular.Schema).Where(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola)).And(Curso.Columns.Fk_SistemaEnsino).IsEqualTo(2).OrderDesc(Matricula.Columns.DataMatricula).ExecuteDataSet

        If Ds.Tables(0).Rows.Count = 0 Then Return Obj

        Obj = New DTOProcuraAlunos(IDAluno, 0, "", "", "", "", CInt(Ds.Tables(0).Rows(0).Item("IDTurma")))

        Return Obj
    End Function

    ''' <summary>
    ''' Lists the student's classes in this school for every year except AnoLectivoActual, newest
    ''' first. Year ids 14, 15 and 16 are labelled "1(10)", "2(11)" and "3(12)"; other ids get an
    ''' empty label.
    ''' </summary>
    Public Function DaListaAnosLectivosAluno(ByVal IDEscola As Integer, ByVal PKAluno As Integer, ByVal AnoLectivoActual As Integer) As List(Of DTOTurmas)
        Dim Lista As New List(Of DTOTurmas)
        Dim Ds As DataSet
        Dim NomeAno As String
        Dim Drw As DataRow

        Ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                       New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy),
                       New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                       New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).And(Turma.Columns.AnoLectivo).IsNotEqualTo(AnoLectivoActual).And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderDesc(Turma.Columns.AnoLectivo).ExecuteDataSet

        For Each Drw In Ds.Tables(0).Rows
            NomeAno = ""

            Select Case CInt(Drw.Item("IDAno"))
                Case 14
                    NomeAno = "1(10)"
                Case 15
                    NomeAno = "2(11)"
                Case 16
                    NomeAno = "3(12)"
            End Select

            Lista.Add(New DTOTurmas(CInt(Drw.Item("IDTurma")), NomeAno, CStr(Drw.Item("NomeTurma")), "", 0, 0, 0, 0, CInt(Drw.Item("AnoLectivo")), 0))
        Next

        Return Lista
    End Function


    ''' <summary>
    ''' Returns the class of the latest enrolment in AnoLectivo. Failing that, it falls back to the
    ''' latest enrolment in any year, breaking ties on enrolment date by the higher class id. It
    ''' returns 0 when the student has no enrolment at all.
    ''' </summary>
    Public Function DaIDTurmaAluno(ByVal PKAluno As Integer, AnoLectivo As Integer) As Integer
        Dim Ds As DataSet
        Dim IDTurma As Integer = 0

        Ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                       New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy),
                       New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).OrderDesc(Matricula.Columns.DataMatricula).ExecuteDataSet
        If Ds.Tables(0).Rows.Count <> 0 Then
            If Ds.Tables(0).Rows(0).Item(0) IsNot System.DBNull.Value Then
                IDTurma = CInt(Ds.Tables(0).Rows(0).Item(0))
            End If
        End If
        If IDTurma = 0 Then
            Ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                           New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy),
                           New Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).OrderDesc(Matricula.Columns.DataMatricula).OrderDesc(Turma.Columns.Pk_Turma).ExecuteDataSet
            If Ds.Tables(0).Rows.Count <> 0 Then
                If Ds.Tables(0).Rows(0).Item(0) IsNot System.DBNull.Value Then
                    IDTurma = CInt(Ds.Tables(0).Rows(0).Item(0))
                End If
            End If
        End If

        Return IDTurma
    End Function


    ''' <summary>
    ''' Returns "IDTurma#IDCurso#Curso" entries for the year, latest enrolment first. Grouping by
    ''' enrolment date can repeat a class-course pair, which is why Contains is checked. With no
    ''' enrolment the list holds "0#0#", so callers can always read element 0 and split it into
    ''' three parts.
    ''' </summary>
    Public Function DaListaIDTurmaCursoAluno(ByVal PKAluno As Integer, AnoLectivo As Integer) As List(Of String)
        Dim Lista As New List(Of String)
        Dim sd As String
        Dim Ds As DataSet
        Dim Drw As DataRow

        Ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                       New Aggregate(Curso.Pk_CursoColumn, "IDCurso", AggregateFunction.GroupBy),
                       New Aggregate(Curso.NomeColumn, "Curso", AggregateFunction.GroupBy),
                       New Aggregate(Matricula.DataMatriculaColumn, AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).OrderDesc(Matricula.Columns.DataMatricula).ExecuteDataSet

        For Each Drw In Ds.Tables(0).Rows
            sd = CStr(Drw.Item("IDTurma")) & "#" & CStr(Drw.Item("IDCurso")) & "#" & CStr(Drw.Item("Curso"))
            If Lista.Contains(sd) = False Then
                Lista.Add(sd)
            End If
        Next

        If Lista.Count = 0 Then
            Lista.Add("0#0#")
        End If

        Return Lista
    End Function

    ''' <summary>
    ''' Lists the student's stored documents ordered by document date. The date is re-parsed with
    ''' CDateMinha and shown in short form, and a NULL file body becomes Nothing. The other text
    ''' columns go through CStr directly, so a NULL in any of them raises.
    ''' </summary>
    Public Function DaListaDocumentosAluno(ByVal IDAluno As Integer) As List(Of DTODocumentoAluno)
        Dim Ds As DataSet
        Dim Lista As New List(Of DTODocumentoAluno)
        Dim DataDoc As String
        Dim Documento As Byte()

        Ds = DALIMAGENS.DB.Select().From(DocumentosAluno.Schema).Where(DocumentosAluno.Columns.Fk_Aluno).IsEqualTo(IDAluno).OrderAsc(DocumentosAluno.Columns.DataDocumento).ExecuteDataSet

        For Each Drw As DataRow In Ds.Tables(0).Rows
            DataDoc = UtilService.CDateMinha(CStr(Drw.Item("DataDocumento"))).ToShortDateString()
            Documento = Nothing

            If Drw.Item("Documento") IsNot System.DBNull.Value Then
                Documento = CType(Drw.Item("Documento"), Byte())
            End If

            Lista.Add(New DTODocumentoAluno(CInt(Drw.Item("PK_DocumentoAluno")), CInt(Drw.Item("FK_Aluno")), DataDoc, CStr(Drw.Item("Entidade")), CStr(Drw.Item("Assunto")), CStr(Drw.Item("NomeFicheiro")), Documento))
        Next

        Return Lista
    End Function

    Public Sub ApagaDocumentoAluno(ByVal IDDocumento As Integer)
        DocumentosAluno.Delete(IDDocumento)
    End Sub

    ''' <summary>
    ''' Inserts a document (IDDocumento 0) or updates one, and returns its key. Passing Nothing for
    ''' Documento leaves the stored bytes as loaded, so the metadata can be edited without
    ''' re-sending the file.
    ''' </summary>
    Public Function GravaDocumentoAluno(ByVal IDDocumento As Integer, ByVal IDAluno As Integer, ByVal Data As Date, ByVal Entidade As String, ByVal Assunto As String, ByVal NomeFicheiro As String, ByVal Documento As Byte()) As Integer
        Dim DocAluno As New DocumentosAluno(IDDocumento)
        DocAluno.Fk_Aluno = IDAluno
        DocAluno.DataDocumento = Data
        DocAluno.Entidade = Entidade
        DocAluno.Assunto = Assunto
        DocAluno.NomeFicheiro = NomeFicheiro
        If Documento IsNot Nothing Then
            DocAluno.Documento = Documento
        End If

        DocAluno.Save()
        Return DocAluno.Pk_DocumentoAluno
    End Function


    ''' <summary>
    ''' Builds the student's school path. It adds Inovar Alunos entries when a connection to that
    ''' database is found, then the vocational enrolments from this database, all into one list
    ''' sorted with ComparadorDTOPercursoEscolarAluno. An empty MISI connection string only leaves
    ''' level names blank.
    ''' </summary>
    Public Function DaListaPercursoEscolarDoAluno(ByVal pkAluno As Integer, ByVal NomeEscola As String) As List(Of DTOPercursoEscolarAluno)
        Dim CNNbasico As String
        Dim CnnMISI As String
        Dim Lista As New List(Of DTOPercursoEscolarAluno)

        CnnMISI = ServicoUtil.DaConnectionStringInovarMISI()
        CNNbasico = DaConnectionStringProgramaInovarAlunos()


        If CNNbasico <> "" Then
            DaListaPercursoEscolarAluno_InovarAlunos(CNNbasico, CnnMISI, pkAluno, Lista)
        End If

        DaListaPercursoEscolarAluno_Profissional(pkAluno, NomeEscola, Lista)

        Lista.Sort(New ComparadorDTOPercursoEscolarAluno())

        Return Lista
    End Function


    ''' <summary>
    ''' Appends basic-education entries to lPercurso and returns the same list. It adds manually
    ''' recorded D_PercursoEscolarAluno rows for years without a basic enrolment (flag True). It
    ''' also adds one entry per basic enrolment found through cnnBasico (flag False). Level, year
    ''' and school names come from lookup dictionaries loaded here.
    ''' </summary>
    Public Function DaListaPercursoEscolarAluno_InovarAlunos(ByVal cnnBasico As String, ByVal cnnMISI As String, ByVal pkAluno As Integer, ByVal lPercurso As List(Of DTOPercursoEscolarAluno)) As List(Of DTOPercursoEscolarAluno)
        Dim DsMatriculas As DataTable

        Dim AnosLectivosBasico As String

        Dim IDMatriculaBasico As Integer

        Dim AnoLectivoBasico As Integer

        Dim Qr As String
        Dim IDNivelEscolar As Integer
        Dim nomeNivel As String
        Dim nomeAno As String


        Dim DsNiveis As DataTable
        Dim DRWNiveis As DataRow
        Dim DrwMatriculas As DataRow

        Dim RW As DataRow

        Dim TransitaAno As Boolean

        Dim DsMatTransitouAno As DataTable
        Dim DRWTransitouAno As DataRow

        Dim ListaNivelAno As List(Of String)
        Dim DrwListaNivelAno As DataRow

        Dim DrwEscolas As DataRow

        Dim DrwLinhasMatricula As DataRow

        Dim NomeEscolaBasico As String
        Dim NomeAnoLectivo As String

        Dim IDAnoEscolar As Integer

        Dim NomeEscola As String

        Dim LPks As New List(Of Integer)


        Qr = ""
        Qr = "SELECT M_Turma.PK_Turma, M_Turma.AnoLectivo, M_Turma.FK_Escola, M_Matricula.FK_Nivel, M_Matricula.FK_AnoNaTurma, M_Matricula.PK_Matricula, M_LinhaMatricula.TransitaAno "
        Qr = Qr & "FROM M_Turma INNER JOIN M_Matricula ON M_Turma.PK_Turma = M_Matricula.FK_Turma INNER JOIN M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula "
        Qr = Qr & "WHERE (M_Matricula.FK_Aluno = " & pkAluno & ") "
        Qr = Qr & "GROUP BY M_Turma.PK_Turma, M_Turma.AnoLectivo, M_Turma.FK_Escola, M_Matricula.FK_Nivel, M_Matricula.FK_AnoNaTurma, M_Matricula.PK_Matricula, M_LinhaMatricula.TransitaAno "
        Qr = Qr & "ORDER BY M_Turma.AnoLectivo, M_LinhaMatricula.TransitaAno DESC"
        DsMatriculas = ServicoUtil.GetDataSet(cnnBasico, Qr).Tables(0)

        ' The year list starts with -1 so that the NOT IN clause stays valid with no enrolments.
        ' No enrolments give "(-1)"; enrolments in two years give, for example, "(-1, 2018,
        ' 2019)". Manual path rows in those years are skipped because the enrolment loop below
        ' already covers them.
        AnosLectivosBasico = "(-1"

        For Each DrwMatriculas In DsMatriculas.Rows
            AnosLectivosBasico = AnosLectivosBasico & ", " & CInt(DrwMatriculas.Item("AnoLectivo"))
        Next

        AnosLectivosBasico = AnosLectivosBasico & ")"

        Qr = "SELECT D_PercursoEscolarAluno.PK_PercursoEscolarAluno, D_PercursoEscolarAluno.AnoLectivo, D_PercursoEscolarAluno.AnoLectivoTexto, D_PercursoEscolarAluno.NomeEscola, D_PercursoEscolarAluno.FK_AnoEscolar, D_PercursoEscolarAluno.NomeAnoEscolar, D_PercursoEscolarAluno.FK_NivelEscolar, I_IdentAluno.NOME "
        Qr = Qr & "FROM D_PercursoEscolarAluno INNER JOIN I_IdentAluno ON D_PercursoEscolarAluno.FK_Aluno = I_IdentAluno.PK_IdentAluno "
        Qr = Qr & "WHERE (I_IdentAluno.PK_IdentAluno = " & pkAluno & ") AND (NOT (D_PercursoEscolarAluno.AnoLectivo IN " & AnosLectivosBasico & ")) "
        Qr = Qr & "ORDER BY D_PercursoEscolarAluno.AnoLectivo"
        DsNiveis = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, Qr).Tables(0)

        Dim Niveis As New Dictionary(Of Integer, String)

        If cnnMISI <> "" Then
            Qr = "SELECT PK_NivelEnsino, Designacao FROM NivelEnsino"
            For Each DRWNiveis In ServicoUtil.GetDataSet(cnnMISI, Qr).Tables(0).Rows
                If Niveis.ContainsKey(DRWNiveis("PK_NivelEnsino")) = False Then
                    Niveis.Add(DRWNiveis("PK_NivelEnsino"), DRWNiveis("Designacao"))
                End If
            Next
        End If

        ' Quando tem transferencia de escolas na mesam matricula --- varias matriculas, é preciso o ano que vem nas diferentes matriculas...
        Qr = "SELECT M_LinhaMatricula.TransitaAno, M_Matricula.FK_AnoNaTurma "
        ' Reads TransitaAno for each year-in-class, True first. The loop below takes only the
        ' first row for each FK_AnoNaTurma, so a year with any line marked TransitaAno counts as
        ' passed.
        Qr = Qr & "FROM M_LinhaMatricula INNER JOIN M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula "
        Qr = Qr & "WHERE (M_Matricula.FK_Aluno = " & pkAluno & ") "
        Qr = Qr & "GROUP BY M_Matricula.FK_AnoNaTurma, M_LinhaMatricula.TransitaAno "
        Qr = Qr & "ORDER BY M_LinhaMatricula.TransitaAno DESC"
        DsMatTransitouAno = ServicoUtil.GetDataSet(cnnBasico, Qr).Tables(0)

        ' TRAZ MATRICULAS E PERCURSO CORRETO NO BASICO ...

        For Each RW In DsNiveis.Rows
            IDNivelEscolar = ServicoUtil.TryGetValue(RW.Item("FK_NivelEscolar"), 0)
            NomeEscolaBasico = ""
            IDAnoEscolar = ServicoUtil.TryGetValue(RW.Item("FK_AnoEscolar"), 0)
            TransitaAno = False

            If Niveis.ContainsKey(IDNivelEscolar) Then NomeEscolaBasico = Niveis(IDNivelEscolar)
            For Each DRWTransitouAno In DsMatTransitouAno.Select("Fk_AnoNaTurma = " & IDAnoEscolar)
                TransitaAno = ServicoUtil.TryGetValue(DRWTransitouAno.Item("TransitaAno"), False)
                Exit For
            Next
            lPercurso.Add(New DTOPercursoEscolarAluno(RW.Item("PK_PercursoEscolarAluno"), pkAluno, IDNivelEscolar, NomeEscolaBasico, IDAnoEscolar, ServicoUtil.TryGetValue(RW.Item("NomeAnoEscolar"), ""), ServicoUtil.TryGetValue(RW.Item("AnoLectivo"), 0), ServicoUtil.TryGetValue(RW.Item("AnoLectivoTexto"), ""), ServicoUtil.TryGetValue(RW.Item("NomeEscola"), ""), True, 0, 0, TransitaAno))
        Next

        ' Traz os Anos para igual ao Profissional ....

        Dim DIC As New Dictionary(Of Integer, List(Of String))
        ' DIC maps each D_NomeAnoEscolar key to [FK_NivelEnsino, Designacao]. It supplies the year
        ' name and, through Niveis, the level name.
        Qr = "SELECT * FROM D_NomeAnoEscolar"
        For Each DrwListaNivelAno In ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, Qr).Tables(0).Rows
            ListaNivelAno = New List(Of String)
            ListaNivelAno.Add(DrwListaNivelAno("FK_NivelEnsino"))
            ListaNivelAno.Add(DrwListaNivelAno("Designacao"))
            If DIC.ContainsKey(CInt(DrwListaNivelAno("PK_NomeAnoEscolar"))) = False Then
                DIC.Add(CInt(DrwListaNivelAno("PK_NomeAnoEscolar")), ListaNivelAno)
            End If
        Next

        ' FIM ANOS

        Dim DicEscolas As New Dictionary(Of Integer, String)

        Qr = "SELECT * FROM D_EscolasAgrupamento"
        For Each DrwEscolas In ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString, Qr).Tables(0).Rows
            If DrwEscolas.Item("PK_EscolaAgrupamento") IsNot System.DBNull.Value Then
                NomeEscola = ""
                If DrwEscolas.Item("NomeEscola") IsNot System.DBNull.Value Then NomeEscola = CStr(DrwEscolas.Item("NomeEscola"))
                If DicEscolas.ContainsKey(DrwEscolas.Item("PK_EscolaAgrupamento")) = False Then DicEscolas.Add(DrwEscolas.Item("PK_EscolaAgrupamento"), NomeEscola)
            End If
        Next

        ' FIM ESCOLAS ...

        Dim nomeEscolaMatricula As String
        Dim AnoEscolar As Integer
        Dim FKTurma As Integer
        Dim FKEscola As Integer

        ' DsMatriculas can hold several rows for one enrolment when its lines differ in
        ' TransitaAno. LPks keeps the first of them, which the ORDER BY makes the TransitaAno =
        ' True row within that year.
        For Each DrwLinhasMatricula In DsMatriculas.Rows
            IDMatriculaBasico = CInt(DrwLinhasMatricula("Pk_Matricula"))
            If LPks.Contains(IDMatriculaBasico) = True Then
                Continue For
            End If

            LPks.Add(IDMatriculaBasico)

            AnoEscolar = CInt(DrwLinhasMatricula("Fk_AnoNaTurma"))
            AnoLectivoBasico = CInt(DrwLinhasMatricula("AnoLectivo"))
            FKTurma = CInt(DrwLinhasMatricula("Pk_Turma"))
            FKEscola = CInt(DrwLinhasMatricula("Fk_Escola"))

            ' The school-year label is the start year, "/", then the third and fourth digits of
            ' the following year, so 2019 gives "2019/20".
            NomeAnoLectivo = CStr(AnoLectivoBasico) & "/" & Mid(CStr(AnoLectivoBasico + 1), 3, 2)

            nomeAno = ""
            nomeEscolaMatricula = ""
            nomeNivel = ""

            IDNivelEscolar = ServicoUtil.TryGetValue(DrwLinhasMatricula("FK_Nivel"), 0)

            If DIC.ContainsKey(AnoEscolar) Then nomeAno = DIC.Item(AnoEscolar)(1)
            If DicEscolas.ContainsKey(FKEscola) Then nomeEscolaMatricula = DicEscolas.Item(FKEscola)
            If DIC.ContainsKey(AnoEscolar) Then
                If Niveis.ContainsKey(CInt(DIC.Item(AnoEscolar)(0))) Then nomeNivel = Niveis.Item(CInt(DIC.Item(AnoEscolar)(0)))
            End If

            lPercurso.Add(New DTOPercursoEscolarAluno(0, pkAluno, IDNivelEscolar, nomeNivel, AnoEscolar, nomeAno, AnoLectivoBasico, NomeAnoLectivo, nomeEscolaMatricula, False, FKTurma, IDMatriculaBasico, ServicoUtil.TryGetValue(DrwLinhasMatricula("TransitaAno"), False)))
        Next

        Return lPercurso
    End Function


    ''' <summary>
    ''' Appends one entry to LP for each active enrolment (MatriculaActiva not 0) of the student.
    ''' Each entry is labelled "Ensino Secundário - Profissional", carries the given school name,
    ''' and has TransitaAno always True. Year ids 14–16 become "1 (10)", "2 (11)" and "3 (12)".
    ''' </summary>
    Public Function DaListaPercursoEscolarAluno_Profissional(ByVal IDAluno As Integer, ByVal NomeEscola As String, ByVal LP As List(Of DTOPercursoEscolarAluno)) As List(Of DTOPercursoEscolarAluno)
        Dim Ds As DataSet
        Dim NomeAno As String
        Dim NomeAnoLectivo As String
        Dim Drw As DataRow


        Ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                       New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                       New Aggregate(Turma.AnoLectivoColumn, "AnoLectivo", AggregateFunction.GroupBy),
                       New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(Matricula.Columns.MatriculaActiva).IsNotEqualTo(0).ExecuteDataSet

        For Each Drw In Ds.Tables(0).Rows
            NomeAno = ""

            Select Case CInt(Drw.Item("IDAno"))
                Case 14
                    NomeAno = "1 (10)"
                Case 15
                    NomeAno = "2 (11)"
                Case 16
                    NomeAno = "3 (12)"
            End Select

            NomeAnoLectivo = CStr(Drw.Item("AnoLectivo")) & "/" & Mid(CStr(CInt(Drw.Item("AnoLectivo")) + 1), 3, 2)

            LP.Add(New DTOPercursoEscolarAluno(0, IDAluno, 0, "Ensino Secundário - Profissional", CInt(Drw.Item("IDAno")), NomeAno, CInt(Drw.Item("AnoLectivo")), NomeAnoLectivo, NomeEscola, False, CInt(Drw.Item("IDTurma")), CInt(Drw.Item("IDMatricula")), True))
        Next

        Return LP


    End Function


    ''' <summary>
    ''' Returns "date#school" for the student's transferred enrolment with the highest key, or "#"
    ''' when there is none. It also returns "#" when that enrolment's school name or id is NULL, or
    ''' when its line has no situation date. The line used is the one LinhaMatricula loads by
    ''' Fk_Matricula, which may be one of several.
    ''' </summary>
    Public Function DaSituacaoAlunoSeTransferido(ByVal IDAluno As Integer, Optional ByVal SeparadorData As String = "") As String
        Dim DsMatricula As DataSet
        Dim LRet As String = "#"
        Dim SData As String
        Dim LM As LinhaMatricula

        DsMatricula = DB.Select(New Aggregate(MatriculaTransferida.NomeEscolaColumn, "NomeEscola", AggregateFunction.GroupBy),
                                New Aggregate(Matricula.Pk_MatriculaColumn, "IDMatricula", AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(MatriculaTransferida.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).OrderDesc(Matricula.Columns.Pk_Matricula).ExecuteDataSet
        If DsMatricula.Tables(0).Rows.Count = 0 Then Return LRet

        If DsMatricula.Tables(0).Rows(0).Item(0) Is System.DBNull.Value OrElse DsMatricula.Tables(0).Rows(0).Item(1) Is System.DBNull.Value Then Return LRet

        LM = New LinhaMatricula(LinhaMatricula.Columns.Fk_Matricula, CInt(DsMatricula.Tables(0).Rows(0).Item(1)))

        If LM.IsNew OrElse Not LM.DataSituacaoHasValue Then Return LRet

        If SeparadorData <> "" Then
            ' With a separator, the date is written day, month, year, padded to two digits: day 5
            ' of month 3 with "/" gives "05/03/" followed by the year. Without a separator, the
            ' current culture's short date format is used.
            SData = If(LM.DataSituacao.Day < 10, "0", "") & CStr(LM.DataSituacao.Day) & SeparadorData & If(LM.DataSituacao.Month < 10, "0", "") & CStr(LM.DataSituacao.Month) & SeparadorData & CStr(LM.DataSituacao.Year)
            LRet = SData & "#" & CStr(DsMatricula.Tables(0).Rows(0).Item(0))
        Else
            LRet = LM.DataSituacao.ToShortDateString() & "#" & CStr(DsMatricula.Tables(0).Rows(0).Item(0))
        End If

        Return LRet
    End Function


#End Region

End Class
End Namespace
