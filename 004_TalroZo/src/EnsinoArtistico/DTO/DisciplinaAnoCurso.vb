' Data holder for a subject within a curricular distribution, filled through its constructor.
Namespace EnsinoArtistico.DTO
Public Class DisciplinaAnoCurso

    Public Property PK_Disciplina() As Integer
    Public Property PK_DistribuicaoCurricular() As Integer
    Public Property Nome() As String
    Public Property FK_GrupoOpcaoDisciplinar() As Integer
    Public Property Fk_TipoDisciplina As Integer

    ''' <summary>
    ''' The constructor does not set this, so it stays 0 until a caller assigns it.
    ''' </summary>
    Public Property GrauToSave As Integer

    ''' <summary>
    ''' Me. is required here because VB names are case-insensitive, so the parameter nome hides the
    ''' property Nome.
    ''' </summary>
    Public Sub New(ByVal pkDisciplina As Integer, ByVal pkDistribuicaoCurricular As Integer, ByVal nome As String, ByVal fkGrupoOpcaoDisciplinar As Integer, ByVal fkTipoDisciplina As Integer)
        Me.PK_Disciplina = pkDisciplina
        Me.PK_DistribuicaoCurricular = pkDistribuicaoCurricular
        Me.Nome = nome
        Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Fk_TipoDisciplina = fkTipoDisciplina
    End Sub

End Class
End Namespace
