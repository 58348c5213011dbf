Namespace DALDTOs
    ''' <summary>
    ''' A subject of a second-cycle course's plan with its distribution in the 5th and 6th year (weekly hours and
    ''' distribution row of each), its order, evaluation type and display flags.
    ''' </summary>
    Public Class DTODisciplinasTurmas2Ciclo
        ''' <summary>
        ''' There are no checks here. Each property keeps the value the constructor or a caller
        ''' gives it.
        ''' </summary>
        Public Property FK_Curso As Integer
        Public Property FK_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property Pk_MatrizCurricular As Integer
        ''' <summary>
        ''' Hours are Doubles and allow fractions. Each year's hours and its distribution key are
        ''' set separately with nothing tying them together.
        ''' </summary>
        Public Property CargaHorariaQuiAno As Double
        Public Property Pk_DistribuicaoCurricularQuiAno As Integer
        Public Property CargaHorariaSexAno As Double
        Public Property Pk_DistribuicaoCurricularSexAno As Integer
        Public Property Ordem As Integer
        Public Property FK_TipoAvaliacao As Integer
        Public Property MostraDisciplinaNaPauta As Boolean
        Public Property MostraEmRegistosAvaliacao As Boolean

        ''' <summary>
        ''' There are 13 positional arguments. Hours and keys alternate, and because an Integer key
        ''' widens implicitly to Double, a key of 7 in an hours slot compiles and becomes 7.0. The
        ''' two final Booleans are also swappable without an error.
        ''' </summary>
        Public Sub New(fK_Curso As Integer, fK_Disciplina As Integer, nomeExtenso As String,
                       fK_GrupoOpcaoDisciplinar As Integer, pk_MatrizCurricular As Integer, cargaHorariaQuiAno As Double,
                       pk_DistribuicaoCurricularQuiAno As Integer, cargaHorariaSexAno As Double,
                       pk_DistribuicaoCurricularSexAno As Integer, ordem As Integer, fK_TipoAvaliacao As Integer,
                       mostraDisciplinaNaPauta As Boolean, mostraEmRegistosAvaliacao As Boolean)
            ' The parameter names differ from the properties only in case, so without Me. each
            ' line would assign a parameter to itself.
            Me.FK_Curso = fK_Curso
            Me.FK_Disciplina = fK_Disciplina
            Me.NomeExtenso = nomeExtenso
            Me.FK_GrupoOpcaoDisciplinar = fK_GrupoOpcaoDisciplinar
            Me.Pk_MatrizCurricular = pk_MatrizCurricular
            Me.CargaHorariaQuiAno = cargaHorariaQuiAno
            Me.Pk_DistribuicaoCurricularQuiAno = pk_DistribuicaoCurricularQuiAno
            Me.CargaHorariaSexAno = cargaHorariaSexAno
            Me.Pk_DistribuicaoCurricularSexAno = pk_DistribuicaoCurricularSexAno
            Me.Ordem = ordem
            Me.FK_TipoAvaliacao = fK_TipoAvaliacao
            Me.MostraDisciplinaNaPauta = mostraDisciplinaNaPauta
            Me.MostraEmRegistosAvaliacao = mostraEmRegistosAvaliacao
        End Sub
    End Class
End Namespace
