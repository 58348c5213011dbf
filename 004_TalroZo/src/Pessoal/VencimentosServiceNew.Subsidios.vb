Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
''' <summary>
''' The multi-currency schools' allowances (residence, shift, exemption from hours, representation,
''' governing bodies, technical collaboration) and the payslip's change of career position.
''' </summary>
Partial Public Class VencimentosServiceNew

    ' These rubrics have no kind of their own in the pay sheets' labels: each is told by its rubric's name.
    Private Shared Function RubricaPeloNome(ByVal PKVencimento As Integer, ByVal Nome As String, ByVal LAbonos As List(Of DTOVencimentoAbono)) As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        Return VencimentosService.RubricaSimples(PKVencimento, 0, LAbonos, Nome)
    End Function

    ''' <summary>The residence allowance (rubrics named "RESID"): its stored lines.</summary>
    Public Function CalculaRubrica_SubsidioResidencia(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FonteFinanc As Integer,
                                                      ByVal PKVencimento As Integer, ByVal Docente As Boolean, ByVal LAbonos As List(Of DTOVencimentoAbono)) As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        Return RubricaPeloNome(PKVencimento, "RESID", LAbonos)
    End Function

    ''' <summary>The shift allowance (rubrics named "TURNO"): its stored lines.</summary>
    Public Function CalculaRubrica_SubsidioTurno(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FonteFinanc As Integer,
                                                 ByVal PKVencimento As Integer, ByVal Docente As Boolean, ByVal LAbonos As List(Of DTOVencimentoAbono)) As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        Return RubricaPeloNome(PKVencimento, "TURNO", LAbonos)
    End Function

    ''' <summary>The exemption-from-hours allowance (rubrics named "ISEN"): its stored lines.</summary>
    Public Function CalculaRubrica_SubsidioIsencaoHorario(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FonteFinanc As Integer,
                                                          ByVal PKVencimento As Integer, ByVal Docente As Boolean, ByVal LAbonos As List(Of DTOVencimentoAbono)) As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        Return RubricaPeloNome(PKVencimento, "ISEN", LAbonos)
    End Function

    ''' <summary>The representation allowance (rubrics named "REPRESENT"): its stored lines.</summary>
    Public Function CalculaRubrica_SubsidioRepresentacao(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FonteFinanc As Integer,
                                                         ByVal PKVencimento As Integer, ByVal Docente As Boolean, ByVal LAbonos As List(Of DTOVencimentoAbono)) As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        Return RubricaPeloNome(PKVencimento, "REPRESENT", LAbonos)
    End Function

    ''' <summary>
    ''' The governing bodies' allowance (rubrics named "SOCIAIS"): its stored lines; on a new payslip of a
    ''' member of a governing body (the caller passes the base only for them) the base itself.
    ''' </summary>
    Public Function CalculaRubrica_OrgaosSociais(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FonteFinanc As Integer,
                                                 ByVal PKVencimento As Integer, ByVal Docente As Boolean, ByVal LAbonos As List(Of DTOVencimentoAbono), ByVal BaseCalculo As Double) As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        Dim R As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono)) = RubricaPeloNome(PKVencimento, "SOCIAIS", LAbonos)
        If PKVencimento > 0 OrElse BaseCalculo = 0 Then Return R
        Dim P As New DTOVencAbonoSimples With {.Valor_Abono = VencimentosService.BaseVezesTaxa(BaseCalculo, 1)}
        Return VencimentosService.Resultado(P, LAbonos, {LinhaPeloNome("SOCIAIS", P.Valor_Abono)})
    End Function

    ''' <summary>The technical collaboration allowance (rubrics named "COLAB"): its stored lines.</summary>
    Public Function CalculaRubrica_ColaboracaoTecnica(ByVal IDEscola As Integer, ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal FonteFinanc As Integer,
                                                      ByVal PKVencimento As Integer, ByVal Docente As Boolean, ByVal LAbonos As List(Of DTOVencimentoAbono)) As Dictionary(Of DTOVencAbonoSimples, List(Of DTOVencimentoAbono))
        Return RubricaPeloNome(PKVencimento, "COLAB", LAbonos)
    End Function

    ''' <summary>A new line of the first current rubric whose name holds Nome; Nothing when none.</summary>
    Private Shared Function LinhaPeloNome(ByVal Nome As String, ByVal Valor As Double) As DTOVencimentoAbono
        Dim T As DataTable = MilaLia.Core.SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                                "SELECT TOP 1 * FROM " & Tables.TabelaRubrica & " WHERE (UPPER(" & TabelaRubrica.Columns.Designacao & ") LIKE @Nome) AND (ISNULL(" &
                                                TabelaRubrica.Columns.Retroactivo & ", 0) = 0) ORDER BY " & TabelaRubrica.Columns.Pk_TabelaRubrica, MilaLia.Core.SQL.Parameter("Nome", "%" & Nome & "%"))
        If T.Rows.Count = 0 OrElse Valor = 0 Then Return Nothing
        Dim R As New TabelaRubrica(MilaLia.Core.Extensions.Data.DataRows.Try(T.Rows(0), TabelaRubrica.Columns.Pk_TabelaRubrica, 0))
        Return New DTOVencimentoAbono(0, 0, R.Pk_TabelaRubrica, R.CodigoInterno, R.Designacao, R.ClassificacaoEconomica, CInt(R.TipoAbono), False, Valor, Valor, 0)
    End Function

    ''' <summary>
    ''' The month's career progression on a new payslip: the change of pay it brings is taken off the base
    ''' pay line and paid on the payslip as the mandatory change of pay position (the rubric
    ''' VencimentosServiceNew2.GetIDAbono_AltPosRemun gives for the person's bond), and recorded as the
    ''' base pay's mandatory changes.
    ''' </summary>
    Public Sub UpdateValoresProgressaoCarreiraVencimento(ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal Docente As Boolean, ByVal Vinculo As Integer,
                                                         ByVal Progressao As DTOPessoalProgressaoCarreira, ByVal DTOV As DTOVencimento, ByVal LAbonos As List(Of DTOVencimentoAbono),
                                                         ByVal TemParentalidade As Boolean, ByVal DescontaSS As Boolean)
        If Progressao Is Nothing OrElse DTOV Is Nothing OrElse LAbonos Is Nothing Then Exit Sub
        Dim Alteracao As Double = Progressao._ValorAlteracaoParaVencimentoHorario
        Dim Principal As DTOVencimentoAbono = LAbonos.FirstOrDefault(Function(x) x.Tipo_Abono = VencimentosService.TipoRubrica.Principal AndAlso Not x.Abono_Retroactivo)
        If Alteracao = 0 OrElse Principal Is Nothing OrElse Principal.Valor_Abono < Alteracao Then Exit Sub
        ' A bond is "of the staff" (quadro) when its abbreviation says so (read by name from the bonds table).
        Dim Quadro As Boolean = Vinculo <> 0 AndAlso If(New Me_Acesso(Vinculo).Abreviatura, "").ToUpper.Contains("QUADRO")
        Dim FKAbono As Integer = (New VencimentosServiceNew2).GetIDAbono_AltPosRemun(Docente, Vinculo, Quadro, Ano, False, Mes, Progressao._EstatutoCarreiraDocente)
        If FKAbono = 0 Then Exit Sub
        Dim R As New TabelaRubrica(FKAbono)
        Principal.Valor_Abono = GLOBAL_.UtilService.Arredonda(Principal.Valor_Abono - Alteracao, 2)
        Principal.Valor_AntesReducaoSalarial = Principal.Valor_Abono
        LAbonos.Add(New DTOVencimentoAbono(0, 0, FKAbono, R.CodigoInterno, R.Designacao, R.ClassificacaoEconomica, CInt(R.TipoAbono), False, Alteracao, Alteracao, 0))
        If DTOV.Vencimento_RubricaPrincipal IsNot Nothing Then
            DTOV.Vencimento_RubricaPrincipal.Alteracoes_Obrigatorias = Alteracao
            DTOV.Vencimento_RubricaPrincipal.Valor_Processar = GLOBAL_.UtilService.Arredonda(DTOV.Vencimento_RubricaPrincipal.Valor_Processar - Alteracao, 2)
        End If
    End Sub

End Class
End Namespace
