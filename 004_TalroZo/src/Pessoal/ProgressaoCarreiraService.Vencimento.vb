Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
Partial Public Class ProgressaoCarreiraService

    ''' <summary>
    ''' The career progression a payslip applies: Nothing when the person's progression is not active for
    ''' the payroll (PessoalProgressaoCarreira); the next step (GenerateValores_Docente_NaoDocente) when the
    ''' staff record's date for the next progression falls in the payslip's month, its change of pay
    ''' pro rata of the schedule; else the current index and pay with a negative key (no change this month).
    ''' </summary>
    Public Function GetFuncionarioProgressaoParaVencimento(ByVal PKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal DadosFunc As DTOVencimentosDadosFunc) As DTOPessoalProgressaoCarreira
        If DadosFunc Is Nothing Then Return Nothing
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT TOP 1 " & PessoalProgressaoCarreira.Columns.Pk_PessoalProgressaoCarreira & " FROM " & Tables.PessoalProgressaoCarreira & " WHERE (" &
                                   PessoalProgressaoCarreira.Columns.Fk_Pessoal & " = @PK) AND (ISNULL(" & PessoalProgressaoCarreira.Columns.AtivoParaVencimento & ", 0) = 1)",
                                   SQL.Parameter("PK", PKPessoal))
        If T.Rows.Count = 0 Then Return Nothing
        Dim P As New DALPESSOAL.Pessoal(PKPessoal)
        Dim Docente As Boolean = (Trim(P.Docente) = "S")
        Dim MesNormal As Integer = UtilVencimentosService.GetMesNormalDoMesAdicional(Mes)
        Dim Sem As New DTOPessoalProgressaoCarreira(-1, PKPessoal, 0, P.Nome, Docente, DadosFunc.Indice_Vencimento, DadosFunc.Vencimentos_Base, DadosFunc.Vencimento_Horario, "",
                                                    DadosFunc.Indice_Vencimento, DadosFunc.Vencimentos_Base, "", 0, 0, 0, 0, 0, 0, True, Docente)
        If Not P.DataParaProximaProgressaoHasValue OrElse P.DataParaProximaProgressao.Year <> Ano OrElse P.DataParaProximaProgressao.Month <> MesNormal Then Return Sem
        Dim G As DTOPessoalProgressaoCarreira = GenerateValores_Docente_NaoDocente(Docente, DadosFunc.Indice_Vencimento, DadosFunc.Vencimentos_Base, Ano, PKPessoal, Nothing)
        If G._ValorAlteracaoParaVencimento = 0 Then Return Sem
        G._PKRegisto = T.Rows(0).Try(PessoalProgressaoCarreira.Columns.Pk_PessoalProgressaoCarreira, 0)
        G._Nome = P.Nome
        G._VencimentoHorarioAtual = DadosFunc.Vencimento_Horario
        G._ValorAlteracaoParaVencimentoHorario = VencimentosService.VencimentoProporcionalHorario(G._ValorAlteracaoParaVencimento, DadosFunc.Horario_Semanal, DadosFunc.Horario_Completo)
        G._NovaDataEscalao = P.DataParaProximaProgressao.ToString("dd-MM-yyyy")
        Return G
    End Function

End Class
End Namespace
