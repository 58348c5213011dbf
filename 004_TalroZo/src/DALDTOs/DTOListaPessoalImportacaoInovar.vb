' Holds one worker entry for an Inovar import as seven public auto-properties with underscore
' names. The constructor sets each of them once, with _ImportarRegisto holding the RegistoPessoal
' value passed in.
Namespace DALDTOs
    Public Class DTOListaPessoalImportacaoInovar

        Public Property _PKPessoal As Int32
        Public Property _NumProcesso As Int32
        Public Property _Nome As String
        Public Property _Docente As String
        Public Property _DocIdentificacao As String
        Public Property _NIF As String
        ''' <summary>
        ''' The class stores RegistoImportar as given and never inspects it.
        ''' </summary>
        Public Property _ImportarRegisto As Pessoal.TransferenciaDePessoal.RegistoPessoal


        ''' <summary>
        ''' Constrói um objeto DTO com a informação para importação de trabalhadores
        ''' </summary>
        ''' <remarks>Construtor da classe</remarks>
        Public Sub New(ByVal PKPessoal As Integer, ByVal NumProc As Integer, ByVal NomeFuncionario As String, ByVal PessoalDocente As String, ByVal DocIdentificacao As String, ByVal NIF As String, ByVal RegistoImportar As Pessoal.TransferenciaDePessoal.RegistoPessoal)

            Me._PKPessoal = PKPessoal
            Me._NumProcesso = NumProc
            Me._Nome = NomeFuncionario
            Me._Docente = PessoalDocente
            Me._DocIdentificacao = DocIdentificacao
            Me._NIF = NIF
            Me._ImportarRegisto = RegistoImportar
        End Sub

    End Class
End Namespace
