' Carries one subject row of a course curriculum, with a workload and a curricular distribution
' key for each of three school years. It also holds an ordering value, an assessment type and the
' MostraDisciplinaNaPauta flag. The constructor copies fourteen positional arguments straight into
' the properties.
Imports TalroZo.DALDTOs

Namespace DALDTOs
Public Class DTODisciplinasTurmasPriCicloSecAngola
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer
    ''' <summary>
    ''' The SetAno, OitAno and NonAno pairs each hold a Double workload and its Integer distribution
    ''' key.
    ''' </summary>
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
    ''' Each year's workload comes before its key. A swapped Integer still compiles into a Double
    ''' slot, so argument order must be kept by hand.
    ''' </summary>
    Public Sub New(fkCurso As Integer, fkDisciplina As Integer, nomeExtenso As String, fkGrupoOpcaoDisciplinar As Integer, pkMatrizCurricular As Integer, cargaHorariaSetAno As Double, pkDistribuicaoCurricularSetAno As Integer, cargaHorariaOitAno As Double, pkDistribuicaoCurricularOitAno As Integer, cargaHorariaNonAno As Double, pkDistribuicaoCurricularNonAno As Integer, ordem As Integer, fkTipoAvaliacao As Integer, mostraDisciplinaPauta As Boolean)
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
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
    End Sub

End Class
End Namespace
