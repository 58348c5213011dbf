Namespace DALDTOs
    ''' <summary>
    ''' A row of a lookup table: its key, internal code, short code and text.
    ''' </summary>
    Public Class DTOGenericoPK_Valor

        Public Property PK_ID As Integer
        Public Property PK_Registo As Integer
        Public Property Codigo_Campo As String
        Public Property Valor_Registo As String

        Public Sub New(ByVal PK_ID As Integer, ByVal PK_Registo As Integer, ByVal Codigo_Campo As String, ByVal Valor_Registo As String)
            Me.PK_ID = PK_ID
            Me.PK_Registo = PK_Registo
            Me.Codigo_Campo = Codigo_Campo
            Me.Valor_Registo = Valor_Registo
        End Sub

        ''' <summary>The key under the name some prints use.</summary>
        Public ReadOnly Property Pk_Valor As Integer
            Get
                Return PK_ID
            End Get
        End Property

    End Class
End Namespace
