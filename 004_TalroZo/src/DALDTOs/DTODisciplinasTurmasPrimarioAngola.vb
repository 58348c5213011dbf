Namespace DALDTOs
    ''' <summary>
    ''' A subject of an Angolan primary course's plan with its distribution in each of the six classes (weekly
    ''' hours and distribution row of classes 1 to 6), its order, evaluation type and whether it shows on the class sheet.
    ''' </summary>
    Public Class DTODisciplinasTurmasPrimarioAngola
        ''' <summary>
        ''' This has the same shape as DTODisciplinasTurmasPre, but with six class levels instead of
        ''' three ages. It has no MostraEmRegistosAvaliacao, so only the class-sheet flag is
        ''' carried.
        ''' </summary>
        Public Property FK_Curso As Integer
        Public Property FK_Disciplina As Integer
        Public Property NomeExtenso As String
        Public Property FK_GrupoOpcaoDisciplinar As Integer
        Public Property Pk_MatrizCurricular As Integer
        ''' <summary>
        ''' There is one pair per class from 1A to 6A: the weekly hours as a Double, then the id of
        ''' that class's distribution row. Pk_MatrizCurricular stays the single plan row for all
        ''' six.
        ''' </summary>
        Public Property CargaHoraria1A As Double
        Public Property Pk_DistribuicaoCurricular1A As Integer
        Public Property CargaHoraria2A As Double
        Public Property Pk_DistribuicaoCurricular2A As Integer
        Public Property CargaHoraria3A As Double
        Public Property Pk_DistribuicaoCurricular3A As Integer
        Public Property CargaHoraria4A As Double
        Public Property Pk_DistribuicaoCurricular4A As Integer
        Public Property CargaHoraria5A As Double
        Public Property Pk_DistribuicaoCurricular5A As Integer
        Public Property CargaHoraria6A As Double
        Public Property Pk_DistribuicaoCurricular6A As Integer
        ''' <summary>
        ''' Ordem and FK_TipoAvaliacao apply to the subject as a whole rather than per class, so one
        ''' value covers all six levels.
        ''' </summary>
        Public Property Ordem As Integer
        Public Property FK_TipoAvaliacao As Integer
        ''' <summary>
        ''' This flag is taken from the last argument, and there is no other constructor, so every
        ''' instance has it set explicitly.
        ''' </summary>
        Public Property MostraDisciplinaNaPauta As Boolean

        ''' <summary>
        ''' The constructor takes twenty positional arguments in property order. Hours and row ids
        ''' alternate from the sixth argument (cargaHoraria1A) to the seventeenth
        ''' (pk_DistribuicaoCurricular6A). An Integer passed where hours belong widens to Double
        ''' silently, so shifting one pair misplaces the values of every later class.
        ''' </summary>
        Public Sub New(fK_Curso As Integer, fK_Disciplina As Integer, nomeExtenso As String,
                       fK_GrupoOpcaoDisciplinar As Integer, pk_MatrizCurricular As Integer, cargaHoraria1A As Double,
                       pk_DistribuicaoCurricular1A As Integer, cargaHoraria2A As Double,
                       pk_DistribuicaoCurricular2A As Integer, cargaHoraria3A As Double,
                       pk_DistribuicaoCurricular3A As Integer, cargaHoraria4A As Double,
                       pk_DistribuicaoCurricular4A As Integer, cargaHoraria5A As Double,
                       pk_DistribuicaoCurricular5A As Integer, cargaHoraria6A As Double,
                       pk_DistribuicaoCurricular6A As Integer, ordem As Integer, fK_TipoAvaliacao As Integer,
                       mostraDisciplinaNaPauta As Boolean)
            ' Each argument is assigned unchanged to the property of the same name. No totals
            ' across the six classes are computed here.
            Me.FK_Curso = fK_Curso
            Me.FK_Disciplina = fK_Disciplina
            Me.NomeExtenso = nomeExtenso
            Me.FK_GrupoOpcaoDisciplinar = fK_GrupoOpcaoDisciplinar
            Me.Pk_MatrizCurricular = pk_MatrizCurricular
            Me.CargaHoraria1A = cargaHoraria1A
            Me.Pk_DistribuicaoCurricular1A = pk_DistribuicaoCurricular1A
            Me.CargaHoraria2A = cargaHoraria2A
            Me.Pk_DistribuicaoCurricular2A = pk_DistribuicaoCurricular2A
            Me.CargaHoraria3A = cargaHoraria3A
            Me.Pk_DistribuicaoCurricular3A = pk_DistribuicaoCurricular3A
            Me.CargaHoraria4A = cargaHoraria4A
            Me.Pk_DistribuicaoCurricular4A = pk_DistribuicaoCurricular4A
            Me.CargaHoraria5A = cargaHoraria5A
            Me.Pk_DistribuicaoCurricular5A = pk_DistribuicaoCurricular5A
            Me.CargaHoraria6A = cargaHoraria6A
            Me.Pk_DistribuicaoCurricular6A = pk_DistribuicaoCurricular6A
            Me.Ordem = ordem
            Me.FK_TipoAvaliacao = fK_TipoAvaliacao
            Me.MostraDisciplinaNaPauta = mostraDisciplinaNaPauta
        End Sub
    End Class
End Namespace
