' Gathers one MISI export into a single object. Header values cover the export date, school code,
' Ano_Lectivo, year, month, NIF_Escola and responsible-person contacts. Six lists hold the log,
' Pessoal_Docente and Pessoal_NaoDocente entries, fund requests, Aplicacao_Verbas lines and
' _OutrosMontantesRequisitados. The eighteen-argument constructor fills everything at once; the
' object does no checks and builds none of the lists itself.
Namespace DALDTOs

    Public Class DTOExpPessoalMISI

#Region "Propriedades"

        Public Property PK_Exportacao() As Integer

        Public Property Data_Exportacao() As String

        Public Property Codigo_EscolaAgrup() As String

        Public Property Ano_Lectivo() As String

        Public Property Ano_Exportacao() As Integer

        ''' <summary>
        ''' Ano_Exportacao and Mes_Exportacao are plain integers with no range check, so a month of
        ''' 0 or 13 is stored unchanged.
        ''' </summary>
        Public Property Mes_Exportacao() As Integer

        Public Property NIF_Escola() As String

        Public Property Nome_Responsavel() As String

        Public Property Email_Responsavel() As String

        Public Property Telefone_Responsavel() As String

        Public Property Fax_Responsavel() As String

        Public Property Observacoes_Exportacao() As String

        ''' <summary>
        ''' Lists are kept as the references passed in, not copied. Adding to or clearing the
        ''' caller's list changes what this object exposes, and a Nothing argument leaves the
        ''' property Nothing.
        ''' </summary>
        Public Property Exportacao_LOG() As List(Of DTOExpPessoalMISILOG)

        ''' <summary>
        ''' Pessoal_Docente and Pessoal_NaoDocente share the element type
        ''' DTOExpPessoalMISIFuncionario, so only the property holding a list tells the two groups
        ''' apart.
        ''' </summary>
        Public Property Pessoal_Docente() As List(Of DTOExpPessoalMISIFuncionario)

        Public Property Pessoal_NaoDocente() As List(Of DTOExpPessoalMISIFuncionario)

        Public Property Requisicao_Fundos() As List(Of DTOExpPessoalMISIReqFundosGeral)

        Public Property Aplicacao_Verbas() As List(Of DTOExpPessoalMISIBalancete)

        Public Property _OutrosMontantesRequisitados() As List(Of DTOExpPessoalMISIOutrosMontantes)

#End Region

#Region "Construtores"

        ''' <summary>
        ''' Parameter order differs from property order: CodigoEscolaAgrup comes before
        ''' DataExportacao. Both are strings, so swapping them at a call site compiles but stores
        ''' the code as the date and the date as the code.
        ''' </summary>
        Public Sub New(ByVal PKExportacao As Integer, ByVal CodigoEscolaAgrup As String, ByVal DataExportacao As String, ByVal AnoLectivo As String, _
                       ByVal AnoExportacao As Integer, ByVal MesExportacao As Integer, ByVal NIFEscola As String, ByVal NomeResponsavel As String, ByVal _
                       EmailResponsavel As String, ByVal TelefoneResponsavel As String, ByVal FaxResponsavel As String, ByVal ObservacoesExportacao As String, _
                       ByVal ExportacaoLOG As List(Of DTOExpPessoalMISILOG), ByVal PessoalDocente As List(Of DTOExpPessoalMISIFuncionario), ByVal PessoalNaoDocente As List(Of DTOExpPessoalMISIFuncionario), _
                       ByVal RequisicaoFundos As List(Of DTOExpPessoalMISIReqFundosGeral), ByVal AplicacaoVerbas As List(Of DTOExpPessoalMISIBalancete), ByVal OutrosMontantesRequisitados As List(Of DTOExpPessoalMISIOutrosMontantes))

            PK_Exportacao = PKExportacao
            Data_Exportacao = DataExportacao
            Codigo_EscolaAgrup = CodigoEscolaAgrup
            Ano_Lectivo = AnoLectivo
            Ano_Exportacao = AnoExportacao
            Mes_Exportacao = MesExportacao
            NIF_Escola = NIFEscola
            Nome_Responsavel = NomeResponsavel
            Email_Responsavel = EmailResponsavel
            Telefone_Responsavel = TelefoneResponsavel
            Fax_Responsavel = FaxResponsavel
            Observacoes_Exportacao = ObservacoesExportacao
            Exportacao_LOG = ExportacaoLOG
            Pessoal_Docente = PessoalDocente
            Pessoal_NaoDocente = PessoalNaoDocente
            Requisicao_Fundos = RequisicaoFundos
            Aplicacao_Verbas = AplicacaoVerbas
            _OutrosMontantesRequisitados = OutrosMontantesRequisitados

        End Sub

#End Region

    End Class

End Namespace
