Namespace DALDTOs
    ''' <summary>
    ''' An optional (or citizenship) subject of a course's plan with its distribution: the plan row, the
    ''' distribution row, its order, evaluation type and weekly hours, and whether it shows on the class sheet
    ''' and in the evaluation records.
    ''' </summary>
    Public Class DTODisciplinasTurmasOpt
        Public Property FK_Curso As Integer
        Public Property FK_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property Pk_MatrizCurricular As Integer
        Public Property Pk_DistribuicaoCurricular As Integer
        Public Property Ordem As Integer
        Public Property FK_TipoAvaliacao As Integer
        Public Property MostraDisciplinaNaPauta As Boolean
        Public Property CargaHoraria As Double
        Public Property MostraEmRegistosAvaliacao As Boolean

        Public Sub New(fkCurso As Integer, fkDisciplina As Integer, nomeExtenso As String, fkGrupoOpcaoDisciplinar As Integer,
                       pkMatrizCurricular As Integer, pkDistribuicaoCurricular As Integer, ordem As Integer, fkTipoAvaliacao As Integer,
                       mostraDisciplinaNaPauta As Boolean, cargaHoraria As Double, mostraEmRegistosAvaliacao As Boolean)
            Me.FK_Curso = fkCurso
            Me.FK_Disciplina = fkDisciplina
            Me.NomeExtenso = nomeExtenso
            Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.Pk_MatrizCurricular = pkMatrizCurricular
            Me.Pk_DistribuicaoCurricular = pkDistribuicaoCurricular
            Me.Ordem = ordem
            Me.FK_TipoAvaliacao = fkTipoAvaliacao
            Me.MostraDisciplinaNaPauta = mostraDisciplinaNaPauta
            Me.CargaHoraria = cargaHoraria
            Me.MostraEmRegistosAvaliacao = mostraEmRegistosAvaliacao
        End Sub
    End Class
End Namespace
