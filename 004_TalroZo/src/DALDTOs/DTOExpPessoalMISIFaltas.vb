' Carries one Tipo_Falta line: key, type, Cedula_Medica and Servico_Saude texts, day and Tempos
' counts, and observations, set by a seven-argument constructor.
Namespace DALDTOs

    Public Class DTOExpPessoalMISIFaltas

#Region "Propriedades"

        Public Property PK_TipoFalta() As Integer

        Public Property Tipo_Falta() As String

        Public Property Cedula_Medica() As String

        Public Property Servico_Saude() As String

        ''' <summary>
        ''' Numero_Dias and Numero_Tempos are stored separately with no link. A line can carry days,
        ''' Tempos, both or neither, and zero or negative values are accepted.
        ''' </summary>
        Public Property Numero_Dias() As Integer

        Public Property Numero_Tempos() As Integer

        ''' <summary>
        ''' _Observacoes keeps its leading underscore in the public name, so callers read it as
        ''' obj._Observacoes.
        ''' </summary>
        Public Property _Observacoes() As String

#End Region

#Region "Construtor"

        Public Sub New(ByVal PKTipoFalta As Integer, ByVal TipoFalta As String, ByVal CedulaMedica As String, ByVal ServicoSaude As String, _
                       ByVal NumeroDias As Integer, ByVal NumeroTempos As Integer, ByVal Observacoes As String)

            PK_TipoFalta = PKTipoFalta
            Tipo_Falta = TipoFalta
            Cedula_Medica = CedulaMedica
            Servico_Saude = ServicoSaude
            Numero_Dias = NumeroDias
            Numero_Tempos = NumeroTempos
            _Observacoes = Observacoes

        End Sub

#End Region

    End Class

End Namespace
