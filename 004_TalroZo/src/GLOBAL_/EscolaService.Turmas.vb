Imports InovarDal

Namespace GLOBAL_
    Partial Public Class EscolaService

        ''' <summary>
        ''' Every school of a cluster (D_EscolasAgrupamento), by its id, with its name.
        ''' </summary>
        Public Function DaDicIdNomeEscolaAgrupamento() As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            For Each e In DALIDENT.DB.Select().From(DALIDENT.EscolasAgrupamento.Schema) _
                    .ExecuteAsCollection(Of DALIDENT.EscolasAgrupamentoCollection)()
                dic(e.Pk_EscolaAgrupamento) = e.NomeEscola
            Next
            Return dic
        End Function

        ''' <summary>
        ''' The schools that the professional application's classes name (Turma.Fk_EscolaAgrupamento), by id, with
        ''' their names: the same cluster table (D_EscolasAgrupamento).
        ''' </summary>
        Public Function EscolasPeloIdTurmaProfissional() As Dictionary(Of Integer, String)
            Return DaDicIdNomeEscolaAgrupamento()
        End Function

        ''' <summary>
        ''' The school of the cluster of each basic-education class of the school year, by class id; a class whose
        ''' school is not in D_EscolasAgrupamento is left out.
        ''' </summary>
        Public Function EscolasPeloIdTurma(anoLectivo As Integer) As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento)
            Dim escolas = DALIDENT.DB.Select().From(DALIDENT.EscolasAgrupamento.Schema) _
                    .ExecuteAsCollection(Of DALIDENT.EscolasAgrupamentoCollection)().ToDictionary(Function(e) e.Pk_EscolaAgrupamento)
            Dim dic As New Dictionary(Of Integer, DALIDENT.EscolasAgrupamento)
            For Each t In DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Turma.Schema) _
                    .Where(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                    .ExecuteAsCollection(Of DALENSINOBASICO.TurmaCollection)()
                If escolas.ContainsKey(t.Fk_Escola) Then dic(t.Pk_Turma) = escolas(t.Fk_Escola)
            Next
            Return dic
        End Function

        ''' <summary>
        ''' The name of the school of a basic-education class; "" when the class or its school is unknown.
        ''' </summary>
        Public Function DaNomeEscolaPelaTurma(pkTurma As Integer) As String
            Dim t As New DALENSINOBASICO.Turma(pkTurma)
            If t.IsNew Then Return ""
            Return GetNomeEscolaPeloPK(t.Fk_Escola)
        End Function

        ''' <summary>
        ''' The name of a school of a cluster (id of D_EscolasAgrupamento); "" when there is none.
        ''' </summary>
        Public Function GetNomeEscolaPeloPK(pkEscolaAgrupamento As Integer) As String
            Dim e As New DALIDENT.EscolasAgrupamento(pkEscolaAgrupamento)
            If e.IsNew Then Return ""
            Return e.NomeEscola
        End Function

        ''' <summary>
        ''' The head school (Fk_EscolaSede set) of the cluster of school pkEscola: its id of D_EscolasAgrupamento, 0
        ''' when the cluster marks none.
        ''' </summary>
        Public Function DaIDEscolaAgrupamentoSede(pkEscola As Integer) As Integer
            Dim sede = DaEscolaAgrupamentoSede(pkEscola)
            Return If(sede Is Nothing, 0, sede.Pk_EscolaAgrupamento)
        End Function

        ''' <summary>
        ''' The name of the head school of the cluster of school pkEscola; "" when the cluster marks none.
        ''' </summary>
        Public Function DaNomeEscolaAgrupamentoSede(pkEscola As Integer) As String
            Dim sede = DaEscolaAgrupamentoSede(pkEscola)
            Return If(sede Is Nothing, "", sede.NomeEscola)
        End Function

        Private Function DaEscolaAgrupamentoSede(pkEscola As Integer) As DALIDENT.EscolasAgrupamento
            Return DaListaEscolaAgrupamento(pkEscola, False).OrderBy(Function(e) e.Pk_EscolaAgrupamento) _
                .FirstOrDefault(Function(e) e.Fk_EscolaSedeHasValue AndAlso e.Fk_EscolaSede <> 0)
        End Function

    End Class
End Namespace
