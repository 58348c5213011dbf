' Carries PK_CargoSitucaoPD, CodCargo and CargoSituacao in private fields behind plain properties,
' plus three public auto-properties whose names start with an underscore. The six-argument
' constructor is the only constructor, so every value is supplied at creation and can later be
' overwritten through the properties.
Namespace DALDTOs
    Public Class DTOCargosDocente
        Private _PK_CargoSitucaoPD As Int32
        Private _CodCargo As String
        Private _CargoSituacao As String
        ''' <summary>
        ''' These three are auto-properties, not fields. The compiler creates their hidden storage,
        ''' they are public under these underscore names, and the constructor assigns them through
        ''' the properties.
        ''' </summary>
        Public Property _DescricaoEscola As String
        Public Property _RegistoManual As Boolean
        Public Property _RegistoApagado As Boolean
        Public Property PKCargoSitucaoPD() As Int32
            Get
                Return Me._PK_CargoSitucaoPD
            End Get
            Set(ByVal value As Int32)
                Me._PK_CargoSitucaoPD = value

            End Set
        End Property
        Public Property CodCargo() As String
            Get
                Return Me._CodCargo
            End Get
            Set(ByVal value As String)
                Me._CodCargo = value

            End Set
        End Property
        Public Property CargoSituacao() As String
            Get
                Return Me._CargoSituacao
            End Get
            Set(ByVal value As String)
                Me._CargoSituacao = value

            End Set
        End Property

        Public Sub New(ByVal PKCargoSitucaoPD As Int32, ByVal CodigoCargo As String, ByVal NomeCargoSituacao As String, ByVal DescricaoEscola As String, ByVal RegistoManual As Boolean, ByVal RegistoApagado As Boolean)
            Me._PK_CargoSitucaoPD = PKCargoSitucaoPD
            Me._CodCargo = CodigoCargo
            Me._CargoSituacao = NomeCargoSituacao
            Me._DescricaoEscola = DescricaoEscola
            Me._RegistoManual = RegistoManual
            Me._RegistoApagado = RegistoApagado
        End Sub

    End Class
End Namespace
