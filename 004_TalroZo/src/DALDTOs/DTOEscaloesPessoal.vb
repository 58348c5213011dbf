' Carries one Escalao row for a person: its own key, the Escalao key and name, Anos, Indice,
' Vencimento, two dates and Posicao_Remuneratoria, all stored as given by the nine-argument
' constructor.
Namespace DALDTOs

    Public Class DTOEscaloesPessoal

#Region "Properties"

        Public Property PK_PessoalEscalao() As Integer

        Public Property FK_Escalao() As Integer

        Public Property Escalao() As String

        Public Property Anos() As Integer

        Public Property Indice() As Integer

        Public Property Vencimento() As Double

        ''' <summary>
        ''' Both dates are plain strings that are never parsed here. Their format, and whether
        ''' DataAlteracao and DataMudanca sort correctly, depends entirely on what the caller
        ''' supplies.
        ''' </summary>
        Public Property DataAlteracao() As String

        Public Property DataMudanca() As String

        Public Property Posicao_Remuneratoria() As String

        Public Sub New(ByVal PKPessoalEscalao As Integer, ByVal FKEscalao As Integer, ByVal NomeEscalao As String, _
                       ByVal AnosEscalao As Integer, ByVal IndiceEscalao As Integer, ByVal VencimentoEscalao As Double, _
                       ByVal DataAlteracaoEscalao As String, ByVal DataMudancaEscalao As String, ByVal PosicaoRemuneratoria As String)

            PK_PessoalEscalao = PKPessoalEscalao
            FK_Escalao = FKEscalao
            Escalao = NomeEscalao
            Anos = AnosEscalao
            Indice = IndiceEscalao
            Vencimento = VencimentoEscalao
            DataAlteracao = DataAlteracaoEscalao
            DataMudanca = DataMudancaEscalao
            Posicao_Remuneratoria = PosicaoRemuneratoria

        End Sub

#End Region

    End Class

End Namespace
