Imports TalroZo.DALDTOsSASE

Namespace SASE
    ' The charges', needs lists' and ledger entries' side of the link to the accounting program. Like the rest
    ' of this class it refuses (the program's database is not in the source); the social services call it
    ' only when the school uses that program (TemContabilidade).
    Partial Public Class ComunicacaoContabilidadeService

        ''' <summary>
        ''' Throws the NotSupportedException made by Recusa before NomeTabela is read, so the caller
        ''' gets an exception instead of True or False.
        ''' </summary>
        Public Function VerificaExisteTabelaNaContabilidade(ByVal NomeTabela As String) As Boolean
            Throw Recusa()
        End Function

        ''' <summary>
        ''' The column dictionary and the key name are never read. The call ends in the same
        ''' NotSupportedException, so no table is created.
        ''' </summary>
        Public Sub CriaTabelaNaContabilidade(ByVal NomeTabela As String, ByVal Colunas As Dictionary(Of String, String), ByVal ChavePrimaria As String)
            Throw Recusa()
        End Sub

        ''' <summary>
        ''' None of the GetUltimo methods from here down returns a number. Each one throws Recusa's
        ''' exception, whatever year, school or flag it receives.
        ''' </summary>
        Public Function GetUltimoNumLancamentoPOCContabilidade(ByVal AnoEconomico As Integer, ByVal IDEscola As Integer) As Integer
            Throw Recusa()
        End Function

        Public Function GetUltimoNumero_Compromisso(ByVal AnoEconomico As Integer, ByVal ExtraOrcamental As Boolean) As Integer
            Throw Recusa()
        End Function

        Public Function GetUltimoNumeroRDF(ByVal AnoEconomico As Integer) As Integer
            Throw Recusa()
        End Function

        Public Function GetUltimoNumRequisicao(ByVal AnoEconomico As Integer) As Integer
            Throw Recusa()
        End Function

        Public Function GetUltimoNumeroRelacaoNecessidade(ByVal AnoEconomico As Integer) As Integer
            Throw Recusa()
        End Function

        Public Function GetUltimoNumeroCabimentoRelNec(ByVal AnoEconomico As Integer) As Integer
            Throw Recusa()
        End Function

        ''' <summary>
        ''' Neither the DTO nor the user name is read, and nothing is written. The caller gets a
        ''' NotSupportedException whose message says the entries are not passed to the accounting
        ''' program.
        ''' </summary>
        Public Sub GravaEncargoContabilidade(ByVal Encargo As DTOEncargo, ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal UtilizadorLOG As String)
            Throw Recusa()
        End Sub

        ''' <summary>
        ''' Refuses in the same way as GravaEncargoContabilidade, so no needs list reaches the
        ''' accounting program.
        ''' </summary>
        Public Sub GravaRelacaoNecessidades(ByVal RelacaoNecessidades As DTORelacaoNecessidades, ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal UtilizadorLOG As String)
            Throw Recusa()
        End Sub

        ''' <summary>
        ''' Both copy methods throw before any argument is used, so no entries move from the old key
        ''' to the new one.
        ''' </summary>
        Public Sub CopiaLancamentosEncargosParaContabilidade(ByVal AnoEconomico As Integer, ByVal IDEncargoAnterior As Integer, ByVal NumeroLancamento As Integer, ByVal IDEncargoNovo As Integer, ByVal UtilizadorLOG As String)
            Throw Recusa()
        End Sub

        Public Sub CopiaLancamentosRelNecParaContabilidade(ByVal AnoEconomico As Integer, ByVal IDRelacaoAnterior As Integer, ByVal NumeroLancamento As Integer, ByVal IDRelacaoNova As Integer, ByVal UtilizadorLOG As String)
            Throw Recusa()
        End Sub

        ''' <summary>
        ''' Throws, so no copy record is kept for either year.
        ''' </summary>
        Public Sub GravaRegistoCopiaContabilidade(ByVal TipoRegisto As String, ByVal AnoAnterior As Integer, ByVal IDRegistoAnterior As Integer, ByVal NovoAno As Integer, ByVal IDRegistoNovo As Integer, ByVal UtilizadorLOG As String)
            Throw Recusa()
        End Sub

        ''' <summary>
        ''' A call without AnoEconomico uses 0. Either way the result is the exception, never a
        ''' dictionary, not even an empty one.
        ''' </summary>
        Public Function GetDcCabimentosSASE(Optional ByVal AnoEconomico As Integer = 0) As Dictionary(Of Integer, DTODadosCabimento)
            Throw Recusa()
        End Function

        ''' <summary>
        ''' Throws instead of answering, so a caller that treats the exception as "number not found"
        ''' would be reading too much into it.
        ''' </summary>
        Public Function CheckNumeroCompromissoJaExisteContabilidade(ByVal IDEscola As Integer, ByVal PKEncargo As Integer, ByVal AnoEconomico As Integer, ByVal NumeroCompromisso As Integer) As Boolean
            Throw Recusa()
        End Function

        ''' <summary>
        ''' Throws before DataPOC or Origens is used, so the Boolean result is never produced.
        ''' </summary>
        Public Function CancelLancamentoPOC_EncargosContabilidade(ByVal IDEncargo As Integer, ByVal Origens As List(Of String), ByVal UtilizadorLOG As String, ByVal DataPOC As Date) As Boolean
            Throw Recusa()
        End Function

        ''' <summary>
        ''' No list comes back, not even an empty one, so a caller cannot tell from this method
        ''' whether the record has entries.
        ''' </summary>
        Public Function GetLancamentoContaPOCEncargos_SASE(ByVal IDEncargo As Integer, ByVal AnoEconomico As Integer) As List(Of DTOLancamentoContaPOC)
            Throw Recusa()
        End Function

        ''' <summary>
        ''' The three Create methods throw before any DTOLancamentoContaPOC is built, so no list
        ''' reaches the caller.
        ''' </summary>
        Public Function CreateLancamentoPOCEncargos(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal IDEncargo As Integer, ByVal DescricaoLancamento As String, ByVal DataLancamento As Date, ByVal FF As String, ByVal ClEconomica As String, ByVal Atividade As String, ByVal Valor As Double, ByVal IDSetor As Integer, ByVal CodigoFornecedor As String, ByVal FkClEconomica As Integer) As List(Of DTOLancamentoContaPOC)
            Throw Recusa()
        End Function

        Public Function CreateLancamentoPOC_AutorizacaoPagamentoContab(ByVal AnoEconomico As Integer, ByVal IDEscola As Integer, ByVal IDEncargo As Integer, ByVal IDSetor As Integer, ByVal DataAutorizacao As Date, ByVal NumeroRDF As Integer, ByVal IDFornecedor As Integer, ByVal NomeFornecedor As String, ByVal ClEconomica As String, ByVal FF As String, ByVal Atividade As String, ByVal CodigoFornecedor As String, ByVal Valor As Double, ByVal FkClEconomica As Integer) As List(Of DTOLancamentoContaPOC)
            Throw Recusa()
        End Function

        Public Function CreateLancamentoPOC_Encargos_ExtraOrcamentalContab(ByVal AnoEconomico As Integer, ByVal IDEscola As Integer, ByVal IDEncargo As Integer, ByVal DataLancamento As Date, ByVal IDFornecedor As Integer, ByVal Valor As Double, ByVal DescricaoLancamento As String) As List(Of DTOLancamentoContaPOC)
            Throw Recusa()
        End Function

        ''' <summary>
        ''' Both overloads throw, so whichever overload the arguments select, the outcome is the
        ''' same exception.
        ''' </summary>
        Public Sub GravaLancamentoContasPOC(ByVal IDLancamento As Integer, ByVal IDEncargo As Integer, ByVal Lancamentos As List(Of DTOLancamentoContaPOC), ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal DescricaoLancamento As String, ByVal UtilizadorLOG As String)
            Throw Recusa()
        End Sub

        Public Sub GravaLancamentoContasPOC(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal Lancamentos As List(Of DTOLancamentoContaPOC), ByVal AutorizacaoPagamento As Boolean, ByVal UtilizadorLOG As String)
            Throw Recusa()
        End Sub

        ''' <summary>
        ''' Throws before the entries list is read, so nothing is stored for the sector given by
        ''' IDSetor.
        ''' </summary>
        Public Sub ProcessaGuardaContasAnaliticaEncargo(ByVal IDEscola As Integer, ByVal AnoEconomico As Integer, ByVal IDEncargo As Integer, ByVal IDSetor As Integer, ByVal Lancamentos As List(Of DTOLancamentoContaPOC), ByVal DataLancamento As Date, ByVal UtilizadorLOG As String)
            Throw Recusa()
        End Sub

    End Class
End Namespace
