Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
Partial Public Class UtilVencimentosNew

    ''' <summary>
    ''' The cent corrections of a new payslip's gratifications and supplements (kinds 19 and 20): each line
    ''' rounded to the cent and never below zero (absences take at most the whole line), and each part's
    ''' value set to its lines' total.
    ''' </summary>
    Public Sub Check_Gratificacoes_Suplementos_AcresRemun_Faltas(ByVal DTOV As DTOVencimento, ByVal Docente As Boolean, ByVal Ano As Integer, ByVal Mes As Integer, ByVal LAbonos As List(Of DTOVencimentoAbono))
        If LAbonos Is Nothing Then Exit Sub
        Dim Linhas As List(Of DTOVencimentoAbono) = LAbonos.Where(Function(a) a.Tipo_Abono = VencimentosService.TipoRubrica.Gratificacoes OrElse a.Tipo_Abono = VencimentosService.TipoRubrica.Suplementos).ToList()
        For Each A As DTOVencimentoAbono In Linhas
            A.Valor_Abono = Math.Max(0, GLOBAL_.UtilService.Arredonda(A.Valor_Abono, 2))
        Next
        If DTOV Is Nothing Then Exit Sub
        AcertaParte(DTOV.Vencimento_Gratificacao, Linhas.Where(Function(a) a.Tipo_Abono = VencimentosService.TipoRubrica.Gratificacoes))
        Dim Suplementos As IEnumerable(Of DTOVencimentoAbono) = Linhas.Where(Function(a) a.Tipo_Abono = VencimentosService.TipoRubrica.Suplementos)
        AcertaParte(DTOV.Vencimento_Suplemento, Suplementos.Where(Function(a) VencimentosService.TipoDoSuplemento(a.Nome_Abono) = ""))
        AcertaParte(DTOV._VencimentoApoioExtraord, Suplementos.Where(Function(a) VencimentosService.TipoDoSuplemento(a.Nome_Abono) = "APOIO"))
        AcertaParte(DTOV._VencimentoAcrescRemun, Suplementos.Where(Function(a) VencimentosService.TipoDoSuplemento(a.Nome_Abono) = "ACR"))
        AcertaParte(DTOV._VencAcrescRemunProfOrient, Suplementos.Where(Function(a) VencimentosService.TipoDoSuplemento(a.Nome_Abono) = "ORIENT"))
    End Sub

    Private Shared Sub AcertaParte(ByVal Parte As DTOVencGratificacaoSuplemento, ByVal Linhas As IEnumerable(Of DTOVencimentoAbono))
        If Parte Is Nothing Then Exit Sub
        Parte.Valor_Abono = GLOBAL_.UtilService.Arredonda(Linhas.Where(Function(a) Not a.Abono_Retroactivo).Sum(Function(a) a.Valor_Abono), 2)
        Parte.Valor_FixoR = GLOBAL_.UtilService.Arredonda(Linhas.Where(Function(a) a.Abono_Retroactivo).Sum(Function(a) a.Valor_Abono), 2)
    End Sub

    ' No record holds the month's general payslip notes: a table named after them in the payroll database, created when missing.
    Private Const CriaTabelaObsGerais As String =
        "IF OBJECT_ID(N'dbo.VencimentosObsGerais', N'U') IS NULL " &
        "CREATE TABLE dbo.VencimentosObsGerais (PK_VencimentosObsGerais INT IDENTITY(1,1) NOT NULL PRIMARY KEY, Ano INT NOT NULL, Mes INT NOT NULL, Observacoes NVARCHAR(MAX) NULL)"

    ''' <summary>The general notes set for every payslip of a month (empty when none).</summary>
    Public Function GetObsGeraisVencimentos(ByVal Ano As Integer, ByVal Mes As Integer) As String
        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, CriaTabelaObsGerais, SQL.EmptyParam)
        Dim T As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal,
                                   "SELECT TOP 1 Observacoes FROM dbo.VencimentosObsGerais WHERE (Ano = @Ano) AND (Mes = @Mes) ORDER BY PK_VencimentosObsGerais DESC",
                                   SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        Return If(T.Rows.Count = 0, "", T.Rows(0).Try("Observacoes", ""))
    End Function

End Class
End Namespace
