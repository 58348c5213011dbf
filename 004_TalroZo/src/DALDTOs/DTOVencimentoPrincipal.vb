Namespace DALDTOs
''' <summary>
''' One payslip: the person, year and month, their payroll data, allowances and deductions, and each
''' rubric's own detail (base pay, meal, holiday and Christmas subsidies, sickness, ...).
''' </summary>
Public Class DTOVencimento

    ''' <summary>
    ''' FK_Pessoal, Ano_Vencimento and Mes_Vencimento are the only fields any constructor sets.
    ''' Mes_Bloqueado starts False, and every object-typed property below starts Nothing until a
    ''' caller assigns it.
    ''' </summary>
    Public Property FK_Pessoal As Integer
    Public Property Ano_Vencimento As Integer
    Public Property Mes_Vencimento As Integer
    Public Property Mes_Bloqueado As Boolean
    Public Property Vencimentos_DadosFunc As DTOVencimentosDadosFunc
    ''' <summary>
    ''' Both lists stay Nothing unless the four-argument constructor is called with ListasVazias set
    ''' to True, so callers must check for Nothing before adding or looping.
    ''' </summary>
    Public Property Vencimentos_Abonos As List(Of DTOVencimentoAbono)
    Public Property Vencimentos_Descontos As List(Of DTOVencimentoDesconto)
    Public Property Vencimento_RubricaPrincipal As DTOVencRubricaPrincipal
    Public Property Vencimento_SubRefeicao As DTOVencSubsidioRefeicao
    Public Property Vencimento_SFN As DTOVencSFN
    Public Property Vencimento_Doenca As DTOVencDoenca
    Public Property Vencimento_SubFamiliar As DTOVencSubsidioFamiliar
    Public Property Vencimento_HorasExtra As DTOVencHoraExtraordinaria
    Public Property Vencimento_AbonoFalhas As DTOVencAbonoFalhas
    Public Property Vencimento_TrabalhoNoct As DTOVencTrabalhoNocturno
    Public Property Vencimento_CessacaoFunc As DTOVencCessacaoFuncoes
    ''' <summary>
    ''' Several rubrics share DTOVencAbonoSimples, and only the property they are stored in tells
    ''' them apart.
    ''' </summary>
    Public Property Vencimento_BolsaEstudo As DTOVencAbonoSimples
    Public Property Vencimento_PrestFamiliares As DTOVencAbonoSimples
    Public Property Vencimento_OutrasPensoes As DTOVencAbonoSimples
    Public Property Vencimento_PremioDesemp As DTOVencAbonoSimples
    Public Property Vencimento_OutrosAbonos As DTOVencAbonoSimples
    Public Property Vencimento_Gratificacao As DTOVencGratificacaoSuplemento
    Public Property Vencimento_Suplemento As DTOVencGratificacaoSuplemento
    Public Property _VencimentoApoioExtraord As DTOVencGratificacaoSuplemento
    Public Property _VencimentoAcrescRemun As DTOVencGratificacaoSuplemento
    Public Property _VencAcrescRemunProfOrient As DTOVencGratificacaoSuplemento
    Public Property _VencimentoBolsaEstagio As DTOVencAbonoSimples
    Public Property _VencimentoSubDesemprego As DTOVencAbonoSimples
    Public Property _VencimentoAjudasCusto As DTOVencAbonoSimples
    Public Property _VencimentoAjudasCustoExames As DTOVencAbonoSimples
    Public Property _VencimentoSubResidencia As DTOVencAbonoSimples
    Public Property _VencimentoSubTurno As DTOVencAbonoSimples
    Public Property _VencimentoSubIsencaoHor As DTOVencAbonoSimples
    Public Property _VencimentoSubRepresentacao As DTOVencAbonoSimples
    Public Property _VencimentoOrgaoSocial As DTOVencAbonoSimples
    Public Property _VencimentoColaboracaoTecnica As DTOVencAbonoSimples
    Public Property Vencimento_Parentalidade As DTOVencParentalidade
    Public Property Vencimento_Acidentes As DTOVencAcidenteTrabalho
    ''' <summary>
    ''' Keyed by string. No constructor creates this dictionary, so it is Nothing until assigned.
    ''' </summary>
    Public Property _VencimentoAbonosGenericos As Dictionary(Of String, DTOVencAbonoGenerico)
    ''' <summary>
    ''' Holds another DTOVencimento of this same type, so a payslip can carry a nested one. It
    ''' starts Nothing, which ends the chain unless a caller sets it.
    ''' </summary>
    Public Property _VencimentoProcessamentoExtra As DTOVencimento

    ''' <summary>
    ''' With ListasVazias the allowance and deduction lists start empty rather than Nothing.
    ''' </summary>
    Public Sub New(ByVal FKPessoal As Integer, ByVal AnoVencimento As Integer, ByVal MesVencimento As Integer, ByVal ListasVazias As Boolean)
        ' Chaining first sets the three key fields, then the lists are created on top of them.
        Me.New(FKPessoal, AnoVencimento, MesVencimento)
        ' With False, the lists stay Nothing, so the result matches the three-argument overload.
        If ListasVazias Then
            Vencimentos_Abonos = New List(Of DTOVencimentoAbono)
            Vencimentos_Descontos = New List(Of DTOVencimentoDesconto)
        End If
    End Sub

    ''' <summary>
    ''' Every key is 0, the month is not locked, and every rubric, list and dictionary is Nothing.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal FKPessoal As Integer, ByVal AnoVencimento As Integer, ByVal MesVencimento As Integer)
        Me.FK_Pessoal = FKPessoal
        Me.Ano_Vencimento = AnoVencimento
        Me.Mes_Vencimento = MesVencimento
    End Sub

End Class

End Namespace
