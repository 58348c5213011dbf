' Carries one curriculum discipline as a plain data object: course, discipline and option-group
' keys, a display name, a total load, two per-year load and distribution-key pairs suffixed 1Ano
' and 2Ano, and ordering, evaluation and component settings. The single constructor copies its
' fifteen arguments straight into the matching properties. Nothing here checks or derives any
' value.
Namespace DALDTOs
Public Class DTODisciplinasTurmasCEF
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    ''' <summary>
    ''' The constructor stores this as given, so nothing here makes it equal CargaHoraria1Ano plus
    ''' CargaHoraria2Ano.
    ''' </summary>
    Public Property CargaHorariaTotal As Double
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer
    Public Property CargaHoraria1Ano As Double
    Public Property Pk_DistribuicaoCurricular1Ano As Integer
    Public Property CargaHoraria2Ano As Double
    Public Property Pk_DistribuicaoCurricular2Ano As Integer
    Public Property Ordem As Integer
    Public Property MostraDisciplinaNaPauta As Boolean
    Public Property FK_TipoAvaliacao As Integer
    Public Property Componente As String
    ''' <summary>
    ''' The only constructor always overwrites this from its last argument, so the True initializer
    ''' never survives construction.
    ''' </summary>
    Public Property MostraEmRegistosAvaliacao As Boolean = True
    ''' <summary>
    ''' Unlike the other two DTODisciplinasTurmas classes, mostraDisciplinaPauta comes before
    ''' fkTipoAvaliacao here, and componente is an extra argument, so calls are not interchangeable.
    ''' </summary>
    Public Sub New(ByVal fkCurso As Integer, _
                   ByVal fkDisciplina As Integer, _
                   ByVal nomeExtenso As String, _
                   ByVal cargaHorariaTotal As Double, _
                   ByVal fkGrupoOpcaoDisciplinar As Integer, _
                   ByVal pkMatrizCurricular As Integer, _
                   ByVal cargaHoraria1Ano As Double, _
                   ByVal pkDistribuicaoCurricular1Ano As Integer, _
                   ByVal cargaHoraria2Ano As Double, _
                   ByVal pkDistribuicaoCurricular2Ano As Integer, _
                   ByVal ordem As Integer, _
                   ByVal mostraDisciplinaPauta As Boolean, _
                   ByVal fkTipoAvaliacao As Integer, _
                   ByVal componente As String, _
                   ByVal mostraEmRegistosAvaliacao As Boolean)
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
        ' Me. is required because Visual Basic is case-insensitive: the parameter nomeExtenso
        ' shadows the property, as do the load, Ordem and componente parameters below.
        Me.NomeExtenso = nomeExtenso
        Me.CargaHorariaTotal = cargaHorariaTotal
        Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Pk_MatrizCurricular = pkMatrizCurricular
        Me.CargaHoraria1Ano = cargaHoraria1Ano
        Me.Pk_DistribuicaoCurricular1Ano = pkDistribuicaoCurricular1Ano
        Me.CargaHoraria2Ano = cargaHoraria2Ano
        Me.Pk_DistribuicaoCurricular2Ano = pkDistribuicaoCurricular2Ano
        Me.Ordem = ordem
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.Componente = componente
        Me.MostraEmRegistosAvaliacao = mostraEmRegistosAvaliacao
    End Sub
End Class
End Namespace
