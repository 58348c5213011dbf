Namespace DALDTOsPESSOAL
''' <summary>
''' One person flagged by a staff-record check, with the note that says why.
''' </summary>
Public Class DTOValidadorPessoalDadosFunc

    ''' <summary>
    ''' Unlike DTOValidadorDadosFunc, this class has no payslip key and no amounts, only the person
    ''' and the note.
    ''' </summary>
    Public Property PK_Pessoal As Integer
    Public Property Numero_Processo As Integer
    Public Property Nome_Funcionario As String
    Public Property Pessoal_Docente As Boolean
    Public Property Outras_Observacoes As String

    ''' <summary>
    ''' All five values are required here. OutrasObservacoes has no default, unlike in the
    ''' payroll-check variant.
    ''' </summary>
    Public Sub New(ByVal PKPessoal As Integer, ByVal NumeroProcesso As Integer, ByVal NomeFuncionario As String, ByVal PessoalDocente As Boolean, ByVal OutrasObservacoes As String)
        Me.PK_Pessoal = PKPessoal
        Me.Numero_Processo = NumeroProcesso
        Me.Nome_Funcionario = NomeFuncionario
        Me.Pessoal_Docente = PessoalDocente
        Me.Outras_Observacoes = OutrasObservacoes
    End Sub

End Class

End Namespace
