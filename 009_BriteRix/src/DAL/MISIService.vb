Imports MilaLia.Core.Extensions.Data

Namespace DAL
    ''' <summary>
    ''' What the MISI (ministry) exports of vocational enrolments ask: the situation of an
    ''' enrolment as MISI codes it, whether the student was excluded by absences in every subject,
    ''' and the MISI professions of the parents' professions of the old student records.
    ''' </summary>
    Public Class MISIService

        ''' <summary>
        ''' True when every enrolment line left after dropping situations 5 and 6 has situation 4
        ''' (excluded by absences); also True when none is left.
        ''' </summary>
        Public Function VerificaAlunoExcluidoFaltasTodasDisciplinas(ByVal IDMatricula As Integer) As Boolean
            Dim ds As DataSet = DB.Select(New SubSonic.Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao", AggregateFunction.GroupBy),
                                          New SubSonic.Aggregate(Matricula.Pk_MatriculaColumn, AggregateFunction.GroupBy)) _
                .From(LinhaMatricula.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula) _
                .And(LinhaMatricula.Columns.Fk_SituacaoMatricula).NotIn(5, 6).ExecuteDataSet()
            For Each r As DataRow In ds.Tables(0).Rows
                If CInt(r("IDSituacao")) <> 4 Then Return False
            Next
            Return True
        End Function

        ''' <summary>
        ''' "code#date#school#typology": the MISI situation of a vocational enrolment on
        ''' DataMaxima (dd-MM-yyyy), from the highest situation of its lines. A situation dated
        ''' after DataMaxima still counts as attending (1, dated at enrolment). 7 (finished)
        ''' gives 15, 2 (moved class) 7, 3 (transferred) 8 with the new school and its MISI
        ''' typology, 1 and 6 give 1, 4 (excluded) 9 from 18 years old or else 11, and
        ''' abandonment 6. With no line: "0###".
        ''' </summary>
        Public Function DaValoresSituacaoMatriculaAluno(ByVal IDMatricula As Integer, ByVal DataMaxima As String) As String
            Dim RowSituacoes As String = "0###"
            Dim dtT As DataTable = DB.Select(
                New Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy),
                New Aggregate(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao", AggregateFunction.Max),
                New Aggregate(LinhaMatricula.DataSituacaoColumn, "DataSituacao", AggregateFunction.Max),
                New Aggregate(Matricula.DataMatriculaColumn, "DataCriacao", AggregateFunction.Max),
                New Aggregate(Matricula.Pk_MatriculaColumn, AggregateFunction.Max)) _
                .From(LinhaMatricula.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn) _
                .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet.Tables(0)

            Dim dataMax As Date = UtilService.CDateMinha(DataMaxima)
            Dim IDSituacaoAbandono As Integer = (New MatriculaService).DaIDSituacaoMatricula(2, "AB")

            For Each r As DataRow In dtT.Rows
                Dim Data As String = ""
                If r("DataSituacao") IsNot DBNull.Value Then Data = CDate(r("DataSituacao")).ToShortDateString()
                Dim DataCriacao As String = If(r("DataCriacao") Is DBNull.Value, "", CDate(r("DataCriacao")).ToShortDateString())
                Dim IDSituacao As Integer
                Dim Escola As String = "", Tipologia As String = ""
                Select Case CInt(r("IDSituacao"))
                    Case 7 : IDSituacao = 15
                    Case 2 : IDSituacao = 7
                    Case 3
                        IDSituacao = 8
                        Dim transf As New MatriculaTransferida(MatriculaTransferida.Columns.Fk_Matricula, IDMatricula)
                        Escola = transf.NomeEscola
                        Tipologia = CStr(MilaLia.Core.SQL.S(Of Integer)(DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
                            "SELECT CodigoMISI FROM " & Tables.TipologiaEscolaMISI & " WHERE PK_TipologiaEscolaMISI = @Tipologia", MilaLia.Core.SQL.Parameter("@Tipologia", transf.Fk_TipologiaEscolaMISI)))
                    Case 1, 6
                        RowSituacoes = "1#" & DataCriacao & "##"
                        Continue For
                    Case 4
                        IDSituacao = 11
                        If Data <> "" Then
                            Dim aluno As New DALIDENT.IdentAluno(r.Try(Of Integer)("FK_Aluno", 0))
                            If aluno.NascimentoHasValue AndAlso UtilService.CalculaIdade(aluno.Nascimento, UtilService.CDateMinha(Data)) >= 18 Then IDSituacao = 9
                        End If
                    Case IDSituacaoAbandono : IDSituacao = 6
                    Case Else : Continue For
                End Select
                If Data <> "" AndAlso UtilService.CDateMinha(Data) > dataMax Then
                    IDSituacao = 1
                    Data = DataCriacao
                    Escola = ""
                    Tipologia = ""
                End If
                RowSituacoes = CStr(IDSituacao) & "#" & Data & "#" & Escola & "#" & Tipologia
            Next
            Return RowSituacoes
        End Function

        ''' <summary>
        ''' The MISI profession (D_ProfissaoMISI) of each profession code of the old student
        ''' records (IDWingaN, or else IDWingaT); 0 for a code it does not know.
        ''' </summary>
        Public Function DaProfissoesDisponiveis(ByVal Codigos As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Dim profissoes As New Dictionary(Of Integer, Integer)
            For Each c In Codigos.Distinct()
                profissoes(c) = 0
            Next
            If profissoes.Count = 0 Then Return profissoes
            Dim parametros As New List(Of SqlClient.SqlParameter)
            Dim lista As String = UtilService.ParametrosIN("Codigo", profissoes.Keys, parametros)
            Dim dt As DataTable = MilaLia.Core.SQL.Q(DataService.GetInstance("SubSonicProvider").DefaultConnectionString,
                "SELECT PK_ProfissaoMISI, IDWingaN, IDWingaT FROM " & Tables.ProfissaoMISI & " WHERE IDWingaN IN " & lista & " OR IDWingaT IN " & lista & " ORDER BY PK_ProfissaoMISI", parametros.ToArray())
            For Each r As DataRow In dt.Rows
                For Each coluna In {"IDWingaN", "IDWingaT"}
                    Dim c As Integer = r.Try(Of Integer)(coluna, 0)
                    If profissoes.ContainsKey(c) AndAlso profissoes(c) = 0 Then profissoes(c) = r.Try(Of Integer)("PK_ProfissaoMISI", 0)
                Next
            Next
            Return profissoes
        End Function

    End Class
End Namespace
