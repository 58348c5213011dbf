Namespace DALDTOs
''' <summary>
''' A staff member's professional situation as the staff record edits it: category, appointment and
''' recruitment group, situation and school, bond and contract dates, pay position and transitional pay,
''' temporary replacement, career dates and the trainee teachers they supervise.
''' </summary>
Public Class DTODadosFuncSitProfissional

    ''' <summary>
    ''' Nothing here checks ranges or consistency. Every value is stored exactly as the constructor
    ''' receives it, and the public setters can change it afterwards.
    ''' </summary>
    Public Property FK_CategoriaProfissional As Integer
    Public Property FK_Provimento As Integer
    Public Property CodigoProvimento_ME As String
    Public Property FK_CodigoGrupo As Integer
    Public Property CodigoGrupo_Musica As String
    Public Property CodigoGrupo_Danca As String
    Public Property FK_Situacao As Integer
    ''' <summary>
    ''' This text is stored alongside FK_Situacao, and both come from the caller. The class derives
    ''' neither from the other, so they can disagree.
    ''' </summary>
    Public Property Situacao As String
    Public Property FK_EscolaLecciona As Integer
    Public Property EscolaExerce_Agrupamento As Boolean
    Public Property DataEntradaEscola As String
    Public Property Data_EntradaFuncaoPublica As String
    Public Property FK_Vinculo As Integer
    Public Property _VinculoEntidadeME As String
    Public Property Data_InicioContrato As String
    Public Property Data_TermoContrato As String
    ''' <summary>
    ''' The pay fields use different types: Escalao is a String, Indice a Double, and
    ''' Indice_RemunTransitorio an Integer. An index of 245 is kept as 245.0 in Indice but as 245 in
    ''' Indice_RemunTransitorio.
    ''' </summary>
    Public Property Escalao As String
    Public Property Indice As Double
    Public Property Intervalo_RemunTransitorio As Integer
    Public Property Indice_RemunTransitorio As Integer
    Public Property Remuneracao_Transitoria As Double
    Public Property Data_RemuneracaoTransitoria As String
    Public Property Acumulacao_Funcoes As String
    ''' <summary>
    ''' The four substitution fields are independent of this flag. The class does not clear them
    ''' when it is False.
    ''' </summary>
    Public Property Substituicao_Temporaria As Boolean
    Public Property NIF_Substituicao As String
    Public Property Nome_Substituicao As String
    Public Property Inicio_Substituicao As String
    Public Property Fim_Substituicao As String
    ''' <summary>
    ''' As with the other underscore-named properties, a plain property such as
    ''' AnosPermanenciaEscalao would collide with this property through its hidden backing field
    ''' _AnosPermanenciaEscalao.
    ''' </summary>
    Public Property _AnosPermanenciaEscalao As Integer
    Public Property _ProfessorTitular As Boolean
    Public Property _FKQZPNovo As Integer
    Public Property _DataIngressoCarreira As String
    Public Property _DataProximaProgressao As String
    Public Property _DocenteContrAposAposent As Boolean
    Public Property _DataReposicaoDefinitivo As String
    Public Property _EscalaoReposicaoDefinitivo As String
    Public Property _EstagioProfInstituicao As String
    ''' <summary>
    ''' List(Of T) is a class, so the property holds the caller's own list, not a copy. Later
    ''' changes to that list show here, and a Nothing argument stays Nothing, so readers must check
    ''' before iterating.
    ''' </summary>
    Public Property _ProfessorEstagiario As List(Of DTODadosFuncSitPEstagiario)
    Public Property _IdMotivoAlteracaoEntidadeOrigem As Integer
    Public Property _IdMotivoEntradaEntidadeExercicioFuncoes As Integer
    Public Property _IdTipoMudancaSituacao As Integer

    ''' <summary>A trainee teacher the staff member supervises (PessoalProfessorEstagiario): the supervisor's NIF and the semester.</summary>
    Public Class DTODadosFuncSitPEstagiario
        ''' <summary>
        ''' Code outside this class refers to the nested type as
        ''' DTODadosFuncSitProfissional.DTODadosFuncSitPEstagiario.
        ''' </summary>
        Public Property _PKPessoalProfEstagiario As Integer
        Public Property _Orientador As String
        Public Property _Semestre As Integer
    
        ''' <summary>
        ''' This is the nested type's only constructor, so every trainee entry needs its key,
        ''' supervisor and semester; no empty instance can be created.
        ''' </summary>
        Public Sub New(ByVal PKPessoalProfEstagiario As Integer, ByVal Orientador As String, ByVal Semestre As Integer)
            Me._PKPessoalProfEstagiario = PKPessoalProfEstagiario
            Me._Orientador = Orientador
            Me._Semestre = Semestre
        End Sub
    End Class

    ''' <summary>
    ''' The 41 arguments are positional, and there is no parameterless constructor. Same-typed
    ''' neighbours can be swapped silently: IntervaloRemunTransitorio and IndiceRemunTransitorio,
    ''' the Date Strings, the four substitution Strings, and the last three Integer ids.
    ''' </summary>
    Public Sub New(ByVal FKCategoriaProfissional As Integer, ByVal FKProvimento As Integer, ByVal CodigoProvimentoME As String, ByVal FKCodigoGrupo As Integer, ByVal CodigoGrupoMusica As String, ByVal CodigoGrupoDanca As String, ByVal FKSituacao As Integer, ByVal Situacao As String, ByVal FKEscolaLecciona As Integer, ByVal EscolaExerceAgrupamento As Boolean, ByVal DataEntradaEscola As String, ByVal DataEntradaFuncaoPublica As String, ByVal FKVinculo As Integer, ByVal VinculoEntidadeME As String, ByVal DataInicioContrato As String, ByVal DataTermoContrato As String, ByVal Escalao As String, ByVal Indice As Double, ByVal IntervaloRemunTransitorio As Integer, ByVal IndiceRemunTransitorio As Integer, ByVal RemuneracaoTransitoria As Double, ByVal DataRemuneracaoTransitoria As String, ByVal AcumulacaoFuncoes As String, ByVal SubstituicaoTemporaria As Boolean, ByVal NIFSubstituicao As String, ByVal NomeSubstituicao As String, ByVal InicioSubstituicao As String, ByVal FimSubstituicao As String, ByVal AnosPermanenciaEscalao As Integer, ByVal ProfessorTitular As Boolean, ByVal FKQZPNovo As Integer, ByVal DataIngressoCarreira As String, ByVal DataProximaProgressao As String, ByVal DocenteContrAposAposent As Boolean, ByVal DataReposicaoDefinitivo As String, ByVal EscalaoReposicaoDefinitivo As String, ByVal EstagioProfInstituicao As String, ByVal ProfessorEstagiario As List(Of DTODadosFuncSitPEstagiario), ByVal IdMotivoAlteracaoEntidadeOrigem As Integer, ByVal IdMotivoEntradaEntidadeExercicioFuncoes As Integer, ByVal IdTipoMudancaSituacao As Integer)
        Me.FK_CategoriaProfissional = FKCategoriaProfissional
        Me.FK_Provimento = FKProvimento
        Me.CodigoProvimento_ME = CodigoProvimentoME
        Me.FK_CodigoGrupo = FKCodigoGrupo
        Me.CodigoGrupo_Musica = CodigoGrupoMusica
        Me.CodigoGrupo_Danca = CodigoGrupoDanca
        Me.FK_Situacao = FKSituacao
        Me.Situacao = Situacao
        Me.FK_EscolaLecciona = FKEscolaLecciona
        Me.EscolaExerce_Agrupamento = EscolaExerceAgrupamento
        Me.DataEntradaEscola = DataEntradaEscola
        Me.Data_EntradaFuncaoPublica = DataEntradaFuncaoPublica
        Me.FK_Vinculo = FKVinculo
        Me._VinculoEntidadeME = VinculoEntidadeME
        Me.Data_InicioContrato = DataInicioContrato
        Me.Data_TermoContrato = DataTermoContrato
        ' Each value is copied straight from its argument with no conversion, so the type rules
        ' noted on the properties still apply.
        Me.Escalao = Escalao
        Me.Indice = Indice
        Me.Intervalo_RemunTransitorio = IntervaloRemunTransitorio
        Me.Indice_RemunTransitorio = IndiceRemunTransitorio
        Me.Remuneracao_Transitoria = RemuneracaoTransitoria
        Me.Data_RemuneracaoTransitoria = DataRemuneracaoTransitoria
        Me.Acumulacao_Funcoes = AcumulacaoFuncoes
        Me.Substituicao_Temporaria = SubstituicaoTemporaria
        Me.NIF_Substituicao = NIFSubstituicao
        Me.Nome_Substituicao = NomeSubstituicao
        Me.Inicio_Substituicao = InicioSubstituicao
        Me.Fim_Substituicao = FimSubstituicao
        Me._AnosPermanenciaEscalao = AnosPermanenciaEscalao
        Me._ProfessorTitular = ProfessorTitular
        Me._FKQZPNovo = FKQZPNovo
        Me._DataIngressoCarreira = DataIngressoCarreira
        Me._DataProximaProgressao = DataProximaProgressao
        Me._DocenteContrAposAposent = DocenteContrAposAposent
        Me._DataReposicaoDefinitivo = DataReposicaoDefinitivo
        Me._EscalaoReposicaoDefinitivo = EscalaoReposicaoDefinitivo
        Me._EstagioProfInstituicao = EstagioProfInstituicao
        ' The caller's list itself is stored here, so the caller and this instance share it from
        ' this point on.
        Me._ProfessorEstagiario = ProfessorEstagiario
        Me._IdMotivoAlteracaoEntidadeOrigem = IdMotivoAlteracaoEntidadeOrigem
        Me._IdMotivoEntradaEntidadeExercicioFuncoes = IdMotivoEntradaEntidadeExercicioFuncoes
        ' These three ids are Integers passed one after another, so the order of the last three
        ' arguments has to match exactly.
        Me._IdTipoMudancaSituacao = IdTipoMudancaSituacao
    End Sub

End Class

End Namespace
