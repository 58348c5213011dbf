' Links one turma id to the list of DTODisciplinas belonging to it. The constructor stores the
' list reference it is given, so later changes to that list appear through ListOfDisciplinas, and
' Nothing is kept as is.
Namespace DALDTOs
Public Class DtoDisciplinaTurma

    Private _idturma As Integer
    Private _listOfDisciplinas As List(Of DTODisciplinas)


    Public Property IdTurma As Integer
        Get
            Return _idturma
        End Get
        Set(value As Integer)
            _idturma = value
        End Set
    End Property

    Public Property ListOfDisciplinas As List(Of DTODisciplinas)
        Get
            Return _listOfDisciplinas
        End Get
        Set(value As List(Of DTODisciplinas))
            _listOfDisciplinas = value
        End Set
    End Property

    Public Sub New(ByVal idTurma As Integer, ByVal lDisciplinas As List(Of DTODisciplinas))

        _idturma = idTurma
        _listOfDisciplinas = lDisciplinas

    End Sub


End Class
End Namespace
