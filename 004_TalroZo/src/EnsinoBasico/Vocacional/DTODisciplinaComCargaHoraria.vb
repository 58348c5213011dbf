' Holds one discipline's place in a course's curriculum matrix: its keys, display order, flags,
' component labels and hour load for each of three years. The constructor fills every property at
' once, and CargaHorariaTotal derives the combined load from the three yearly values.
Namespace EnsinoBasico.Vocacional
Public Class DTODisciplinaComCargaHoraria

#Region "Public Properties"
        Public Property PK_Curso As Integer
        Public Property PK_Disciplina As Integer
        Public Property NomeDisciplina As String
        Public Property PK_GrupoOpcaoDisciplinar As Integer
        Public Property PK_MatrizCurricular As Integer
        Public Property CargaHoraria1Ano As Double
        Public Property CargaHoraria2Ano As Double
        Public Property Ordem As Integer
        Public Property MostraDisciplinaNaPauta As Boolean
        Public Property CargaHoraria3Ano As Double
        Public Property FK_TipoAvaliacao As Integer
        Public Property Componente As String
        Public Property SubComponente As String
#End Region

#Region "Public Functions"
    ''' <summary>
    ''' Adds the three yearly hour loads, with a year that has no load counting as zero; for example
    ''' 90, 60 and 0 give 150. The sum is floating-point, so fractional hours are kept.
    ''' </summary>
    Public Function CargaHorariaTotal() As Double
        Return (New Double() {CargaHoraria1Ano, CargaHoraria2Ano, CargaHoraria3Ano}).Sum()
    End Function
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Sets every property from the matching argument; the class declares no parameterless
    ''' constructor.
    ''' </summary>
    Public Sub New(ByVal fkCurso As Integer, ByVal fkDisciplina As Integer, ByVal nomeExtenso As String, ByVal fkGrupoOpcaoDisciplinar As Integer, ByVal pkMatrizCurricular As Integer, ByVal cargaHoraria1Ano As Double, ByVal cargaHoraria2Ano As Double, ByVal ordem As Integer, ByVal mostraDisciplinaPauta As Boolean, ByVal cargaHoraria3Ano As Double, ByVal fkTipoAvaliacao As Integer, ByVal componente As String, ByVal subComponente As String)
        Me.PK_Curso = fkCurso
        Me.PK_Disciplina = fkDisciplina
        Me.NomeDisciplina = nomeExtenso
        Me.PK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.PK_MatrizCurricular = pkMatrizCurricular
        ' Visual Basic names ignore case, so this parameter hides the property of the same name;
        ' Me. makes the assignment reach the property instead of the parameter.
        Me.CargaHoraria1Ano = cargaHoraria1Ano
        Me.CargaHoraria2Ano = cargaHoraria2Ano
        Me.Ordem = ordem
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
        Me.CargaHoraria3Ano = cargaHoraria3Ano
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.Componente = componente
        Me.SubComponente = subComponente
    End Sub
#End Region
End Class
End Namespace
