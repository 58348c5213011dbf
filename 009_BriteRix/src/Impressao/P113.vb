' Builds the disciplinary tables of one class for printing. The constructor first counts students
' per disciplinary reason and loads the involved students' process numbers and names from the
' identity database, then counts students per penalty. Each count comes from distinct student and
' description pairs, so repeated records of one student under one description count once.
Imports BriteRix.DALIDENT
Imports BriteRix.DAL
Imports MilaLia.Core.Extensions.Data
Imports SubSonic.Utilities


Namespace Impressao
Public Class P113


    Public Property ProcessosDisciplinares As DataTable

    Public Property PemasDisciplinares As DataTable

    Public Property AlunosEnvolvidos As DataTable

    ''' <summary>
    ''' Both tables are filled here; AlunosEnvolvidos is set only by the first call.
    ''' </summary>
    Sub New(ByVal idTurma As Integer)
        Me.GetOcurrenciasDisciplinar(idTurma)
        Me.GePEnasOcurrenciasDisciplinar(idTurma)

    End Sub


    Private Sub GetOcurrenciasDisciplinar(ByVal idTurma As Integer)

        Dim PD As New DataTable
        PD.Columns.Add("Tipificacao", GetType(String))
        PD.Columns.Add("NumOcorrenciasNaSala", GetType(String))
        PD.AcceptChanges()

        Dim hashRegistosDisciplinares As New Dictionary(Of String, Integer)
        Dim qtdeRegistos As Integer
        Dim descricao As String
        ' Distinct over student and reason makes each row one student per reason, scoped to the
        ' class through its enrolment lines, shifts and curricular offers.
        Dim lstOcurrenciasDisciplinar As DataTable = DAL.DB.Select("Distinct " & Matricula.Fk_AlunoColumn.QualifiedName, MotivoDisciplinar.DescricaoColumn.QualifiedName).From(RegistoDisciplinar.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, RegistoDisciplinar.Fk_MatriculaColumn).InnerJoin(MotivoDisciplinar.Pk_MotivoDisciplinarColumn, RegistoDisciplinar.Fk_MotivoDisciplinarColumn).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0)

        Dim lsTipificacao = lstOcurrenciasDisciplinar.Distinct(Of String)(MotivoDisciplinar.Columns.Descricao)
        Dim alunosDistinc = lstOcurrenciasDisciplinar.Distinct(Matricula.Columns.Fk_Aluno)

        For Each descricao In lsTipificacao
            ' The filter counts students, not records: student 7 with two "Atraso" records and
            ' student 9 with one give the pairs (7, Atraso) and (9, Atraso), so the count is 2.
            ' Single quotes are doubled so a description containing one stays a valid filter
            ' literal.
            qtdeRegistos = lstOcurrenciasDisciplinar.Select(MotivoDisciplinar.Columns.Descricao & " = '" & Replace(descricao, "'", "''") & "'").Count
            hashRegistosDisciplinares(descricao) = qtdeRegistos
        Next

        For Each kvp As KeyValuePair(Of String, Integer) In hashRegistosDisciplinares
            ' The column is typed String, so the count is stored as text.
            PD.Rows.Add(kvp.Key, kvp.Value)
        Next

        ProcessosDisciplinares = PD
        ' Passes the distinct student ids collected from the reason query.
        HashIDAlunoNomeAluno(alunosDistinc)

    End Sub
    Private Sub GePEnasOcurrenciasDisciplinar(ByVal idTurma As Integer)

        Dim PD As New DataTable
        PD.Columns.Add("Tipificacao", GetType(String))
        PD.Columns.Add("NumOcorrenciasNaSala", GetType(String))
        PD.AcceptChanges()

        Dim hashRegistosDisciplinares As New Dictionary(Of String, Integer)
        Dim qtdeRegistos As Integer
        Dim descricao As String
        ' The inner joins keep only records that have both a reason and a penalty.
        Dim lstOcurrenciasDisciplinar As DataTable = DAL.DB.Select("Distinct " & Matricula.Fk_AlunoColumn.QualifiedName, PenaDisciplinar.DescricaoColumn.QualifiedName).From(RegistoDisciplinar.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, RegistoDisciplinar.Fk_MatriculaColumn).InnerJoin(MotivoDisciplinar.Pk_MotivoDisciplinarColumn, RegistoDisciplinar.Fk_MotivoDisciplinarColumn).InnerJoin(PenaDisciplinar.Pk_PenaDisciplinarColumn, RegistoDisciplinar.Fk_PenaDisciplinarColumn).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0)

        ' The table is keyed on the penalty description, so the counts are students per penalty.
        Dim lsTipificacao = lstOcurrenciasDisciplinar.Distinct(Of String)(PenaDisciplinar.Columns.Descricao)

        For Each descricao In lsTipificacao
            qtdeRegistos = lstOcurrenciasDisciplinar.Select(PenaDisciplinar.Columns.Descricao & " = '" & Replace(descricao, "'", "''") & "'").Count
            hashRegistosDisciplinares(descricao) = qtdeRegistos
        Next

        For Each kvp As KeyValuePair(Of String, Integer) In hashRegistosDisciplinares
            PD.Rows.Add(kvp.Key, kvp.Value)
        Next

        Me.PemasDisciplinares = PD

    End Sub

    Private Sub HashIDAlunoNomeAluno(ByVal l As IEnumerable(Of Integer))
        ' With no students the identity query is skipped, and an empty table with the same two
        ' column names is used instead.
        If Not l.Any() Then
            Dim vazia As New DataTable
            vazia.Columns.Add("NumProcesso")
            vazia.Columns.Add(IdentAluno.Columns.Nome)
            Me.AlunosEnvolvidos = vazia
            Return
        End If
        ' The process number is aliased to NumProcesso so its column name matches the empty-case
        ' table.
        Me.AlunosEnvolvidos = DALIDENT.DB.Select(String.Concat(IdentAluno.Columns.NumeroProcesso, " NumProcesso"), IdentAluno.Columns.Nome).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(l).ExecuteDataSet.Tables(0)
    End Sub
End Class
End Namespace
