' Records one evaluation row: PK_TabelaAvaliacaoDesempenho, an Integer Ano_Civil, a String
' Ano_Lectivo, the Avaliacao_Docente flag and a String Nota_Avaliacao. The five-argument
' constructor is the only way to create one, and each property is a direct get or set on its field
' with no range or format checks.
Namespace DALDTOs

    Public Class DTOClassifAvaliacaoDesempenho


        Private _PK_TabelaAvaliacaoDesempenho As Int32
        ''' <summary>
        ''' Integer and Int32 are the same type in VB, so this matches the Int32 AnoCivil in
        ''' DTOAnoLectivoAnoCivil.
        ''' </summary>
        Private _Ano_Civil As Integer
        Private _Ano_Lectivo As String
        Private _Avaliacao_Docente As Boolean
        ''' <summary>
        ''' Held as a String, so a grade may be any text, empty or Nothing, rather than a number.
        ''' </summary>
        Private _Nota_Avaliacao As String


        Public Property PK_TabelaAvaliacaoDesempenho() As Int32
            Get
                Return _PK_TabelaAvaliacaoDesempenho
            End Get
            Set(ByVal value As Int32)
                _PK_TabelaAvaliacaoDesempenho = value
            End Set
        End Property

        Public Property Ano_Civil() As Integer
            Get
                Return _Ano_Civil
            End Get
            Set(ByVal value As Integer)
                _Ano_Civil = value
            End Set
        End Property

        Public Property Ano_Lectivo() As String
            Get
                Return _Ano_Lectivo
            End Get
            Set(ByVal value As String)
                _Ano_Lectivo = value
            End Set
        End Property

        Public Property Avaliacao_Docente() As Boolean
            Get
                Return _Avaliacao_Docente
            End Get
            Set(ByVal value As Boolean)
                _Avaliacao_Docente = value
            End Set
        End Property

        Public Property Nota_Avaliacao() As String
            Get
                Return _Nota_Avaliacao
            End Get
            Set(ByVal value As String)
                _Nota_Avaliacao = value
            End Set
        End Property

        Public Sub New(ByVal PKTabelaAvaliacaoDesempenho As Int32, ByVal AnoCivil As Integer, ByVal AnoLectivo As String, ByVal AvaliacaoDocente As Boolean, ByVal NotaAvaliacao As String)
            ' Unlike the other four values, this one goes through the property setter. The setter
            ' only stores the value, so the result is the same as writing the field directly.
            Me.PK_TabelaAvaliacaoDesempenho = PKTabelaAvaliacaoDesempenho
            Me._Ano_Civil = AnoCivil
            Me._Ano_Lectivo = AnoLectivo
            Me._Avaliacao_Docente = AvaliacaoDocente
            Me._Nota_Avaliacao = NotaAvaliacao
        End Sub
    End Class

End Namespace
