' Defines fixed choice lists for the service as shared instances that pair an integer id with a
' text description, each inheriting IdDescricao. Each list exposes a GetAll that returns every
' instance ordered by description and a GetDefaultID giving the id to preselect.
' TipoMudancaSituacao creates its eight instances in a shared constructor. That constructor runs
' before any shared member is first read, so GetAll and GetDefaultID see populated values.
' Nacionalidade is a separate holder whose Add fills all three of its properties in one call.
Imports MilaLia.Core.Extensions.Collections

Partial Public Class SIOEService

#Region "inner classes"

    Partial Public Class MotivoEntradaEntidadeExercicioFuncoes
        Inherits IdDescricao

        ''' <summary>
        ''' Permite ir buscar uma coleção de todas as possibilidades do enumerado estaticamente definido.
        ''' </summary>
        ''' <returns>Coleção de objetos IdDescricao</returns>
        Public Shared Function GetAll() As List(Of IdDescricao)
            ' A new list is built on every call, so a caller can reorder or shrink the result
            ' without affecting later calls, while the items remain the same shared instances.
            Dim l As New List(Of IdDescricao)()
            l.Add(CT_InicioCedenciaOcasional)
            l.Add(CT_InicioComissaoServico)
            l.Add(CT_InicioContratoTrabalho)
            l.Add(CT_RegressoCessacaoComissaoServico)
            l.Add(LTFP_InicioCedenciaInteressePublico)
            l.Add(LTFP_InicioComissaoServico)
            l.Add(LTFP_InicioCTFPouNomeacao_RecrutamentoExterno)
            l.Add(LTFP_InicioCTFPouNomeacao_RecrutamentoInterno)
            l.Add(LTFP_InicioMobilidade)
            l.Add(LTFP_RegressoLicencaSemRemuneracao)
            l.Add(LTFP_RegressoCessacaoCedenciaInteressePublico)
            l.Add(LTFP_RegressoCessacaoComissaoServico)
            l.Add(LTFP_RegressoCessacaoMobilidade)
            l.Add(LTFP_RegressoConclusaoSemSucessoPeriodoExperimental)
            l.Add(ForaAmbito)
            l.Add(ProcessoReorganizacaoServico)
            l.Add(TransferenciaCompetenciasAutarquiasLocais)
            l.Add(Outro)

            ' Sorting by Descricao puts the result in alphabetical order of the text rather than
            ' in the order added, which suits display in a selection list.
            Return l.OrderBy(Function(x) x.Descricao).ToList(Of IdDescricao)()
        End Function

        Public Shared Function GetDefaultID() As Integer
            ' The default is read from the shared instance's Id, so it follows whatever id that
            ' instance was given.
            Return MotivoEntradaEntidadeExercicioFuncoes.CT_InicioContratoTrabalho.Id
        End Function
    End Class

    Public Class TipoMudancaSituacao
        Inherits IdDescricao

        ''' <summary>
        ''' Each property receives its instance in the shared constructor, with ids 1 through 8 in
        ''' declaration order.
        ''' </summary>
        Public Shared Property AlteracaoPosicionamentoRemuneratorioOpcaoGestionaria As TipoMudancaSituacao
        Public Shared Property AlteracaoObrigatoriaPosicionamentoRemuneratorio As TipoMudancaSituacao
        Public Shared Property ComissaoServico As TipoMudancaSituacao
        Public Shared Property ConsolidacaoMobilidade As TipoMudancaSituacao
        Public Shared Property MobilidadeIntercarreiras As TipoMudancaSituacao
        Public Shared Property ProcedimentoConsursal As TipoMudancaSituacao
        Public Shared Property Promocao As TipoMudancaSituacao
        Public Shared Property Outra As TipoMudancaSituacao

        ''' <summary>
        ''' Permite ir buscar uma coleção de todas as possibilidades do enumerado estaticamente definido.
        ''' </summary>
        ''' <returns>Coleção de objetos IdDescricao</returns>
        Public Shared Function GetAll() As List(Of IdDescricao)
            Dim l As New List(Of IdDescricao)()
            l.Add(AlteracaoPosicionamentoRemuneratorioOpcaoGestionaria)
            l.Add(AlteracaoObrigatoriaPosicionamentoRemuneratorio)
            l.Add(ComissaoServico)
            l.Add(ConsolidacaoMobilidade)
            l.Add(MobilidadeIntercarreiras)
            l.Add(ProcedimentoConsursal)
            l.Add(Promocao)
            l.Add(Outra)


            ' For example, "Outra" (id 8) comes sixth, after "Mobilidade intercarreiras" and
            ' before "Procedimento concursal", because ordering is by text and not by id.
            Return l.OrderBy(Function(x) x.Descricao).ToList(Of IdDescricao)()
        End Function

        Public Shared Function GetDefaultID() As Integer
            ' Returns 6, the id given to ProcedimentoConsursal in the shared constructor.
            Return TipoMudancaSituacao.ProcedimentoConsursal.Id
        End Function

        ''' <summary>
        ''' Runs once per application domain, before the first access to any shared member of this
        ''' class.
        ''' </summary>
        Shared Sub New()
            AlteracaoPosicionamentoRemuneratorioOpcaoGestionaria = New TipoMudancaSituacao(1, "Alteração do posicionamento remuneratório por opção gestionária")
            AlteracaoObrigatoriaPosicionamentoRemuneratorio = New TipoMudancaSituacao(2, "Alteração obrigatória do posicionamento remuneratório")
            ComissaoServico = New TipoMudancaSituacao(3, "Comissão de serviço")
            ConsolidacaoMobilidade = New TipoMudancaSituacao(4, "Consolidação da mobilidade")
            MobilidadeIntercarreiras = New TipoMudancaSituacao(5, "Mobilidade intercarreiras")
            ProcedimentoConsursal = New TipoMudancaSituacao(6, "Procedimento concursal")
            Promocao = New TipoMudancaSituacao(7, "Promoção")
            Outra = New TipoMudancaSituacao(8, "Outra")

        End Sub

        ''' <summary>
        ''' Instances built with this constructor elsewhere are not part of GetAll, which returns
        ''' only the eight shared ones.
        ''' </summary>
        Public Sub New(id As Integer, descricao As String)
            MyBase.New(id, descricao)
        End Sub

    End Class

    Public Class Nacionalidade
        Public Property Id As Integer
        Public Property Sigla As String
        Public Property Nacionalidade As String

        ''' <summary>
        ''' Add replaces the three property values on this instance rather than appending to a
        ''' collection, so a second call keeps only the latest values.
        ''' </summary>
        Public Sub Add(id As Integer, sigla As String, nacionalidade As String)
            Me.Id = id
            Me.Sigla = sigla
            Me.Nacionalidade = nacionalidade
        End Sub
    End Class


#End Region
End Class
