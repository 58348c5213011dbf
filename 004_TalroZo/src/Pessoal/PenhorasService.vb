Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
''' <summary>
''' Garnishments of pay: each garnishment deduction's details (PessoalPenhora, with the allowances its incidence
''' takes, kept in PessoalPenhoraAbonos, created when missing) and the limits the Civil Procedure Code sets.
''' </summary>
Public Class PenhorasService

    Private Shared ReadOnly Cn As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal

    Private Shared Sub CriaTabelaAbonos()
        SQL.X(Cn, "IF OBJECT_ID('dbo.PessoalPenhoraAbonos', 'U') IS NULL CREATE TABLE dbo.PessoalPenhoraAbonos (PK_PessoalPenhoraAbono INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                  "FK_PessoalDesconto INT NOT NULL, FK_Abono INT NOT NULL)")
    End Sub

    ''' <summary>A garnishment deduction's details: the allowances its incidence takes.</summary>
    Public Function GetPessoalPenhoras(ByVal PKPessoalDesconto As Integer) As DTOPessoalPenhora
        CriaTabelaAbonos()
        Dim T As DataTable = SQL.Q(Cn, "SELECT FK_Abono FROM dbo.PessoalPenhoraAbonos WHERE (FK_PessoalDesconto = @PK)", SQL.Parameter("PK", PKPessoalDesconto))
        Return New DTOPessoalPenhora With {._AbonosDescontar = T.Rows.Cast(Of DataRow).Select(Function(r) r.Try("FK_Abono", 0)).ToList()}
    End Function

    ''' <summary>Stores a garnishment deduction's details (its record, and the allowances its incidence takes).</summary>
    Public Sub SavePessoalPenhora(ByVal FKPessoal As Integer, ByVal PKPessoalDesconto As Integer, ByVal DTO As DTOPessoalPenhora, ByVal LogUtilizadorIP As String)
        Dim P As New PessoalPenhora(PessoalPenhora.Columns.Fk_PessoalDesconto, PKPessoalDesconto)
        If P.IsNew Then
            P.Fk_PessoalDesconto = PKPessoalDesconto
            P.DataInicioPenhora = Date.Today
            P.Save(LogUtilizadorIP)
        End If
        CriaTabelaAbonos()
        SQL.X(Cn, "DELETE FROM dbo.PessoalPenhoraAbonos WHERE (FK_PessoalDesconto = @PK)", SQL.Parameter("PK", PKPessoalDesconto))
        If DTO Is Nothing OrElse DTO._AbonosDescontar Is Nothing Then Exit Sub
        For Each A As Integer In DTO._AbonosDescontar.Distinct()
            SQL.X(Cn, "INSERT INTO dbo.PessoalPenhoraAbonos (FK_PessoalDesconto, FK_Abono) VALUES (@PK, @Abono)", SQL.Parameter("PK", PKPessoalDesconto), SQL.Parameter("Abono", A))
        Next
    End Sub

    ''' <summary>
    ''' A payslip's amounts a garnishment falls on: the allowances its incidence takes (all when none are listed),
    ''' and the mandatory deductions (IRS, supplementary IRS, Social Security, CGA, ADSE) taken off them.
    ''' </summary>
    Public Function GetAbonosDescontosParaValorIncidencia(ByVal FKPessoal As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal LAbonos As List(Of DTOVencimentoAbono),
                                                          ByVal LDescontos As List(Of DTOVencimentoDesconto), ByVal AbonosDescontar As List(Of Integer)) As Tuple(Of Double, Double)
        Dim Abonos As Double = If(LAbonos, New List(Of DTOVencimentoAbono)).Where(Function(a) AbonosDescontar Is Nothing OrElse AbonosDescontar.Count = 0 OrElse AbonosDescontar.Contains(a.FK_Abono)).Sum(Function(a) a.Valor_Abono)
        Dim Obrigatorios As Double = If(LDescontos, New List(Of DTOVencimentoDesconto)).Where(Function(d) {3, 4, 5, 12, 33, 555}.Contains(d.Tipo_Desconto)).Sum(Function(d) d.Valor_Desconto)
        Return Tuple.Create(GLOBAL_.UtilService.Arredonda(Abonos, 2), GLOBAL_.UtilService.Arredonda(Obrigatorios, 2))
    End Function

    ''' <summary>
    ''' The part of the net pay that can't be seized and the part that can (Civil Procedure Code, art. 738): two
    ''' thirds of the net pay are kept, but never less than the minimum wage nor more than three minimum wages.
    ''' </summary>
    Public Function GetValorMaximoParaDescontoPenhora(ByVal ValorIncidencia As Double, ByVal DescontosObrigatorios As Double, ByVal SalarioMinimoNacional As Double,
                                                      ByVal ValorLiquido As Double, ByVal DoisTercosLiquido As Double) As Tuple(Of Double, Double)
        Dim Impenhoravel As Double = Math.Min(Math.Max(DoisTercosLiquido, SalarioMinimoNacional), 3 * SalarioMinimoNacional)
        Impenhoravel = Math.Min(Impenhoravel, Math.Max(ValorLiquido, 0))
        Return Tuple.Create(GLOBAL_.UtilService.Arredonda(Impenhoravel, 2), GLOBAL_.UtilService.Arredonda(Math.Max(0, ValorLiquido - Impenhoravel), 2))
    End Function

End Class
End Namespace
