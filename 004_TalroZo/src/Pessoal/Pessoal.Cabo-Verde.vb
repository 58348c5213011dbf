' Lists professional categories for a user's bond, and works out an IRPS tax deduction from salary
' allowance lines. In the first class, the bond's function code picks a set of category codes, and
' a query filters the categories by those codes and by the teaching flag. In the second class, the
' eligible allowances are summed into a base, and a bracketed rate and fixed deduction are applied
' to that base. The result is then passed to VencimentosService to fill the deduction line.
Imports System.ServiceModel
Imports System.Security.Cryptography
Imports System.Security.Permissions
Imports System.Web
Imports System.Web.Security
Imports SubSonic
Imports System.Linq
Imports System.Data
Imports ICSharpCode.SharpZipLib.Zip
Imports ICSharpCode.SharpZipLib.Core
Imports TalroZo.WSDTOs
Imports MilaLia.Core  '  GalmelioDtos
Imports TalroZo.DALDTOs
Imports TalroZo.WSDTOs.DadosAbertos
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs.DadosAbertos
Imports TalroZo.GLOBAL_.UtilService
Imports TalroZo.Pessoal.PessoalService
Imports InovarDal.DALPESSOAL
Imports i9.Services.CredentialManager

Namespace Pessoal
    Public Class PessoalCaboVerdeService


        ''' <summary>
        ''' Returns an empty list, never Nothing, when the bond is zero or its function code is not
        ''' one of the listed cases, so callers can iterate without checks.
        ''' </summary>
        Public Function GetListaCategoriasProfissionais(Docente As Boolean, FKVinculo As Integer) As List(Of DALDTOs.DTOCategoriaProfissional)
            Dim lista As New List(Of DALDTOs.DTOCategoriaProfissional)

            ' A zero bond returns before any access lookup or database query is made.
            If FKVinculo = 0 Then Return lista

            ' vai buscar a funçao do utilizador
            ' -----------------------------------------------------------------------------
            'Funções legado:
            '10010	Restantes Gestão Escolas
            '10020	Técnico Especializado
            '10030	Administrativos
            '10040	Auxiliar Acção Educativa - AAE
            '10050	Autenticação
            '10060	Auxiliar Serviços Gerais
            '10070	Docentes
            '10080	Subdirectores
            '10090	Directores
            ' -----------------------------------------------------------------------------
            Dim LCodCat As New List(Of Integer)
            Dim Exportacao As New ExportacoesService
            ' The access object built from the bond supplies CodVinc, which alone decides which
            ' category codes are allowed.
            Dim acc As New Me_Acesso(FKVinculo)
            Select Case acc.CodVinc
                Case 10010
                    LCodCat = Exportacao.DaListaCodCategoriasME_Docentes()
                    ' Code 10010 takes the teaching codes from ExportacoesService and then adds
                    ' codes 39, 40 and 41 to them.
                    LCodCat.Add(39)
                    LCodCat.Add(40)
                    LCodCat.Add(41)
                Case 10020 'Tecnicos especializados
                    LCodCat.AddRange({-9420, -9410, -9400, -9390, -9380, -9370, -9360, -9350, -9340, -9330, -9320, -9310}.ToList())
                Case 10030
                    LCodCat.AddRange({-9460, -9450, -9440, -9430}.ToList())
                Case 10040
                    LCodCat.AddRange({-9800, -9810, -9820, -9830, -9840, -9850, -9860, -9870, -9880, -9890}.ToList())
                Case 10050
                    LCodCat.AddRange({-9700, -9710, -9720, -9730, -9740, -9750, -9760, -9770, -9780, -9790}.ToList())
                Case 10060
                    LCodCat.AddRange({-9670, -9680, -9690}.ToList())
                Case 10070
                    LCodCat.AddRange({-9490, -9500, -9510, -9520, -9530, -9540, -9550, -9560, -9570, -9580, -9590, -9600}.ToList())

                    '39	Administrador do Sistema Informático
                    '40	Técnico Superior Informático
                    '41	Técnico Superior Reprografia

                Case 10080
                    LCodCat.AddRange({-9650}.ToList())
                Case 10090
                    LCodCat.AddRange({-9660}.ToList())
                ' Any other function code yields no categories rather than an unfiltered query.
                Case Else
                    Return lista
            End Select

            Dim strSQL As String = DB.Select().From(CategoriaProfissional.Schema).BuildSqlStatement()
            strSQL = strSQL & "WHERE (" & CategoriaProfissional.Columns.Docente & " = @Docente) "
            ' The allowed codes are written into the IN clause from LCodCat, while Docente is sent
            ' separately as the @Docente parameter.
            strSQL = strSQL & " And (" & CategoriaProfissional.Columns.CodME & " In " & BuildIN(LCodCat, "") & ") "
            strSQL = strSQL & "Order BY " & CategoriaProfissional.Columns.Categoria & " "

            ' Results come back ordered by category name, so the list keeps that order.
            Dim Dt As DataTable = SQL.Q(BdItem.Pessoal, strSQL, SQL.Parameter("Docente", Docente))

            For Each row As DataRow In Dt.Rows
                ' Missing or null columns fall back to 0, empty strings or False instead of
                ' throwing.
                lista.Add(New DTOCategoriaProfissional(row.Try("PK_CategoriaProfissional", 0), row.Try(Of String)("Sigla", ""), row.Try(Of String)("Categoria", ""), row.Try(Of Boolean)("Docente", False)))
            Next

            Return lista
        End Function

    End Class

    Public Class VencimentosCaboVerdeService

        ''' <summary>
        ''' Ano and IDEscola are not used in the calculation; only the allowance rows and IDDesconto
        ''' affect the result.
        ''' </summary>
        Public Function CalculaDesconto_IRPS(IDEscola As Integer, Ano As Integer, DTOVA As List(Of DTOVencimentoAbono), IDDesconto As Integer) As DTOVencimentoDesconto
            Dim Vext As Double = 0
            Dim Vnracdesp As Double = 0
            Dim Vbase As Double = 0
            Dim Coleta As Double = 0
            Dim AbonoCalculado As Double = 0
            Dim FormulaDesconto As String = ""

            ' 36.607,00€ - 80.000,00€	14%	-5 125
            ' 80.001,00€ - 150 000,00€	21%	- 10 725
            ' 150.001,00€ - I .E	I .E	25%	- 16 725

            For Each row As DTOVencimentoAbono In DTOVA
                ' Zero-value allowances are skipped before the type check.
                If row.Valor_Abono = 0 Then Continue For

                Select Case row.Tipo_Abono
                    ' Allowance types 2, 11 and 13 are left out of the taxable base.
                    Case 2, 11, 13
                        Continue For
                End Select

                Vbase += row.Valor_Abono

            Next

            ' For example, a base of 50000 falls in the first bracket, giving 0.14 × 50000 − 5125
            ' = 1875. A base below 36607 matches no bracket, so Coleta and AbonoCalculado stay 0
            ' and the formula stays empty.
            If Vbase >= 36607 AndAlso Vbase <= 80000 Then
                Coleta = Arredonda(0.14 * Vbase - 5125, 2)
                AbonoCalculado = Vbase
                FormulaDesconto = "((0.14 * " & AbonoCalculado & ") - 5125)"
            ElseIf Vbase > 80000 AndAlso Vbase <= 150000 Then
                Coleta = Arredonda(0.21 * Vbase - 10725, 2)
                AbonoCalculado = Vbase
                FormulaDesconto = "((0.21 * " & AbonoCalculado & ") - 10725)"
            ElseIf Vbase > 150000 Then
                Coleta = Arredonda(0.25 * Vbase - 16725, 2)
                AbonoCalculado = Vbase
                FormulaDesconto = "((0.25 * " & AbonoCalculado & ") - 16725)"

            End If


            ' Only the formula text and the base are filled here; every other field starts at zero
            ' or Nothing.
            Dim nova = New DTOVencimentoDesconto(0, 0, 0, "",
                                                 "", 0, 0, 0, 0, 0, Nothing, Nothing, Nothing, Nothing, Nothing,
                                                 0, FormulaDesconto, 0, AbonoCalculado, 0, 0, 0, 0, 0)

            Dim vs = New VencimentosService
            ' The computed amount and the deduction ID are handed on, and the DTO returned by that
            ' call is what this method returns.
            nova = vs.ActualizaValoresLinha_DTOVencimentoDesconto(nova, IDDesconto, Coleta)

            Return nova

        End Function
    End Class
End Namespace
