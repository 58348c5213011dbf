' Holds one holiday: key, date, name and five Boolean flags for fixed, national and municipal
' status and for cancelling Saturday or Sunday. Properties pass values straight to and from
' private fields. The only constructor takes all eight values and assigns them through the
' properties, so every instance is fully set at creation. No flag is checked against another or
' against the date's weekday.
Namespace DALDTOs
    Public Class DTOFeriado


        ''' <summary>
        ''' Primary key of the holiday row.
        ''' </summary>
        Public Property PK_Feriado() As Integer
            Get
                Return _PK_Feriado
            End Get
            Set(ByVal value As Integer)
                _PK_Feriado = value
            End Set
        End Property
        Private _PK_Feriado As Integer

        ''' <summary>
        ''' Full DateTime; any time-of-day part is kept, so callers matching by day should compare
        ''' the Date component.
        ''' </summary>
        Public Property Data_Feriado() As DateTime
            Get
                Return _Data_Feriado
            End Get
            Set(ByVal value As DateTime)
                _Data_Feriado = value
            End Set
        End Property
        Private _Data_Feriado As DateTime

        Public Property Nome_Feriado() As String
            Get
                Return _Nome_Feriado
            End Get
            Set(ByVal value As String)
                _Nome_Feriado = value
            End Set
        End Property
        Private _Nome_Feriado As String

        ''' <summary>
        ''' Whether the holiday is fixed is only stored here; no other date is worked out from it.
        ''' </summary>
        Public Property Feriado_Fixo() As Boolean
            Get
                Return _Feriado_Fixo
            End Get
            Set(ByVal value As Boolean)
                _Feriado_Fixo = value
            End Set
        End Property
        Private _Feriado_Fixo As Boolean

        ''' <summary>
        ''' National and municipal flags are separate Booleans, so both or neither may be True;
        ''' nothing here prevents that.
        ''' </summary>
        Public Property Feriado_Nacional() As Boolean
            Get
                Return _Feriado_Nacional
            End Get
            Set(ByVal value As Boolean)
                _Feriado_Nacional = value
            End Set
        End Property
        Private _Feriado_Nacional As Boolean


        Public Property Feriado_Municipal() As Boolean
            Get
                Return _Feriado_Municipal
            End Get
            Set(ByVal value As Boolean)
                _Feriado_Municipal = value
            End Set
        End Property
        Private _Feriado_Municipal As Boolean

        ''' <summary>
        ''' The two weekend flags are stored as given; nothing compares them with the weekday of
        ''' Data_Feriado.
        ''' </summary>
        Public Property Anula_Sabado() As Boolean
            Get
                Return _Anula_Sabado
            End Get
            Set(ByVal value As Boolean)
                _Anula_Sabado = value
            End Set
        End Property
        Private _Anula_Sabado As Boolean

        Public Property Anula_Domingo() As Boolean
            Get
                Return _Anula_Domingo
            End Get
            Set(ByVal value As Boolean)
                _Anula_Domingo = value
            End Set
        End Property
        Private _Anula_Domingo As Boolean

        ''' <summary>
        ''' Takes all eight values in property order; with no parameterless constructor, code
        ''' building a holiday must supply each one.
        ''' </summary>
        Public Sub New(PKFeriado As Integer, DataFeriado As DateTime, NomeFeriado As String, FeriadoFixo As Boolean, FeriadoNacional As Boolean, _
                       FeriadoMunicipal As Boolean, AnulaSabado As Boolean, AnulaDomingo As Boolean)
            Me._PK_Feriado = PKFeriado
            Me._Data_Feriado = DataFeriado
            Me._Nome_Feriado = NomeFeriado
            Me._Feriado_Fixo = FeriadoFixo
            Me._Feriado_Nacional = FeriadoNacional
            Me._Feriado_Municipal = FeriadoMunicipal
            Me._Anula_Sabado = AnulaSabado
            Me._Anula_Domingo = AnulaDomingo
        End Sub

    End Class
End Namespace
