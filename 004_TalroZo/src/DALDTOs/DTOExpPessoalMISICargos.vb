' Carries one cargo entry: a key, the Nao_ECargo flag, code, designation and two hour counts, set
' by a six-argument constructor.
Namespace DALDTOs

    Public Class DTOExpPessoalMISICargos

#Region "Propriedades"

        Public Property PK_CargoSituacao() As Integer

        Public Property Nao_ECargo() As Boolean

        Public Property Codigo_Cargo() As String

        Public Property Designacao_Cargo() As String

        ''' <summary>
        ''' Hours are Integers, so only whole values fit; a caller holding fractional hours must
        ''' convert them before construction.
        ''' </summary>
        Public Property Horas_Cargo() As Integer

        Public Property HorasReducao_CL() As Integer

#End Region

#Region "Construtor"

        Public Sub New(ByVal PKCargoSituacao As Integer, ByVal NaoECargo As Boolean, ByVal CodigoCargo As String, ByVal DesignacaoCargo As String, _
                       ByVal HorasCargo As Integer, ByVal HorasReducaoCL As Integer)

            PK_CargoSituacao = PKCargoSituacao
            Nao_ECargo = NaoECargo
            Codigo_Cargo = CodigoCargo
            Designacao_Cargo = DesignacaoCargo
            Horas_Cargo = HorasCargo
            HorasReducao_CL = HorasReducaoCL

        End Sub

#End Region

    End Class

End Namespace
