' Holds one aggregated row of transported students as four integers: Ciclo, Modalidade,
' LocalOrigem and TotalAlunos. All values come in through the constructor and are kept exactly as
' given.
Namespace DALDTOsSASE
Public Class DTOAlunosTransportados

    Private _Ciclo As Integer
    Private _Modalidade As Integer

    Private _LocalOrigem As Integer
    ''' <summary>
    ''' TotalAlunos is stored as passed; nothing here sums it from other rows or checks it against
    ''' the other three values.
    ''' </summary>
    Private _TotalAlunos As Integer

    Public Property Ciclo() As Integer
        Get
            Return _Ciclo
        End Get

        Set(ByVal value As Integer)
            _Ciclo = value
        End Set
    End Property

    Public Property Modalidade() As Integer
        Get
            Return _Modalidade
        End Get

        Set(ByVal value As Integer)
            _Modalidade = value
        End Set
    End Property


    Public Property LocalOrigem() As Integer
        Get
            Return _LocalOrigem
        End Get

        Set(ByVal value As Integer)
            _LocalOrigem = value
        End Set
    End Property

    Public Property TotalAlunos() As Integer
        Get
            Return _TotalAlunos
        End Get

        Set(ByVal value As Integer)
            _TotalAlunos = value
        End Set
    End Property

    ''' <summary>
    ''' Argument order is ciclo, modalidade, origin, total; since all four are Integer, swapping two
    ''' of them at a call site compiles silently.
    ''' </summary>
    Public Sub New(ByVal ciclo As Integer, ByVal modalidade As Integer, ByVal lLocalOrigem As Integer, ByVal totalAlunos As Integer)
        _Ciclo = ciclo
        _Modalidade = modalidade
        _LocalOrigem = lLocalOrigem
        _TotalAlunos = totalAlunos
    End Sub

End Class
End Namespace
