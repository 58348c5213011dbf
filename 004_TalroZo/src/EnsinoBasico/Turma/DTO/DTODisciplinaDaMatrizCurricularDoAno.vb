' Plain property containers for curriculum data. They hold a discipline's place in a year's
' curricular matrix with its workload, a class's matrix and offer links for one discipline and
' turn, and a discipline summary keyed by option group.
Namespace EnsinoBasico.TurmaDTO
Public Class DisciplinaDaMatrizCurricularDoAno

    Public Property PK_DistribuicaoCurricular() As Integer
    Public Property PK_MatrizCurricular() As Integer
    Public Property PK_Disciplina() As Integer
    Public Property PK_OfertaGrupoOpcaoDisciplinar() As Integer
    ''' <summary>
    ''' Double lets the workload hold fractional hours.
    ''' </summary>
    Public Property CargaHoraria() As Double
End Class

Public Class MatrizOfertaCurricularDaTurma
    Public Property PK_MatrizCurricular() As Integer
    Public Property PK_OfertaCurricular() As Integer
    Public Property PK_OfertaTurno() As Integer
    Public Property PK_Disciplina() As Integer
    Public Property PK_GrupoOpcaoDisciplinar() As Integer
    Public Property NumeroTurno() As Integer
End Class

Public Class DisciplinaSimples
    Public Property PK_Disciplina() As Integer
    Public Property Disciplina() As String
    Public Property PK_GrupoOpcaoDisciplinar() As Integer
    ''' <summary>
    ''' Maps an integer key to an integer value for the discipline's turn offers.
    ''' </summary>
    Public Property PKs_OfertaTurno() As Dictionary(Of Integer, Integer)
End Class
End Namespace
