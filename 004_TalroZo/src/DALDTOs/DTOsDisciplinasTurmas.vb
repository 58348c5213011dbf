' Three independent data-holder classes, each describing one subject within a course together with
' its curriculum-matrix key, display order, evaluation-type key and a flag for showing it in the
' pauta. They differ only in how many load slots they carry, each slot pairing a Double hour load
' with an Integer key: three slots named P1 to P3, six slots named PriAno to SexAno, or three
' slots named PriAno to TerAno. Each constructor copies every argument unchanged into the matching
' public property. No constructor validates its input.
Namespace DALDTOs
''' <summary>
''' Carries three load slots (P1, P2, P3), each pairing a Double hour load with an Integer
''' DistribuicaoCurricular key. The class declares no Inherits or Implements, so it shares no type
''' with the other two classes here and code must treat each class separately.
''' </summary>
Public Class DTODisciplinasTurmasPreMexico
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer
    ''' <summary>
    ''' Hours are Double, so fractional loads are kept; zero or negative values are stored as given,
    ''' since nothing here checks the range.
    ''' </summary>
    Public Property CargaHorariaP1 As Double
    Public Property Pk_DistribuicaoCurricularP1 As Integer
    Public Property CargaHorariaP2 As Double
    Public Property Pk_DistribuicaoCurricularP2 As Integer
    Public Property CargaHorariaP3 As Double
    Public Property Pk_DistribuicaoCurricularP3 As Integer
    ''' <summary>
    ''' Ordem, FK_TipoAvaliacao and MostraDisciplinaNaPauta close the property list in all three
    ''' classes and are always the last three constructor arguments.
    ''' </summary>
    Public Property Ordem As Integer
    Public Property FK_TipoAvaliacao As Integer
    Public Property MostraDisciplinaNaPauta As Boolean

    ''' <summary>
    ''' Arguments are positional and alternate hours then key for each slot. An Integer argument
    ''' widens implicitly into a Double hours parameter, so a key passed in an hours position still
    ''' compiles. Argument order must match this signature exactly.
    ''' </summary>
    Public Sub New(ByVal fkCurso As Integer,
                   ByVal fkDisciplina As Integer,
                   ByVal nome As String,
                   ByVal fkGrupoOpcaoDisciplinar As Integer,
                   ByVal pkMatrizCurricular As Integer,
                   ByVal horasP1 As Double,
                   ByVal pkDistribuicaoCurricularP1 As Integer,
                   ByVal horasP2 As Double,
                   ByVal pkDistribuicaoCurricularP2 As Integer,
                   ByVal horasP3 As Double,
                   ByVal pkDistribuicaoCurricularP3 As Integer,
                   ByVal ordemDisciplina As Integer,
                   ByVal fkTipoAvaliacao As Integer,
                   ByVal mostraDisciplinaPauta As Boolean)
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
        ' The name is stored as passed, so NomeExtenso is Nothing when the caller passes Nothing.
        Me.NomeExtenso = nome
        Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Pk_MatrizCurricular = pkMatrizCurricular
        Me.CargaHorariaP1 = horasP1
        Me.Pk_DistribuicaoCurricularP1 = pkDistribuicaoCurricularP1
        Me.CargaHorariaP2 = horasP2
        Me.Pk_DistribuicaoCurricularP2 = pkDistribuicaoCurricularP2
        Me.CargaHorariaP3 = horasP3
        Me.Pk_DistribuicaoCurricularP3 = pkDistribuicaoCurricularP3
        Me.Ordem = ordemDisciplina
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
    End Sub
End Class


''' <summary>
''' Holds the same fields as the P1 to P3 class, but with six load slots suffixed PriAno through
''' SexAno instead of three, which makes twenty constructor parameters.
''' </summary>
Public Class DTODisciplinasTurmasPriMexico
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer
    ''' <summary>
    ''' Each of the six slots follows the same pattern: a Double hour load immediately followed by
    ''' its Integer DistribuicaoCurricular key.
    ''' </summary>
    Public Property CargaHorariaPriAno As Double
    Public Property Pk_DistribuicaoCurricularPriAno As Integer
    Public Property CargaHorariaSegAno As Double
    Public Property Pk_DistribuicaoCurricularSegAno As Integer
    Public Property CargaHorariaTerAno As Double
    Public Property Pk_DistribuicaoCurricularTerAno As Integer
    Public Property CargaHorariaQuaAno As Double
    Public Property Pk_DistribuicaoCurricularQuaAno As Integer
    Public Property CargaHorariaQuiAno As Double
    Public Property Pk_DistribuicaoCurricularQuiAno As Integer
    Public Property CargaHorariaSexAno As Double
    Public Property Pk_DistribuicaoCurricularSexAno As Integer
    Public Property Ordem As Integer
    Public Property FK_TipoAvaliacao As Integer
    Public Property MostraDisciplinaNaPauta As Boolean

    ''' <summary>
    ''' Slots are filled in the order PriAno, SegAno, TerAno, QuaAno, QuiAno, SexAno. For example,
    ''' the sixth and seventh arguments become CargaHorariaPriAno and
    ''' Pk_DistribuicaoCurricularPriAno.
    ''' </summary>
    Public Sub New(ByVal fkCurso As Integer,
                   ByVal fkDisciplina As Integer,
                   ByVal nome As String,
                   ByVal fkGrupoOpcaoDisciplinar As Integer,
                   ByVal pkMatrizCurricular As Integer,
                   ByVal horasPriAno As Double,
                   ByVal pkDistribuicaoCurricularPriAno As Integer,
                   ByVal horasSegAno As Double,
                   ByVal pkDistribuicaoCurricularSegAno As Integer,
                   ByVal horasTerAno As Double,
                   ByVal pkDistribuicaoCurricularTerAno As Integer,
                   ByVal horasQuaAno As Double,
                   ByVal pkDistribuicaoCurricularQuaAno As Integer,
                   ByVal horasQuiAno As Double,
                   ByVal pkDistribuicaoCurricularQuiAno As Integer,
                   ByVal horasSexAno As Double,
                   ByVal pkDistribuicaoCurricularSexAno As Integer,
                   ByVal ordemDisciplina As Integer,
                   ByVal fkTipoAvaliacao As Integer,
                   ByVal mostraDisciplinaPauta As Boolean)
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
        Me.NomeExtenso = nome
        Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Pk_MatrizCurricular = pkMatrizCurricular
        Me.CargaHorariaPriAno = horasPriAno
        Me.Pk_DistribuicaoCurricularPriAno = pkDistribuicaoCurricularPriAno
        Me.CargaHorariaSegAno = horasSegAno
        Me.Pk_DistribuicaoCurricularSegAno = pkDistribuicaoCurricularSegAno
        Me.CargaHorariaTerAno = horasTerAno
        Me.Pk_DistribuicaoCurricularTerAno = pkDistribuicaoCurricularTerAno
        Me.CargaHorariaQuaAno = horasQuaAno
        Me.Pk_DistribuicaoCurricularQuaAno = pkDistribuicaoCurricularQuaAno
        Me.CargaHorariaQuiAno = horasQuiAno
        Me.Pk_DistribuicaoCurricularQuiAno = pkDistribuicaoCurricularQuiAno
        Me.CargaHorariaSexAno = horasSexAno
        Me.Pk_DistribuicaoCurricularSexAno = pkDistribuicaoCurricularSexAno
        Me.Ordem = ordemDisciplina
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
    End Sub
End Class


''' <summary>
''' Has the same shape and parameter count (fourteen) as the P1 to P3 class, but its slots are named
''' PriAno to TerAno. Code written against one of these two classes cannot read the other without
''' mapping the property names.
''' </summary>
Public Class DTODisciplinasTurmasSecMexico
    Public Property Fk_Curso As Integer
    Public Property Fk_Disciplina As Integer
    Public Property NomeExtenso As String
    Public Property Fk_GrupoOpcaoDisciplinar As Integer
    Public Property Pk_MatrizCurricular As Integer
    Public Property CargaHorariaPriAno As Double
    Public Property Pk_DistribuicaoCurricularPriAno As Integer
    Public Property CargaHorariaSegAno As Double
    Public Property Pk_DistribuicaoCurricularSegAno As Integer
    Public Property CargaHorariaTerAno As Double
    Public Property Pk_DistribuicaoCurricularTerAno As Integer
    Public Property Ordem As Integer
    Public Property FK_TipoAvaliacao As Integer
    Public Property MostraDisciplinaNaPauta As Boolean

    Public Sub New(ByVal fkCurso As Integer,
                   ByVal fkDisciplina As Integer,
                   ByVal nome As String,
                   ByVal fkGrupoOpcaoDisciplinar As Integer,
                   ByVal pkMatrizCurricular As Integer,
                   ByVal horasPriAno As Double,
                   ByVal pkDistribuicaoCurricularPriAno As Integer,
                   ByVal horasSegAno As Double,
                   ByVal pkDistribuicaoCurricularSegAno As Integer,
                   ByVal horasTerAno As Double,
                   ByVal pkDistribuicaoCurricularTerAno As Integer,
                   ByVal ordemDisciplina As Integer,
                   ByVal fkTipoAvaliacao As Integer,
                   ByVal mostraDisciplinaPauta As Boolean)
        ' Copies each argument straight to its property. All properties stay publicly settable, so
        ' callers may change any value after construction.
        Me.Fk_Curso = fkCurso
        Me.Fk_Disciplina = fkDisciplina
        Me.NomeExtenso = nome
        Me.Fk_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.Pk_MatrizCurricular = pkMatrizCurricular
        Me.CargaHorariaPriAno = horasPriAno
        Me.Pk_DistribuicaoCurricularPriAno = pkDistribuicaoCurricularPriAno
        Me.CargaHorariaSegAno = horasSegAno
        Me.Pk_DistribuicaoCurricularSegAno = pkDistribuicaoCurricularSegAno
        Me.CargaHorariaTerAno = horasTerAno
        Me.Pk_DistribuicaoCurricularTerAno = pkDistribuicaoCurricularTerAno
        Me.Ordem = ordemDisciplina
        Me.FK_TipoAvaliacao = fkTipoAvaliacao
        Me.MostraDisciplinaNaPauta = mostraDisciplinaPauta
    End Sub
End Class

End Namespace
