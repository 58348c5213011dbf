' Carries one curriculum discipline as a plain data object: course, discipline and option-group
' keys, a display name, ordering and evaluation settings, and three hour-load and distribution-key
' pairs suffixed C0, C1 and C2. The single constructor copies its fifteen arguments into the
' matching properties one-to-one. All properties stay writable, and no validation or calculation
' happens here.
Namespace DALDTOs
Public Class DTODisciplinasTurmasCresce
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer
    ''' <summary>
    ''' Each Double load is paired with the Pk_DistribuicaoCurricular key that has the same suffix,
    ''' and the constructor takes each pair as adjacent arguments.
    ''' </summary>
    Public Property CargaHorariaC0 As Double
    Public Property Pk_DistribuicaoCurricularC0 As Integer
    Public Property CargaHorariaC1 As Double
    Public Property Pk_DistribuicaoCurricularC1 As Integer
    Public Property CargaHorariaC2 As Double
    Public Property Pk_DistribuicaoCurricularC2 As Integer
    Public Property Ordem As Integer
    Public Property FK_TipoAvaliacao As Integer
    Public Property MostraDisciplinaNaPauta As Boolean
    ''' <summary>
    ''' The only constructor always assigns this from its last argument, so the True initializer is
    ''' replaced on every instance.
    ''' </summary>
    Public Property MostraEmRegistosAvaliacao As Boolean = True

    ''' <summary>
    ''' The argument order matches DTODisciplinasTurmas3Ciclo, with fkTipoAvaliacao before
    ''' mostraDisciplinaPauta, but differs from DTODisciplinasTurmasCEF.
    ''' </summary>
    Public Sub New(ByVal fkCurso As Integer, _
                   ByVal fkDisciplina As Integer, _
                   ByVal nomeExtenso As String, _
                   ByVal fkGrupoOpcaoDisciplinar As Integer, _
                   ByVal pkMatrizCurricular As Integer, _
                   ByVal cargaHorariaC0 As Double, _
                   ByVal pkDistribuicaoCurricularC0 As Integer, _
                   ByVal cargaHorariaC1 As Double, _
                   ByVal pkDistribuicaoCurricularC1 As Integer, _
                   ByVal cargaHorariaC2 As Double, _
                   ByVal pkDistribuicaoCurricularC2 As Integer, _
                   ByVal ordem As Integer, _
                   ByVal fkTipoAvaliacao As Integer, _
                   ByVal mostraDisciplinaPauta As Boolean, _
                   ByVal mostraEmRegistosAvaliacao As Boolean)
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
        ' Me. is needed because Visual Basic names are case-insensitive: the parameter nomeExtenso
        ' shadows NomeExtenso, and the same is true of the load parameters and ordem below.
        Me.NomeExtenso = nomeExtenso
        Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Pk_MatrizCurricular = pkMatrizCurricular
        Me.CargaHorariaC0 = cargaHorariaC0
        Me.Pk_DistribuicaoCurricularC0 = pkDistribuicaoCurricularC0
        Me.CargaHorariaC1 = cargaHorariaC1
        Me.Pk_DistribuicaoCurricularC1 = pkDistribuicaoCurricularC1
        Me.CargaHorariaC2 = cargaHorariaC2
        Me.Pk_DistribuicaoCurricularC2 = pkDistribuicaoCurricularC2
        Me.Ordem = ordem
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
        Me.MostraEmRegistosAvaliacao = mostraEmRegistosAvaliacao
    End Sub
End Class
End Namespace
