' Carries one curriculum discipline as a plain data object: course, discipline and option-group
' keys, a display name, ordering and evaluation settings, and three hour-load and distribution-key
' pairs suffixed SetAno, OitAno and NonAno. The single constructor copies its fifteen arguments
' into the matching properties one-to-one, and every property stays writable afterwards. Nothing
' here validates or computes values.
Namespace DALDTOs
Public Class DTODisciplinasTurmas3Ciclo
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer
    Public Property CargaHorariaSetAno As Double
    Public Property Pk_DistribuicaoCurricularSetAno As Integer
    Public Property CargaHorariaOitAno As Double
    Public Property Pk_DistribuicaoCurricularOitAno As Integer
    Public Property CargaHorariaNonAno As Double
    Public Property Pk_DistribuicaoCurricularNonAno As Integer
    Public Property Ordem As Integer
    Public Property FK_TipoAvaliacao As Integer
    Public Property MostraDisciplinaNaPauta As Boolean
    ''' <summary>
    ''' The only constructor always assigns this from its last argument, so the True initializer
    ''' never survives construction.
    ''' </summary>
    Public Property MostraEmRegistosAvaliacao As Boolean = True

    ''' <summary>
    ''' Here fkTipoAvaliacao comes before mostraDisciplinaPauta, the reverse of
    ''' DTODisciplinasTurmasCEF, so argument lists cannot be copied position-for-position between
    ''' the two classes.
    ''' </summary>
    Public Sub New(ByVal fkCurso As Integer, _
                   ByVal fkDisciplina As Integer, _
                   ByVal nomeExtenso As String, _
                   ByVal fkGrupoOpcaoDisciplinar As Integer, _
                   ByVal pkMatrizCurricular As Integer, _
                   ByVal cargaHorariaSetAno As Double, _
                   ByVal pkDistribuicaoCurricularSetAno As Integer, _
                   ByVal cargaHorariaOitAno As Double, _
                   ByVal pkDistribuicaoCurricularOitAno As Integer, _
                   ByVal cargaHorariaNonAno As Double, _
                   ByVal pkDistribuicaoCurricularNonAno As Integer, _
                   ByVal ordem As Integer, _
                   ByVal fkTipoAvaliacao As Integer, _
                   ByVal mostraDisciplinaPauta As Boolean, _
                   ByVal mostraEmRegistosAvaliacao As Boolean)
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
        ' Me. is what makes this reach the property: Visual Basic names are case-insensitive, so
        ' the parameter nomeExtenso shadows NomeExtenso; the same holds for the load lines and
        ' Ordem below.
        Me.NomeExtenso = nomeExtenso
        Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Pk_MatrizCurricular = pkMatrizCurricular
        Me.CargaHorariaSetAno = cargaHorariaSetAno
        Me.Pk_DistribuicaoCurricularSetAno = pkDistribuicaoCurricularSetAno
        Me.CargaHorariaOitAno = cargaHorariaOitAno
        Me.Pk_DistribuicaoCurricularOitAno = pkDistribuicaoCurricularOitAno
        Me.CargaHorariaNonAno = cargaHorariaNonAno
        Me.Pk_DistribuicaoCurricularNonAno = pkDistribuicaoCurricularNonAno
        Me.Ordem = ordem
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
        Me.MostraEmRegistosAvaliacao = mostraEmRegistosAvaliacao
    End Sub
End Class
End Namespace
