' Carries one subject row of a course curriculum, with a workload and a curricular distribution
' key for each of six periods, P0 to P5. It also holds an ordering value, an assessment type and
' the MostraDisciplinaNaPauta flag. The single constructor copies each positional argument into
' the matching property, so callers must supply all twenty values in the declared order.
Imports TalroZo.DALDTOs

Namespace DALDTOs
Public Class DTODisciplinasTurmasPreAngola
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer
    ''' <summary>
    ''' Each period has a pair of values: CargaHorariaPn is a Double, so fractional workloads are
    ''' kept, and Pk_DistribuicaoCurricularPn is its Integer key.
    ''' </summary>
    Public Property CargaHorariaP0 As Double
    Public Property Pk_DistribuicaoCurricularP0 As Integer
    Public Property CargaHorariaP1 As Double
    Public Property Pk_DistribuicaoCurricularP1 As Integer
    Public Property CargaHorariaP2 As Double
    Public Property Pk_DistribuicaoCurricularP2 As Integer
    Public Property CargaHorariaP3 As Double
    Public Property Pk_DistribuicaoCurricularP3 As Integer
    Public Property CargaHorariaP4 As Double
    Public Property Pk_DistribuicaoCurricularP4 As Integer
    Public Property CargaHorariaP5 As Double
    Public Property Pk_DistribuicaoCurricularP5 As Integer
    Public Property Ordem As Integer
    Public Property FK_TipoAvaliacao As Integer
    Public Property MostraDisciplinaNaPauta As Boolean

    ''' <summary>
    ''' Arguments alternate workload and key for each period in turn. Passing a key into a workload
    ''' slot still compiles, because Integer widens to Double, so the order has to be checked by
    ''' hand when editing calls.
    ''' </summary>
    Public Sub New(fkCurso As Integer, fkDisciplina As Integer, nomeExtenso As String, fkGrupoOpcaoDisciplinar As Integer, pkMatrizCurricular As Integer, cargaHorariaP0 As Double, pkDistribuicaoCurricularP0 As Integer, cargaHorariaP1 As Double, pkDistribuicaoCurricularP1 As Integer, cargaHorariaP2 As Double, pkDistribuicaoCurricularP2 As Integer, cargaHorariaP3 As Double, pkDistribuicaoCurricularP3 As Integer, cargaHorariaP4 As Double, pkDistribuicaoCurricularP4 As Integer, cargaHorariaP5 As Double, pkDistribuicaoCurricularP5 As Integer, ordem As Integer, fkTipoAvaliacao As Integer, mostraDisciplinaPauta As Boolean)
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
        Me.NomeExtenso = nomeExtenso
        Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Pk_MatrizCurricular = pkMatrizCurricular
        Me.CargaHorariaP0 = cargaHorariaP0
        Me.Pk_DistribuicaoCurricularP0 = pkDistribuicaoCurricularP0
        Me.CargaHorariaP1 = cargaHorariaP1
        Me.Pk_DistribuicaoCurricularP1 = pkDistribuicaoCurricularP1
        Me.CargaHorariaP2 = cargaHorariaP2
        Me.Pk_DistribuicaoCurricularP2 = pkDistribuicaoCurricularP2
        Me.CargaHorariaP3 = cargaHorariaP3
        Me.Pk_DistribuicaoCurricularP3 = pkDistribuicaoCurricularP3
        Me.CargaHorariaP4 = cargaHorariaP4
        Me.Pk_DistribuicaoCurricularP4 = pkDistribuicaoCurricularP4
        Me.CargaHorariaP5 = cargaHorariaP5
        Me.Pk_DistribuicaoCurricularP5 = pkDistribuicaoCurricularP5
        Me.Ordem = ordem
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
    End Sub

End Class
End Namespace
