Namespace DALDTOs
''' <summary>
''' A staff member offered for transfer from another school's database: the record and the person's
''' key fields.
''' </summary>
Public Class DTOListaPessoalImportacaoGalmelio

    Public Property _PKPessoal As Integer
    Public Property _Processo As Integer
    Public Property _Nome As String
    Public Property _Docente As String
    Public Property _NumeroIdentificacao As String
    Public Property _NIF As String
    Public Property _Registo As Object

    Public Sub New(ByVal PKPessoal As Integer, ByVal Processo As Integer, ByVal Nome As String, ByVal Docente As String, ByVal NumeroIdentificacao As String, ByVal NIF As String, ByVal Registo As Object)
        Me._PKPessoal = PKPessoal
        Me._Processo = Processo
        Me._Nome = Nome
        Me._Docente = Docente
        Me._NumeroIdentificacao = NumeroIdentificacao
        Me._NIF = NIF
        Me._Registo = Registo
    End Sub

End Class

End Namespace
