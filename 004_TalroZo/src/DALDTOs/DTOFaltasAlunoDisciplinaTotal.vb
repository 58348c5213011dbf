' Pairs an absence-type id and its description with the total count for that type. The constructor
' sets all three values at once, and they are exposed as plain read/write properties.
Namespace DALDTOs
    Public Class DTOFaltasAlunoDisciplinaTotal

        Private _IDTipoFalta As Integer
        Private _TipoFalta As String
        Private _TotalFaltas As Integer

        Public Property IDTipoFalta() As Integer
            Get
                Return _IDTipoFalta
            End Get
            Set(ByVal value As Integer)
                _IDTipoFalta = value
            End Set
        End Property

        Public Property TipoFalta() As String
            Get
                Return _TipoFalta
            End Get
            Set(ByVal value As String)
                _TipoFalta = value
            End Set
        End Property

        Public Property TotalFaltas() As Integer
            Get
                Return _TotalFaltas
            End Get
            Set(ByVal value As Integer)
                _TotalFaltas = value
            End Set
        End Property

        ''' <summary>
        ''' Arguments map in order to IDTipoFalta, TipoFalta and TotalFaltas; the total is an
        ''' Integer, unlike the Double counts used in DTOFaltasAlunoDirectorTurma.
        ''' </summary>
        Public Sub New(ByVal PKTipoFalta As Integer, ByVal DescricaoFalta As String, ByVal Total As Integer)
            _IDTipoFalta = PKTipoFalta
            _TipoFalta = DescricaoFalta
            _TotalFaltas = Total
        End Sub

    End Class
End Namespace
