Namespace DALDTOs
    ''' <summary>
    ''' A subject of a first-cycle course's plan with its distribution in each of the four years (weekly hours
    ''' and distribution row of the 1st, 2nd, 3rd and 4th year), its order, evaluation type and display flags.
    ''' </summary>
    Public Class DTODisciplinasTurmas1Ciclo
        ''' <summary>
        ''' Nothing here validates the values. Every property is public and settable, and holds
        ''' exactly what the constructor or a caller assigns.
        ''' </summary>
        Public Property FK_Curso As Integer
        Public Property FK_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property Pk_MatrizCurricular As Integer
        ''' <summary>
        ''' Weekly hours are Doubles, so fractions such as 1.5 are kept. Each year's hours and its
        ''' distribution key are separate properties that the class never links or checks against
        ''' each other.
        ''' </summary>
        Public Property CargaHorariaPriAno As Double
        Public Property Pk_DistribuicaoCurricularPriAno As Integer
        Public Property CargaHorariaSegAno As Double
        Public Property Pk_DistribuicaoCurricularSegAno As Integer
        Public Property CargaHorariaTerAno As Double
        Public Property Pk_DistribuicaoCurricularTerAno As Integer
        Public Property CargaHorariaQuaAno As Double
        Public Property Pk_DistribuicaoCurricularQuaAno As Integer
        Public Property Ordem As Integer
        Public Property FK_TipoAvaliacao As Integer
        Public Property MostraDisciplinaNaPauta As Boolean
        Public Property MostraEmRegistosAvaliacao As Boolean

        ''' <summary>
        ''' There are 17 positional arguments and no parameterless constructor. Hours (Double) and
        ''' distribution keys (Integer) alternate, and Integer widens implicitly to Double. So a key
        ''' of 12 passed into an hours slot still compiles and is stored as 12.0 hours. The two
        ''' closing Boolean flags can also be swapped without an error.
        ''' </summary>
        Public Sub New(fK_Curso As Integer, fK_Disciplina As Integer, nomeExtenso As String,
                       fK_GrupoOpcaoDisciplinar As Integer, pk_MatrizCurricular As Integer, cargaHorariaPriAno As Double,
                       pk_DistribuicaoCurricularPriAno As Integer, cargaHorariaSegAno As Double,
                       pk_DistribuicaoCurricularSegAno As Integer, cargaHorariaTerAno As Double,
                       pk_DistribuicaoCurricularTerAno As Integer, cargaHorariaQuaAno As Double,
                       pk_DistribuicaoCurricularQuaAno As Integer, ordem As Integer, fK_TipoAvaliacao As Integer,
                       mostraDisciplinaNaPauta As Boolean, mostraEmRegistosAvaliacao As Boolean)
            ' The parameters match the properties apart from case, which VB ignores, so Me. on
            ' each line is needed to assign the property instead of the parameter.
            Me.FK_Curso = fK_Curso
            Me.FK_Disciplina = fK_Disciplina
            Me.NomeExtenso = nomeExtenso
            Me.FK_GrupoOpcaoDisciplinar = fK_GrupoOpcaoDisciplinar
            Me.Pk_MatrizCurricular = pk_MatrizCurricular
            Me.CargaHorariaPriAno = cargaHorariaPriAno
            Me.Pk_DistribuicaoCurricularPriAno = pk_DistribuicaoCurricularPriAno
            Me.CargaHorariaSegAno = cargaHorariaSegAno
            Me.Pk_DistribuicaoCurricularSegAno = pk_DistribuicaoCurricularSegAno
            Me.CargaHorariaTerAno = cargaHorariaTerAno
            Me.Pk_DistribuicaoCurricularTerAno = pk_DistribuicaoCurricularTerAno
            Me.CargaHorariaQuaAno = cargaHorariaQuaAno
            Me.Pk_DistribuicaoCurricularQuaAno = pk_DistribuicaoCurricularQuaAno
            Me.Ordem = ordem
            Me.FK_TipoAvaliacao = fK_TipoAvaliacao
            ' The two display flags are independent, so a subject can be shown in one place and
            ' hidden in the other.
            Me.MostraDisciplinaNaPauta = mostraDisciplinaNaPauta
            Me.MostraEmRegistosAvaliacao = mostraEmRegistosAvaliacao
        End Sub
    End Class
End Namespace
