' Holds one dispensation record for a staff member: id, a key to a dispensation situation,
' contract hours, total hours, staff id and the situation's text. Properties read and write their
' fields directly. There are two constructors: the empty one sets only the situation text to "",
' while the five-argument one fills the numeric fields and leaves the text untouched.
Namespace DALDTOs
    Public Class DTOSituacaoDispensa
        Public Property Id() As Integer
            Get
                Return _Id
            End Get
            Set(ByVal value As Integer)
                _Id = value
            End Set
        End Property
        Private _Id As Integer

        ''' <summary>
        ''' Key to the situation whose description is kept, when filled, in SituacaoDispensa.
        ''' </summary>
        Public Property Fk_MEDispensaSituacoes() As Integer
            Get
                Return _Fk_MEDispensaSituacoes
            End Get
            Set(ByVal value As Integer)
                _Fk_MEDispensaSituacoes = value
            End Set
        End Property
        Private _Fk_MEDispensaSituacoes As Integer

        ''' <summary>
        ''' Contract and total hours are separate Integers; nothing here checks that one is not
        ''' larger than the other.
        ''' </summary>
        Public Property HorasContrato() As Integer
            Get
                Return _HorasContrato
            End Get
            Set(ByVal value As Integer)
                _HorasContrato = value
            End Set
        End Property
        Private _HorasContrato As Integer

        Public Property HorasTotal() As Integer
            Get
                Return _HorasTotal
            End Get
            Set(ByVal value As Integer)
                _HorasTotal = value
            End Set
        End Property
        Private _HorasTotal As Integer

        Public Property IdFuncionario() As Integer
            Get
                Return _IdFuncionario
            End Get
            Set(ByVal value As Integer)
                _IdFuncionario = value
            End Set
        End Property
        Private _IdFuncionario As Integer


        Public Property SituacaoDispensa() As String
            Get
                Return _SituacaoDispensa
            End Get
            Set(ByVal value As String)
                _SituacaoDispensa = value
            End Set
        End Property
        Private _SituacaoDispensa As String

        ''' <summary>
        ''' Only the text field is set; all Integer fields keep their default 0.
        ''' </summary>
        Public Sub New()
            SituacaoDispensa = ""
        End Sub

        ''' <summary>
        ''' Fills the five numeric fields in parameter order; SituacaoDispensa is not assigned, so
        ''' it stays Nothing unless set later.
        ''' </summary>
        Public Sub New(Id As Integer, Fk_MEDispensaSituacoes As Integer, HorasContrato As Integer, HorasTotal As Integer, IdFuncionario As Integer)

            Me.Id = Id
            Me.Fk_MEDispensaSituacoes = Fk_MEDispensaSituacoes
            Me.HorasContrato = HorasContrato
            Me.HorasTotal = HorasTotal
            Me.IdFuncionario = IdFuncionario
        End Sub
    End Class
End Namespace
