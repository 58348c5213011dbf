Namespace DALDTOs
''' <summary>
''' One period of a staff member's service time: the school year, school and dates, the days it counts
''' for retirement, seniority, progression and competitions, time elapsed and deducted, bond and group,
''' hours by funding source, evaluation, absences, holidays, and the period's flags.
''' </summary>
Public Class DTOPessoalTempoServico

    ''' <summary>
    ''' Ano and AnoDescricao are set independently, so nothing in this class keeps the number and
    ''' its description in step.
    ''' </summary>
    Public Property PK_PessoalTempoServico As Integer
    Public Property Ano As Integer
    Public Property AnoDescricao As String
    Public Property Escola As String
    ''' <summary>
    ''' The start and end dates, like Data_DR, are plain strings; no parsing is done and no order
    ''' between DataInicio and DataFim is checked here.
    ''' </summary>
    Public Property DataInicio As String
    Public Property DataFim As String
    ''' <summary>
    ''' These five counts are separate Integers, one per purpose; changing one does not touch the
    ''' others, and none is derived from the dates.
    ''' </summary>
    Public Property Aposentacao As Integer
    Public Property Antiguidade As Integer
    Public Property Progressao As Integer
    Public Property ConcursoAntes As Integer
    Public Property ConcursoDepois As Integer
    Public Property Observacoes As String
    ''' <summary>
    ''' Elapsed and deducted time are kept apart; no net value is computed in this class.
    ''' </summary>
    Public Property Tempo_Decorrido As Integer
    Public Property Tempo_Descontar As Integer
    Public Property Esta_Escola As Boolean
    ''' <summary>
    ''' The bond and the group each come both as a key and as display text, copied as given, so a
    ''' key and its text can disagree if the caller mixes them.
    ''' </summary>
    Public Property FK_Vinculo As Integer
    Public Property Abreviatura_Vinculo As String
    Public Property Vinculo As String
    Public Property Grupo As String
    Public Property FK_Grupo As Integer
    Public Property Codigo_Grupo As String
    Public Property Data_DR As String
    ''' <summary>
    ''' The hours are Double, allowing fractions, while Horario_Completo is an Integer rather than a
    ''' Boolean.
    ''' </summary>
    Public Property Horario_FF111 As Double
    Public Property Horario_FF242 As Double
    Public Property Horario_FF123 As Double
    Public Property Horario_Completo As Integer
    Public Property FK_Avaliacao As Integer
    Public Property Avaliacao As String
    ''' <summary>
    ''' The constructor stores the caller's list reference, not a copy, so adding to or removing
    ''' from it elsewhere changes this period's absences; with the parameterless constructor it
    ''' stays Nothing until set.
    ''' </summary>
    Public Property Lista_Faltas As List(Of DTOPessoalTempoServFaltas)
    Public Property Ferias_Concedidas As Integer
    Public Property Ferias_Acumuladas As Integer
    Public Property Ferias_Gozadas As Integer
    ''' <summary>
    ''' Ferias_Faltas is Double while the other three holiday counts are Integer.
    ''' </summary>
    Public Property Ferias_Faltas As Double
    Public Property _MeiaJornada As Boolean
    Public Property _DocenteAEC As Boolean
    Public Property _NovoPostoTrabalho As Boolean
    Public Property _FaltasInjustDescFerias As Boolean
    Public Property _CodigoEscolaME As String
    Public Property _FKCategoriaProfissional As Integer

    ''' <summary>
    ''' Leaves every property at its default (0, False or Nothing), so the object can be filled
    ''' property by property after creation.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' All 39 values are positional and copied straight into the matching properties; Aposentacao
    ''' through ConcursoDepois are five Integers in a row and the hours three Doubles in a row, so a
    ''' swapped argument compiles silently.
    ''' </summary>
    Public Sub New(ByVal PKPessoalTempoServico As Integer, ByVal Ano As Integer, ByVal AnoDescricao As String, ByVal Escola As String, ByVal DataInicio As String, ByVal DataFim As String, ByVal Aposentacao As Integer, ByVal Antiguidade As Integer, ByVal Progressao As Integer, ByVal ConcursoAntes As Integer, ByVal ConcursoDepois As Integer, ByVal Observacoes As String, ByVal TempoDecorrido As Integer, ByVal TempoDescontar As Integer, ByVal EstaEscola As Boolean, ByVal FKVinculo As Integer, ByVal AbreviaturaVinculo As String, ByVal Vinculo As String, ByVal Grupo As String, ByVal FKGrupo As Integer, ByVal CodigoGrupo As String, ByVal DataDR As String, ByVal HorarioFF111 As Double, ByVal HorarioFF242 As Double, ByVal HorarioFF123 As Double, ByVal HorarioCompleto As Integer, ByVal FKAvaliacao As Integer, ByVal Avaliacao As String, ByVal ListaFaltas As List(Of DTOPessoalTempoServFaltas), ByVal FeriasConcedidas As Integer, ByVal FeriasAcumuladas As Integer, ByVal FeriasGozadas As Integer, ByVal FeriasFaltas As Double, ByVal MeiaJornada As Boolean, ByVal DocenteAEC As Boolean, ByVal NovoPostoTrabalho As Boolean, ByVal FaltasInjustDescFerias As Boolean, ByVal CodigoEscolaME As String, ByVal FKCategoriaProfissional As Integer)
        Me.PK_PessoalTempoServico = PKPessoalTempoServico
        Me.Ano = Ano
        Me.AnoDescricao = AnoDescricao
        Me.Escola = Escola
        Me.DataInicio = DataInicio
        Me.DataFim = DataFim
        Me.Aposentacao = Aposentacao
        Me.Antiguidade = Antiguidade
        Me.Progressao = Progressao
        Me.ConcursoAntes = ConcursoAntes
        Me.ConcursoDepois = ConcursoDepois
        Me.Observacoes = Observacoes
        Me.Tempo_Decorrido = TempoDecorrido
        Me.Tempo_Descontar = TempoDescontar
        Me.Esta_Escola = EstaEscola
        Me.FK_Vinculo = FKVinculo
        Me.Abreviatura_Vinculo = AbreviaturaVinculo
        Me.Vinculo = Vinculo
        Me.Grupo = Grupo
        Me.FK_Grupo = FKGrupo
        Me.Codigo_Grupo = CodigoGrupo
        Me.Data_DR = DataDR
        Me.Horario_FF111 = HorarioFF111
        Me.Horario_FF242 = HorarioFF242
        Me.Horario_FF123 = HorarioFF123
        Me.Horario_Completo = HorarioCompleto
        Me.FK_Avaliacao = FKAvaliacao
        Me.Avaliacao = Avaliacao
        Me.Lista_Faltas = ListaFaltas
        Me.Ferias_Concedidas = FeriasConcedidas
        Me.Ferias_Acumuladas = FeriasAcumuladas
        Me.Ferias_Gozadas = FeriasGozadas
        Me.Ferias_Faltas = FeriasFaltas
        Me._MeiaJornada = MeiaJornada
        Me._DocenteAEC = DocenteAEC
        Me._NovoPostoTrabalho = NovoPostoTrabalho
        Me._FaltasInjustDescFerias = FaltasInjustDescFerias
        Me._CodigoEscolaME = CodigoEscolaME
        Me._FKCategoriaProfissional = FKCategoriaProfissional
    End Sub

End Class

End Namespace
