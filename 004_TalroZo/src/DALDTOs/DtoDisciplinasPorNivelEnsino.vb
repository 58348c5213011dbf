' Describes a discipline at a given teaching level, with its name, sigla and list of domains, and
' exposes the number of domains as text. That count is not stored. NumeroDeProgramas recomputes it
' from ListaDominios on each read, so assigning or changing the list is seen at once.
Namespace DALDTOs
Public Class DtoDisciplinasPorNivelEnsino

    Private _idDisciplina As Integer
    Private _idNivelEnsino As Integer
    Private _nomeDisciplina As String
    Private _siglaDisciplina As String
    Private _listaDominios As List(Of DtoDominiosPorDisciplinasNivelEnsino)

    Property IdDisciplina As Integer
        Get
            Return _idDisciplina
        End Get
        Set(value As Integer)
            _idDisciplina = value
        End Set
    End Property

    Property IdNivelEnsino As Integer
        Get
            Return _idNivelEnsino
        End Get
        Set(value As Integer)
            _idNivelEnsino = value
        End Set
    End Property

    Property NomeDisciplina As String
        Get
            Return _nomeDisciplina
        End Get
        Set(value As String)
            _nomeDisciplina = value
        End Set
    End Property

    Property SiglaDisciplina As String
        Get
            Return _siglaDisciplina
        End Get
        Set(value As String)
            _siglaDisciplina = value
        End Set
    End Property

    ''' <summary>
    ''' Converts ProgramasCount with ToString, so a list of 3 domains gives "3"; callers needing a
    ''' number must parse it back.
    ''' </summary>
    ReadOnly Property NumeroDeProgramas As String
        Get
            Return ProgramasCount().ToString
        End Get
    End Property
    ''' <summary>
    ''' Holds the caller's list reference, so items added to it or removed from it later change the
    ''' next NumeroDeProgramas read.
    ''' </summary>
    Property ListaDominios As List(Of DtoDominiosPorDisciplinasNivelEnsino)
        Get
            Return _listaDominios
        End Get
        Set(value As List(Of DtoDominiosPorDisciplinasNivelEnsino))
            _listaDominios = value
        End Set
    End Property

    ''' <summary>
    ''' The constructor never sets ListaDominios. Until it is assigned, NumeroDeProgramas gives
    ''' "0", as it does for an empty list.
    ''' </summary>
    Private Function ProgramasCount() As Integer
        Return If(_listaDominios Is Nothing, 0, _listaDominios.Count)
    End Function

    ''' <summary>
    ''' The last argument, sigla, fills SiglaDisciplina.
    ''' </summary>
    Public Sub New(ByVal idDisciplina As Integer, ByVal idNivelEnsino As Integer,
                   ByVal nomeDisciplina As String, ByVal sigla As String)
        _idDisciplina = idDisciplina
        _idNivelEnsino = idNivelEnsino
        _nomeDisciplina = nomeDisciplina
        _siglaDisciplina = sigla

    End Sub

End Class
End Namespace
