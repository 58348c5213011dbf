Namespace DALDTOsPESSOAL
''' <summary>
''' One person sent in an IGeFE export, with the files (staff, pay, absences, service time, leaving)
''' that carried them.
''' </summary>
Public Class DTOExpPIGEFELogPessoalEnviado

    ''' <summary>
    ''' _FkPessoal keys the person. _Processo and _Nome are held alongside it as given, and nothing
    ''' here checks that they match.
    ''' </summary>
    Public Property _FkPessoal As Integer
    Public Property _Processo As Integer
    Public Property _Nome As String
    ''' <summary>
    ''' The five _Fich flags are independent, so one person can be marked as sent in any mix of the
    ''' five files, or in none.
    ''' </summary>
    Public Property _FichPessoal As Boolean
    Public Property _FichVencimentos As Boolean
    Public Property _FichFaltas As Boolean
    Public Property _FichTempoServico As Boolean
    Public Property _FichCessacao As Boolean
    Public Property _Observacoes As String
    Public Property _Docente As Boolean
    ''' <summary>
    ''' _Erro and _Observacoes are free text taken as passed, and either may be Nothing or empty.
    ''' </summary>
    Public Property _Erro As String

    ''' <summary>
    ''' Every field is taken by position, in declaration order. Swapping two of the adjacent Boolean
    ''' arguments still compiles, so keep call sites in step with this order.
    ''' </summary>
    Public Sub New(ByVal FkPessoal As Integer, ByVal Processo As Integer, ByVal Nome As String, ByVal FichPessoal As Boolean, ByVal FichVencimentos As Boolean, ByVal FichFaltas As Boolean, ByVal FichTempoServico As Boolean, ByVal FichCessacao As Boolean, ByVal Observacoes As String, ByVal Docente As Boolean, ByVal Erro As String)
        Me._FkPessoal = FkPessoal
        Me._Processo = Processo
        Me._Nome = Nome
        Me._FichPessoal = FichPessoal
        Me._FichVencimentos = FichVencimentos
        Me._FichFaltas = FichFaltas
        Me._FichTempoServico = FichTempoServico
        Me._FichCessacao = FichCessacao
        Me._Observacoes = Observacoes
        Me._Docente = Docente
        Me._Erro = Erro
    End Sub

End Class

End Namespace
