Namespace DALDTOsPESSOAL
''' <summary>
''' One person flagged by a payroll check: the payslip and person it points to, up to three amounts
''' the check compares, and the note shown beside them.
''' </summary>
Public Class DTOValidadorDadosFunc

    Public Property PK_V As Integer
    Public Property PK_Pessoal As Integer
    Public Property Numero_Processo As Integer
    Public Property Nome_Funcionario As String
    Public Property Pessoal_Docente As Boolean
    Public Property Valor_1 As Double
    Public Property Valor_2 As Double
    Public Property Valor_3 As Double
    Public Property Outras_Observacoes As String

    ''' <summary>The payslip's key under the name some checks read.</summary>
    Public ReadOnly Property PKVencimento As Integer
        Get
            Return PK_V
        End Get
    End Property

    Public Sub New(ByVal PKV As Integer, ByVal PKPessoal As Integer, ByVal NumeroProcesso As Integer, ByVal NomeFuncionario As String, ByVal PessoalDocente As Boolean, Optional ByVal Valor1 As Double = 0, Optional ByVal Valor2 As Double = 0, Optional ByVal Valor3 As Double = 0, Optional ByVal OutrasObservacoes As String = "")
        Me.PK_V = PKV
        Me.PK_Pessoal = PKPessoal
        Me.Numero_Processo = NumeroProcesso
        Me.Nome_Funcionario = NomeFuncionario
        Me.Pessoal_Docente = PessoalDocente
        Me.Valor_1 = Valor1
        Me.Valor_2 = Valor2
        Me.Valor_3 = Valor3
        Me.Outras_Observacoes = OutrasObservacoes
    End Sub

End Class

End Namespace
