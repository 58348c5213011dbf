Namespace DALDTOs
''' <summary>
''' One curriculum subject of Angola's second secondary cycle, with a workload and a
''' curriculum-distribution key for each of its DecAno, DecPrimAno and DecSegAno (10ª, 11ª and
''' 12ª classes) columns; the shape of DTODisciplinasTurmasPriCicloSecAngola.
''' </summary>
Public Class DTODisciplinasTurmasSegCicloSecAngola
    ''' <summary>
    ''' Here the properties are spelled Fk_Curso and Fk_Disciplina. Visual Basic ignores case, so
    ''' code that writes FK_Curso, as on the other DTOs, still reaches them.
    ''' </summary>
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer
    ''' <summary>
    ''' Three pairs follow, in the order DecAno, DecPrimAno, DecSegAno. Each pair holds the weekly
    ''' hours as a Double and then the distribution row id as an Integer.
    ''' </summary>
    Public Property CargaHorariaDecAno As Double
    Public Property Pk_DistribuicaoCurricularDecAno As Integer
    Public Property CargaHorariaDecPrimAno As Double
    Public Property Pk_DistribuicaoCurricularDecPrimAno As Integer
    Public Property CargaHorariaDecSegAno As Double
    Public Property Pk_DistribuicaoCurricularDecSegAno As Integer
    Public Property Ordem As Integer
    Public Property FK_TipoAvaliacao As Integer
    Public Property MostraDisciplinaNaPauta As Boolean

    ''' <summary>
    ''' The constructor takes fourteen positional arguments in property order. The last one,
    ''' mostraDisciplinaPauta, fills MostraDisciplinaNaPauta despite its shorter name. An Integer
    ''' passed in an hours slot widens to Double silently, so keep each pair as hours, then row id.
    ''' </summary>
    Public Sub New(fkCurso As Integer, fkDisciplina As Integer, nomeExtenso As String, fkGrupoOpcaoDisciplinar As Integer, pkMatrizCurricular As Integer, cargaHorariaDecAno As Double, pkDistribuicaoCurricularDecAno As Integer, cargaHorariaDecPrimAno As Double, pkDistribuicaoCurricularDecPrimAno As Integer, cargaHorariaDecSegAno As Double, pkDistribuicaoCurricularDecSegAno As Integer, ordem As Integer, fkTipoAvaliacao As Integer, mostraDisciplinaPauta As Boolean)
        ' Values are assigned as given, with no check on hours or ids.
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
        Me.NomeExtenso = nomeExtenso
        Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Pk_MatrizCurricular = pkMatrizCurricular
        Me.CargaHorariaDecAno = cargaHorariaDecAno
        Me.Pk_DistribuicaoCurricularDecAno = pkDistribuicaoCurricularDecAno
        Me.CargaHorariaDecPrimAno = cargaHorariaDecPrimAno
        Me.Pk_DistribuicaoCurricularDecPrimAno = pkDistribuicaoCurricularDecPrimAno
        Me.CargaHorariaDecSegAno = cargaHorariaDecSegAno
        Me.Pk_DistribuicaoCurricularDecSegAno = pkDistribuicaoCurricularDecSegAno
        Me.Ordem = ordem
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
    End Sub

End Class
End Namespace
