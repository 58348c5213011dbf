Namespace DALDTOs
''' <summary>
''' An ADSE file of one month with its lines.
''' </summary>
Public Class DTOFicheiroADSE

    Public Property PK_FicheiroADSE As Integer
    Public Property FK_Escola As Integer
    Public Property Ano_Ficheiro As Integer
    Public Property Mes_Ficheiro As Integer
    Public Property FicheiroADSE_Valores As List(Of DTOLinhaFicheiroADSE)

End Class

''' <summary>
''' A bank transfer file of one month with its transfers.
''' </summary>
Public Class DTOFicheiroBanco

    Public Property PK_FicheiroBanco As Integer
    Public Property FK_Escola As Integer
    Public Property Ano_Ficheiro As Integer
    Public Property Mes_Ficheiro As Integer
    Public Property Lista_Vencimentos As List(Of DTOLinhaFicheiroBanco)

End Class

''' <summary>
''' A CGA file of one month with its lines.
''' </summary>
Public Class DTOFicheiroCGA

    Public Property PK_FicheiroCGA As Integer
    Public Property FK_Escola As Integer
    Public Property Ano_Ficheiro As Integer
    Public Property Mes_Ficheiro As Integer
    Public Property FicheiroCGA_Valores As List(Of DTOLinhaFicheiroCGA)

    Public Sub New(ByVal PKFicheiroCGA As Integer, ByVal FKEscola As Integer, ByVal AnoFicheiro As Integer, ByVal MesFicheiro As Integer, ByVal FicheiroCGAValores As List(Of DTOLinhaFicheiroCGA))
        Me.PK_FicheiroCGA = PKFicheiroCGA
        Me.FK_Escola = FKEscola
        Me.Ano_Ficheiro = AnoFicheiro
        Me.Mes_Ficheiro = MesFicheiro
        Me.FicheiroCGA_Valores = FicheiroCGAValores
    End Sub

End Class

''' <summary>
''' An IRS (monthly withholding) file of one month: the tax office service code, the payer's NIF and the
''' lines.
''' </summary>
Public Class DTOFicheiroIRS

    Public Property PK_FicheiroIRS As Integer
    Public Property FK_Escola As Integer
    Public Property Ano_Ficheiro As Integer
    Public Property Mes_Ficheiro As Integer
    Public Property Codigo_Servico As String
    Public Property NIF_Entidade As String
    Public Property FicheiroIRS_Linhas As List(Of DTOLinhaFicheiroIRS)

    Public Sub New()
    End Sub

    Public Sub New(ByVal PKFicheiroIRS As Integer, ByVal FKEscola As Integer, ByVal AnoFicheiro As Integer, ByVal MesFicheiro As Integer, ByVal CodigoServico As String, ByVal NIFEntidade As String, ByVal FicheiroIRSLinhas As List(Of DTOLinhaFicheiroIRS))
        Me.PK_FicheiroIRS = PKFicheiroIRS
        Me.FK_Escola = FKEscola
        Me.Ano_Ficheiro = AnoFicheiro
        Me.Mes_Ficheiro = MesFicheiro
        Me.Codigo_Servico = CodigoServico
        Me.NIF_Entidade = NIFEntidade
        Me.FicheiroIRS_Linhas = FicheiroIRSLinhas
    End Sub

End Class

''' <summary>
''' A Social Security file of one month with its lines.
''' </summary>
Public Class DTOFicheiroSS

    Public Property PK_FicheiroSS As Integer
    Public Property FK_Escola As Integer
    Public Property Ano_Ficheiro As Integer
    Public Property Mes_Ficheiro As Integer
    Public Property FicheiroSS_Valores As List(Of DTOLinhaFicheiroSS)

End Class

End Namespace
