' Maps a worker's position data (cargo id, group code, teacher flag and an optional ME code) to
' fixed Portuguese classification labels, and holds fixed id/description lists of reasons.
' CargoHelper takes all its inputs in the constructor, and GetCargo and GetProfissaoCPP then only
' read them. Both methods share the private IT-specialist test and the IsTecnicoEspecializado
' check, so changing either one shifts both outputs. IdDescricao supplies the id/text pair and a
' lookup by id; the two reason classes expose each entry as a shared instance of that pair.
Partial Public Class SIOEService

    Public Class CargoHelper

        ''' <summary>
        ''' Ids 1, 2 and 3 each have their own If in GetCargo. An id added to this shared list
        ''' without a matching If leaves CargoCarreira and CategoriaProfissional as the empty
        ''' string.
        ''' </summary>
        Shared Property IdsCargosDiretorSubdiretorAdjuntoDiretor As New List(Of Integer) From {1, 2, 3}

        Property IdCargo() As Integer
        Property CodigoGrupo() As String
        Property IsDocente() As Boolean
        ''' <summary>
        ''' Nothing means no ME code; every test below reads it as 0 or checks HasValue first, so
        ''' Nothing never matches 1, 4 or 200.
        ''' </summary>
        Property CodigoME() As Integer?

        ''' <summary>
        ''' Result of GetCargo: a three-level label set of type, career and professional category.
        ''' </summary>
        Public Class Cargo

            Property TipoCargoCarreira() As String
            Property CargoCarreira() As String
            Property CategoriaProfissional() As String

        End Class

        Sub New(ByVal idCargo As Integer, ByVal codigoGrupo As String, ByVal isDocente As Boolean, Optional codigoME As Integer? = Nothing)
            Me.IdCargo = idCargo
            Me.CodigoGrupo = codigoGrupo
            Me.IsDocente = isDocente
            Me.CodigoME = codigoME

        End Sub

        ''' <summary>
        ''' Branches are tried in a fixed order: director ids, then the IsTecnicoEspecializado
        ''' check, then the IT-specialist test, then the teacher flag. The first match wins. For
        ''' example, IdCargo 2 with IsDocente True yields "Subdiretor", because the director test
        ''' runs before the teacher fallback.
        ''' </summary>
        Public Function GetCargo() As Cargo

            Dim isDiretorSubdiretorDiretorAdjunto As Boolean = IdsCargosDiretorSubdiretorAdjuntoDiretor.Contains(Me.IdCargo)
            Dim cargoHelper = New Cargo

            If (isDiretorSubdiretorDiretorAdjunto) Then
                cargoHelper.TipoCargoCarreira = "Cargos"
                ' Stays empty only for a listed id that has no If below.
                Dim cargoCarreiraCategoriaProfissional = ""
                If (Me.IdCargo = 1) Then
                    cargoCarreiraCategoriaProfissional = "Diretor"
                End If
                If (Me.IdCargo = 2) Then
                    cargoCarreiraCategoriaProfissional = "Subdiretor"
                End If
                If (Me.IdCargo = 3) Then
                    cargoCarreiraCategoriaProfissional = "Diretor-Adjunto"
                End If
                ' Director-type positions use the same text for career and category.
                cargoHelper.CargoCarreira = cargoCarreiraCategoriaProfissional
                cargoHelper.CategoriaProfissional = cargoCarreiraCategoriaProfissional

            ElseIf (IsTecnicoEspecializado(Me.IsDocente, Me.CodigoGrupo, Me.CodigoME.GetValueOrDefault(0))) Then
                cargoHelper.TipoCargoCarreira = "Categorias profissionais - Código do Trabalho"
                cargoHelper.CargoCarreira = "Técnico Especializado - CT"
                cargoHelper.CategoriaProfissional = "Técnico especializado I - CT"

            ElseIf (Me.IsTecnicoSistemasTecnologiasInformacao()) Then
                cargoHelper.TipoCargoCarreira = "Carreiras especiais (revistas)"
                cargoHelper.CargoCarreira = "Especialista de sistemas e tecnologias de informação"
                cargoHelper.CategoriaProfissional = "Especialista de sistemas e tecnologias de informação"

            Else
                If (Me.IsDocente) Then
                    cargoHelper.TipoCargoCarreira = "Carreiras não revistas"
                    cargoHelper.CargoCarreira = "Educadores de Infância e Professores dos Ensinos Básico e Secundário"
                    cargoHelper.CategoriaProfissional = "Professor"
                Else
                    cargoHelper.TipoCargoCarreira = "Carreiras gerais"
                    cargoHelper.CargoCarreira = "Técnico superior"
                    cargoHelper.CategoriaProfissional = "Técnico superior"
                End If
            End If

            Return cargoHelper

        End Function

        ''' <summary>
        ''' Returns the profession label; the first matching rule wins. CodigoME 4 beats every other
        ''' rule, even for a teacher. Then come the IT test, then CodigoME 1 or the
        ''' IsTecnicoEspecializado check, and only then the numeric group code. For example, a
        ''' teacher with CodigoGrupo "300" and no ME code gets past the first three rules (when the
        ''' IsTecnicoEspecializado check is false). Since 300 lies in 200–620, the result is
        ''' "Professor dos ensinos básico (2º e 3º ciclos) e secundário".
        ''' </summary>
        Public Function GetProfissaoCPP() As String

            Dim grupo As Integer
            If (Me.CodigoME.HasValue AndAlso Me.CodigoME.Value = 4) Then
                Return "Auxiliar de apoio administrativo (contínuo)"
            End If
            If (Me.IsTecnicoSistemasTecnologiasInformacao()) Then
                Return "Formador em tecnologias de informação"
            End If
            If (Me.CodigoME.HasValue AndAlso Me.CodigoME.Value = 1) OrElse IsTecnicoEspecializado(Me.IsDocente, Me.CodigoGrupo, Me.CodigoME.GetValueOrDefault(0)) Then
                Return "Outros especialistas do ensino, n.e."
            End If
            ' A Nothing, blank or non-numeric group code fails Integer.TryParse and yields the
            ' empty string.
            If (Not Integer.TryParse(Me.CodigoGrupo, grupo)) Then
                Return ""

            ElseIf (grupo = 100) Then
                Return "Educador de infância"

            ElseIf ((grupo >= 101 AndAlso grupo <= 199) OrElse grupo = 998) Then
                Return "Professor do ensino básico (1º ciclo)"

            ElseIf ((grupo >= 200 AndAlso grupo <= 620) OrElse grupo = 999) Then
                Return "Professor dos ensinos básico (2º e 3º ciclos) e secundário"

            ElseIf ((grupo >= 910 AndAlso grupo <= 930)) Then
                Return "Professor do ensino especial"

            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' True only for a non-teacher whose ME code is 200; a missing code counts as 0, so it
        ''' gives False.
        ''' </summary>
        Private Function IsTecnicoSistemasTecnologiasInformacao() As Boolean

            Return Not Me.IsDocente AndAlso Me.CodigoME.GetValueOrDefault(0) = 200

        End Function

    End Class

    ''' <summary>
    ''' Base id/text pair; the reason classes below inherit it so their entries can be passed to
    ''' GetDescricaoById as a List(Of IdDescricao).
    ''' </summary>
    Public Class IdDescricao

        Property Id() As Integer
        Property Descricao() As String

        Sub New(ByVal id As Integer, ByVal descricao As String)

            Me.Id = id
            Me.Descricao = descricao

        End Sub

        ''' <summary>
        ''' Returns the empty string for a Nothing or empty list, or when no entry has the id. With
        ''' duplicate ids, the first one in list order wins.
        ''' </summary>
        Public Shared Function GetDescricaoById(ByVal lista As List(Of IdDescricao), ByVal id As Integer) As String

            If (lista Is Nothing OrElse Not lista.Any()) Then
                Return ""
            End If
            Dim item As IdDescricao = lista.FirstOrDefault(Function(x) x.Id = id)
            If (item Is Nothing) Then
                Return ""
            End If
            Return item.Descricao

        End Function

    End Class

    ''' <summary>
    ''' Fixed reasons with ids 1–5. The shared properties are settable, and GetAll and GetDefaultID
    ''' read their current values.
    ''' </summary>
    Public Class MotivoAlteracaoEntidadeOrigem
        Inherits IdDescricao

        Public Shared Property ConsolidacaoMobilidade As MotivoAlteracaoEntidadeOrigem = New MotivoAlteracaoEntidadeOrigem(1, "Consolidação de mobilidade")
        Public Shared Property ConsolidacaoCedenciaInteressePublico As MotivoAlteracaoEntidadeOrigem = New MotivoAlteracaoEntidadeOrigem(2, "Consolidação de cedência de interesse público")
        Public Shared Property ConclusaoComSucessoPeriodoExperimental As MotivoAlteracaoEntidadeOrigem = New MotivoAlteracaoEntidadeOrigem(3, "Conclusão com sucesso do período experimental")
        Public Shared Property IntegracaoTrabalhadorPorReorganizacaoServicos As MotivoAlteracaoEntidadeOrigem = New MotivoAlteracaoEntidadeOrigem(4, "Integração de trabalhador por reorganização de serviços")
        Public Shared Property OutrasSituacoes As MotivoAlteracaoEntidadeOrigem = New MotivoAlteracaoEntidadeOrigem(5, "Outras situações")

        Public Sub New(ByVal id As Integer, descricao As String)
            MyBase.New(id, descricao)
        End Sub

        ''' <summary>
        ''' Builds a new list on each call and sorts it by description, not by id. With the entries
        ''' as declared, the order is ids 3, 2, 1, 4, 5, because "Conclusão" sorts before
        ''' "Consolidação" ("c" before "s") and "cedência" before "mobilidade".
        ''' </summary>
        Public Shared Function GetAll() As List(Of IdDescricao)

            Dim l = New List(Of IdDescricao)
            l.Add(ConsolidacaoMobilidade)
            l.Add(ConsolidacaoCedenciaInteressePublico)
            l.Add(ConclusaoComSucessoPeriodoExperimental)
            l.Add(IntegracaoTrabalhadorPorReorganizacaoServicos)
            l.Add(OutrasSituacoes)
            Return l.OrderBy(Function(x) x.Descricao).ToList()

        End Function

        ''' <summary>
        ''' Returns OutrasSituacoes' id, which is 5 as declared.
        ''' </summary>
        Public Shared Function GetDefaultID() As Integer

            Return OutrasSituacoes.Id

        End Function

    End Class

    Partial Public Class MotivoEntradaEntidadeExercicioFuncoes
        Inherits IdDescricao

        ''' <summary>
        ''' Fixed entry reasons with ids 1–18. The description prefix ("CT -" or "LTFP -") groups
        ''' them; ids 15–18 carry no prefix.
        ''' </summary>
        Public Shared Property CT_InicioCedenciaOcasional As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(1, "CT - Início de cedência ocasional")
        Public Shared Property CT_InicioComissaoServico As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(2, "CT - Início de comissão de serviço")
        Public Shared Property CT_InicioContratoTrabalho As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(3, "CT - Início de contrato de trabalho")
        Public Shared Property CT_RegressoCessacaoComissaoServico As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(4, "CT - Regresso por cessação da comissão de serviço")
        Public Shared Property LTFP_InicioCedenciaInteressePublico As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(5, "LTFP - Início de cedência de interesse público")
        Public Shared Property LTFP_InicioComissaoServico As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(6, "LTFP - Início de comissão de serviço")
        Public Shared Property LTFP_InicioCTFPouNomeacao_RecrutamentoExterno As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(7, "LTFP - Início de CTFP ou nomeação (recrutamento externo)")
        Public Shared Property LTFP_InicioCTFPouNomeacao_RecrutamentoInterno As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(8, "LTFP - Início de CTFP ou nomeação (recrutamento interno)")
        Public Shared Property LTFP_InicioMobilidade As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(9, "LTFP - Início de mobilidade")
        Public Shared Property LTFP_RegressoLicencaSemRemuneracao As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(10, "LTFP - Regresso de licença sem remuneração")
        Public Shared Property LTFP_RegressoCessacaoCedenciaInteressePublico As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(11, "LTFP - Regresso por cessação de cedência de interesse público")
        Public Shared Property LTFP_RegressoCessacaoComissaoServico As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(12, "LTFP - Regresso por cessação de comissão de serviço")
        Public Shared Property LTFP_RegressoCessacaoMobilidade As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(13, "LTFP - Regresso por cessação de mobilidade")
        Public Shared Property LTFP_RegressoConclusaoSemSucessoPeriodoExperimental As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(14, "LTFP - Regresso por conclusão sem sucesso de período experimental")
        Public Shared Property ForaAmbito As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(15, "Fora de âmbito")
        Public Shared Property ProcessoReorganizacaoServico As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(16, "Processo de reorganização do serviço")
        Public Shared Property TransferenciaCompetenciasAutarquiasLocais As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(17, "Transferência de competências para as autarquias locais")
        Public Shared Property Outro As MotivoEntradaEntidadeExercicioFuncoes = New MotivoEntradaEntidadeExercicioFuncoes(18, "Outro")

        Public Sub New(ByVal id As Integer, descricao As String)
            MyBase.New(id, descricao)
        End Sub

    End Class

End Class
