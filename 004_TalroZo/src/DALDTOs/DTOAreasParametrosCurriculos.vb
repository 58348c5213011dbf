Imports MilaLia.Core.Shared

Namespace DALDTOs
''' <summary>
''' An assessment area (domain) of a curriculum, under which the assessment parameters are grouped,
''' with the application whose table it came from.
''' </summary>
Public Class DTOAreasParametrosCurriculos

    Public Property Pk_AreaParametroCurriculoDisciplina As Integer
    Public Property Codigo As String
    Public Property AbreviaturaArea As String
    Public Property DescricaoArea As String
    Public Property Fk_NivelEnsino As Integer
    Public Property AnoLectivoAreaParametro As Integer
    Public Property OrdemArea As Integer
    Public Property AppItem As AppItem

    ''' <summary>
    ''' Fills this instance and returns it, so that it can be built in one expression.
    ''' </summary>
    Public Function NewDTO(pkArea As Integer, codigo As String, abreviaturaArea As String, descricaoArea As String, fkNivelEnsino As Integer, anoLectivoArea As Integer, ordemArea As Integer, app As AppItem) As DTOAreasParametrosCurriculos
        Me.Pk_AreaParametroCurriculoDisciplina = pkArea
        Me.Codigo = codigo
        Me.AbreviaturaArea = abreviaturaArea
        Me.DescricaoArea = descricaoArea
        Me.Fk_NivelEnsino = fkNivelEnsino
        Me.AnoLectivoAreaParametro = anoLectivoArea
        Me.OrdemArea = ordemArea
        Me.AppItem = app
        Return Me
    End Function

End Class
End Namespace
