Namespace DALDTOs
    ''' <summary>
    ''' A subject of a pre-school course's plan with its distribution at ages 3, 4 and 5 (weekly hours and
    ''' distribution row of each), its order, evaluation type and display flags.
    ''' </summary>
    Public Class DTODisciplinasTurmasPre
        ''' <summary>
        ''' FK_Curso and FK_Disciplina name the course and subject that the plan row belongs to.
        ''' Pk_MatrizCurricular is that plan row, shared by all three ages, while each age has its
        ''' own distribution row below.
        ''' </summary>
        Public Property FK_Curso As Integer
        Public Property FK_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property Pk_MatrizCurricular As Integer
        ''' <summary>
        ''' Hours and distribution row come in one pair per age: P3, P4 and P5. Hours are a Double,
        ''' so a value such as 1.5 keeps its fraction. Each pair is stored as given, with no check
        ''' between its hours and its row id.
        ''' </summary>
        Public Property CargaHorariaP3 As Double
        Public Property Pk_DistribuicaoCurricularP3 As Integer
        Public Property CargaHorariaP4 As Double
        Public Property Pk_DistribuicaoCurricularP4 As Integer
        Public Property CargaHorariaP5 As Double
        Public Property Pk_DistribuicaoCurricularP5 As Integer
        Public Property Ordem As Integer
        Public Property FK_TipoAvaliacao As Integer
        Public Property MostraDisciplinaNaPauta As Boolean
        Public Property MostraEmRegistosAvaliacao As Boolean

        ''' <summary>
        ''' Arguments are positional and follow the property order. An Integer row id passed in an
        ''' hours slot widens to Double without complaint, so each age's pair must stay hours first,
        ''' then row id.
        ''' </summary>
        Public Sub New(fK_Curso As Integer, fK_Disciplina As Integer, nomeExtenso As String,
                       fK_GrupoOpcaoDisciplinar As Integer, pk_MatrizCurricular As Integer, cargaHorariaP3 As Double,
                       pk_DistribuicaoCurricularP3 As Integer, cargaHorariaP4 As Double,
                       pk_DistribuicaoCurricularP4 As Integer, cargaHorariaP5 As Double,
                       pk_DistribuicaoCurricularP5 As Integer, ordem As Integer, fK_TipoAvaliacao As Integer,
                       mostraDisciplinaNaPauta As Boolean, mostraEmRegistosAvaliacao As Boolean)
            ' Every argument goes straight into its property, so zero ids and empty names pass
            ' through unchanged.
            Me.FK_Curso = fK_Curso
            Me.FK_Disciplina = fK_Disciplina
            Me.NomeExtenso = nomeExtenso
            Me.FK_GrupoOpcaoDisciplinar = fK_GrupoOpcaoDisciplinar
            Me.Pk_MatrizCurricular = pk_MatrizCurricular
            Me.CargaHorariaP3 = cargaHorariaP3
            Me.Pk_DistribuicaoCurricularP3 = pk_DistribuicaoCurricularP3
            Me.CargaHorariaP4 = cargaHorariaP4
            Me.Pk_DistribuicaoCurricularP4 = pk_DistribuicaoCurricularP4
            Me.CargaHorariaP5 = cargaHorariaP5
            Me.Pk_DistribuicaoCurricularP5 = pk_DistribuicaoCurricularP5
            Me.Ordem = ordem
            Me.FK_TipoAvaliacao = fK_TipoAvaliacao
            Me.MostraDisciplinaNaPauta = mostraDisciplinaNaPauta
            Me.MostraEmRegistosAvaliacao = mostraEmRegistosAvaliacao
        End Sub
    End Class
End Namespace
