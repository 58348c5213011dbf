' Pairs a row id with a contract type id for a school, both plain Integers with direct getters and
' setters. Both start at 0.
Namespace DALDTOs
    Public Class DTOEscolaTipoContratoME

        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer

        Public Property IdTipoContrato() As Integer
            Get
                Return _IdTipoContrato
            End Get
            Set(ByVal value As Integer)
                _IdTipoContrato = value
            End Set
        End Property
        Private _IdTipoContrato As Integer

        ''' <summary>
        ''' Zeroing both ids marks an instance that has not been loaded yet.
        ''' </summary>
        Public Sub New()
            Id = 0
            IdTipoContrato = 0
        End Sub
    End Class
End Namespace
