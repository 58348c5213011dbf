Imports InovarDal
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs

Namespace Pessoal
''' <summary>
''' The bank file (the month's transfers of pay): a header per school and month (FicheiroBanco) and a line
''' per person with the net pay of the month's payslips (FicheiroBancoValores).
''' </summary>
Partial Public Class BancosService

    Private Shared ReadOnly CnBanco As String = SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal

    ''' <summary>
    ''' The people's net pay of the month: one line per person, the net pay per funding source (111, 123,
    ''' 242) and in total, the person's IBAN and BIC/SWIFT.
    ''' </summary>
    Private Function LinhasDoMes(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As List(Of DTOLinhaFicheiroBanco)
        Dim V As String = Tables.Vencimento, P As String = Tables.Pessoal
        Dim S As String = "SELECT " & V & "." & Vencimento.Columns.Pk_Vencimento & " AS FK_Vencimento, " & V & "." & Vencimento.Columns.Fk_Pessoal & " AS FK_Pessoal, " & V & "." & Vencimento.Columns.FonteFinanciamento & " AS FF, " &
                          V & "." & Vencimento.Columns.TotalReceber & " AS Receber, " & V & "." & Vencimento.Columns.TotalDescontos & " AS Descontos, " &
                          P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Numproc & " AS Numproc, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nome & " AS Nome, " &
                          P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Nib & " AS NIB, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Iban & " AS IBAN, " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Swift_Bic & " AS BIC" &
                          " FROM " & V & " INNER JOIN " & P & " ON " & P & "." & InovarDal.DALPESSOAL.Pessoal.Columns.Pk_Pessoal & " = " & V & "." & Vencimento.Columns.Fk_Pessoal &
                          " WHERE (" & V & "." & Vencimento.Columns.Fk_Escola & " = @IDEscola) AND (" & V & "." & Vencimento.Columns.Ano & " = @Ano) AND (" & V & "." & Vencimento.Columns.Mes & " = @Mes) ORDER BY Nome"
        Dim T As DataTable = SQL.Q(CnBanco, S, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        Dim FF111 As Integer = GLOBAL_.FFService.GetFF_111(Ano), FF123 As Integer = GLOBAL_.FFService.GetFF_123(Ano, Mes)
        Dim Linhas As New List(Of DTOLinhaFicheiroBanco)
        For Each R As DataRow In T.Rows
            Dim FKPessoal As Integer = R.Try("FK_Pessoal", 0)
            Dim L As DTOLinhaFicheiroBanco = Linhas.FirstOrDefault(Function(x) x.FK_Pessoal = FKPessoal)
            If L Is Nothing Then
                L = New DTOLinhaFicheiroBanco With {.FK_Vencimento = R.Try("FK_Vencimento", 0), .FK_Pessoal = FKPessoal, .Numero_Processo = R.Try("Numproc", 0),
                                                    .Nome_Funcionario = R.Try("Nome", ""),
                                                    .NIB_Funcionario = R.Try("NIB", ""), ._IBANFuncionario = R.Try("IBAN", ""), ._BICSWIFTFuncionario = R.Try("BIC", ""), .Fonte_Financiamento = CStr(R.Try("FF", 0))}
                Linhas.Add(L)
            End If
            Dim Valor As Double = R.Try(Of Double)("Receber", 0)
            Dim FF As Integer = R.Try("FF", 0)
            If FF = FF111 Then
                L.Valor_111Receber += Valor
            ElseIf FF = FF123 Then
                L.Valor_123Receber += Valor
            Else
                L.Valor_242Receber += Valor
            End If
            L.Valor_Receber = GLOBAL_.UtilService.Arredonda(L.Valor_Receber + Valor, 2)
            L._ValorReceberAtual = L.Valor_Receber
            L._ValorDescontos = GLOBAL_.UtilService.Arredonda(L._ValorDescontos + R.Try(Of Double)("Descontos", 0), 2)
        Next
        Return Linhas
    End Function

    ''' <summary>Works out the month's bank file from the payslips and stores it (when not stored yet); returns its key.</summary>
    Public Function CalculaValoresFicheiroBanco(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal LogUtilizadorIP As String) As Integer
        Dim ID As Integer = DaIDFicheiroBanco(IDEscola, Ano, Mes)
        If ID <> 0 Then Return ID
        Dim Linhas As List(Of DTOLinhaFicheiroBanco) = LinhasDoMes(IDEscola, Ano, Mes)
        If Linhas.Count = 0 Then Return 0
        Dim F As New FicheiroBanco()
        F.Fk_Escola = IDEscola
        F.Ano = Ano
        F.Mes = Mes
        F.Save(LogUtilizadorIP)
        For Each L As DTOLinhaFicheiroBanco In Linhas
            Dim V As New FicheiroBancoValore()
            V.Fk_FicheiroBanco = F.Pk_FicheiroBanco
            V.Fk_Pessoal = L.FK_Pessoal
            V.NumeroProcesso = CStr(L.Numero_Processo)
            V.NomeFuncionario = L.Nome_Funcionario
            V.AbonosValor = GLOBAL_.UtilService.Arredonda(L.Valor_Receber + L._ValorDescontos, 2)
            V.DescontosValor = L._ValorDescontos
            V.ReceberValor = L.Valor_Receber
            V.Save(LogUtilizadorIP)
        Next
        Return F.Pk_FicheiroBanco
    End Function

    ''' <summary>
    ''' The month's bank file: its stored header (made now when the month is open and there is none) and a
    ''' line per person with the amounts of the stored lines (else of the payslips), the IBAN and the BIC;
    ''' ListaBancos (code, name) names the bank a line's BIC is missing from.
    ''' </summary>
    Public Function DaFicheiroBanco(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer, ByVal MesBloqueado As Boolean, ByVal ListaBancos As Dictionary(Of String, String),
                                    ByVal LogUtilizadorIP As String) As DTOFicheiroBanco
        Dim ID As Integer = DaIDFicheiroBanco(IDEscola, Ano, Mes)
        If ID = 0 AndAlso Not MesBloqueado Then ID = CalculaValoresFicheiroBanco(IDEscola, Ano, Mes, LogUtilizadorIP)
        Dim Linhas As List(Of DTOLinhaFicheiroBanco) = LinhasDoMes(IDEscola, Ano, Mes)
        If ID <> 0 Then
            Dim T As DataTable = SQL.Q(CnBanco, "SELECT * FROM " & Tables.FicheiroBancoValore & " WHERE (" & FicheiroBancoValore.Columns.Fk_FicheiroBanco & " = @ID)", SQL.Parameter("ID", ID))
            For Each R As DataRow In T.Rows
                Dim FKPessoal As Integer = R.Try(FicheiroBancoValore.Columns.Fk_Pessoal, 0)
                Dim L As DTOLinhaFicheiroBanco = Linhas.FirstOrDefault(Function(x) x.FK_Pessoal = FKPessoal)
                If L Is Nothing Then Continue For
                L.PK_LinhaFicheiro = R.Try(FicheiroBancoValore.Columns.Pk_FicheiroBancoValore, 0)
                L.FK_FicheiroBanco = ID
                L.Valor_Receber = R.Try(Of Double)(FicheiroBancoValore.Columns.ReceberValor, L.Valor_Receber)
            Next
        End If
        Return New DTOFicheiroBanco With {.PK_FicheiroBanco = ID, .FK_Escola = IDEscola, .Ano_Ficheiro = Ano, .Mes_Ficheiro = Mes, .Lista_Vencimentos = Linhas}
    End Function

    ''' <summary>
    ''' The number of the month's SEPA file sent to the Treasury (DGT): the number given to the month before,
    ''' else the highest stored plus one (FicheiroBancoNumeroDGT, created when missing).
    ''' </summary>
    Public Function GetNumeroFicheiroDGT(ByVal IDEscola As Integer, ByVal Ano As Integer, ByVal Mes As Integer) As String
        SQL.X(CnBanco, "IF OBJECT_ID('dbo.FicheiroBancoNumeroDGT', 'U') IS NULL CREATE TABLE dbo.FicheiroBancoNumeroDGT (PK_FicheiroBancoNumeroDGT INT IDENTITY(1,1) NOT NULL PRIMARY KEY, " &
                       "FK_Escola INT NOT NULL, Ano INT NOT NULL, Mes INT NOT NULL, Numero INT NOT NULL)")
        Dim T As DataTable = SQL.Q(CnBanco, "SELECT TOP 1 Numero FROM dbo.FicheiroBancoNumeroDGT WHERE (FK_Escola = @IDEscola) AND (Ano = @Ano) AND (Mes = @Mes)",
                                   SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes))
        If T.Rows.Count > 0 Then Return CStr(T.Rows(0).Try("Numero", 0))
        Dim Numero As Integer = SQL.Q(CnBanco, "SELECT ISNULL(MAX(Numero), 0) + 1 AS Numero FROM dbo.FicheiroBancoNumeroDGT WHERE (FK_Escola = @IDEscola)", SQL.Parameter("IDEscola", IDEscola)).Rows(0).Try("Numero", 1)
        SQL.X(CnBanco, "INSERT INTO dbo.FicheiroBancoNumeroDGT (FK_Escola, Ano, Mes, Numero) VALUES (@IDEscola, @Ano, @Mes, @Numero)",
              SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("Ano", Ano), SQL.Parameter("Mes", Mes), SQL.Parameter("Numero", Numero))
        Return CStr(Numero)
    End Function

End Class
End Namespace
