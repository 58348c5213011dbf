' Describes one evaluation parameter of a curriculum discipline: its key, the curricular matrix
' and course-offering number it belongs to, its text, its area and domain name, its school year
' and its display order. It also carries a list of available years and an AppItem. The constructor
' sets only the first eight values, so the list and App are filled afterwards by whoever builds
' the object.
Imports MilaLia.Core.Shared

Namespace DALDTOs
Public Class DTOParametroCurriculoDisciplina

    Public Property PK_ParametroCurriculoDisciplina As Integer
    Public Property FK_MatrizCurricular As Integer
    Public Property NumeroOfertaCurso As Integer
    Public Property Parametro As String
    Public Property FK_AreaParametroCurriculoDisciplina As Integer
    Public Property Nome_Dominio As String
    Public Property AnoLectivo_Parametro As Integer
    Public Property OrdemParametro As Integer
    ''' <summary>
    ''' The list starts out empty rather than Nothing, so code can add to it or iterate it right
    ''' after construction. The constructor never touches it.
    ''' </summary>
    Public Property AnosDisponiveis As List(Of EnsinoBasico.ParametroAvaliacao.DTOParametroAvaliacao.AnoDisponivel) = New List(Of EnsinoBasico.ParametroAvaliacao.DTOParametroAvaliacao.AnoDisponivel)()

    ''' <summary>
    ''' App is not a constructor parameter, so it keeps its default until it is assigned.
    ''' </summary>
    Public Property App As AppItem

    Public Sub New(ByVal PKParametroCurriculoDisciplina As Integer,
                   ByVal FKMatrizCurricular As Integer,
                   ByVal NumeroOfertaCurso As Integer,
                   ByVal DescricaoParametro As String,
                   ByVal FKAreaParametroCurriculoDisciplina As Integer,
                   ByVal NomeDominio As String,
                   ByVal AnoLectivoParametro As Integer,
                   ByVal ordem As Integer)

        PK_ParametroCurriculoDisciplina = PKParametroCurriculoDisciplina
        FK_MatrizCurricular = FKMatrizCurricular
        ' Me. is needed because this parameter has exactly the same name as the property. Without
        ' it the line would assign the parameter to itself.
        Me.NumeroOfertaCurso = NumeroOfertaCurso
        Parametro = DescricaoParametro
        FK_AreaParametroCurriculoDisciplina = FKAreaParametroCurriculoDisciplina
        Nome_Dominio = NomeDominio
        AnoLectivo_Parametro = AnoLectivoParametro
        OrdemParametro = ordem

    End Sub

End Class
End Namespace
