' Holds one lesson summary record with its schedule, substitution, joint-lesson and
' vocational-module fields, plus a lighter record used when copying summaries. The full
' constructor copies every argument into the properties first and then calls CurriculosService
' twice to fill the option-group and discipline-type keys from the values just set. NumeroSumario
' is loaded lazily: the first read asks SumariosService for the number and caches it in
' _NumeroSumario. The parameterless constructor skips all of these lookups.
Imports MilaLia.Core.Extensions
Imports TalroZo.Enumerados
Imports TalroZo.Enumerados.TimetableEnums
Imports TalroZo.EnsinoBasico

Namespace DALDTOs
Partial Public Class DTOSumarios
    Public Property PK_ProfessorSumario As Integer
    Public Property FK_Professor As Integer
    Public Property DataSumario As Date
    Public Property FK_Turma As Integer
    Public Property FK_Disciplina As Integer
    Public Property DescricaoSumario As String
    Public Property DataGravacao As Date
    Public Property FK_OfertaTurno As Integer
    Public Property MateriaDaDisciplina As Boolean
    Public Property FK_ProfessorQueFoiSubstituido As Integer
    Public Property FK_DisciplinaQueFoiSubstituida As Integer
    Public Property FK_OfertaTurnoDiscSubstituida As Integer

    ''' <summary>
    ''' A non-blank value marks a joint lesson for AulaConjunta and makes NumeroSumario use the
    ''' joint-lesson lookup instead of the one keyed by PK_ProfessorSumario.
    ''' </summary>
    Public Property SumarioAulasConjuntas As String
    Public Property FK_GrupoOpcaoDisciplinar As Integer
    Public Property FK_TipoDisciplina As Integer
    Public Property FK_MatrizModuloVocacional As Integer
    Public Property NumeroSumarioAoModulo As Integer
    Public Property NumeroTemposDoModulo As Double
    Public Property EUmGrupoSubEntendido As Boolean
    ''' <summary>
    ''' Built only by the full constructor from the two times, so "08:30" and "09:20" give "08:30 -
    ''' 09:20". Changing HoraInicio or HoraTermo later does not update it.
    ''' </summary>
    Public Property HorasSumario As String
    Public Property NumeroTurno As Integer
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    '3852
    Public Property FKs_Professor As New List(Of Integer)
    Public Property NumeroModulo As Integer
    Public Property DescricaoModulo As String
    Public Property CodModulo As String
    Public Property SessaoSincrona As Integer
    Public Property FK_HorarioAlunosDisciplinaProfessor As Integer
    Public Property ListaAlunos As String
    Public ReadOnly Property AulaConjunta As Boolean
        Get
            Return Not String.IsNullOrWhiteSpace(SumarioAulasConjuntas)
        End Get
    End Property

    ''' <summary>
    ''' The value -1 means not loaded yet. Any value of 0 or more, including 0, counts as cached and
    ''' is returned without a lookup.
    ''' </summary>
    Dim _NumeroSumario As Integer = -1
    Public Property NumeroSumario As Integer
        Get
            'Se o sumario não é numerado (ex. AEC E.Art) não tem numero. Sai daqui
            'Também não actualiza o DTO em caso de aulas conjuntas.
            If sumarioSemNumeracao Then
                ' Returning Nothing from an Integer property gives 0. The cache is left untouched,
                ' so no service call is made while this flag is true.
                Return Nothing
            Else
                If _NumeroSumario >= 0 Then
                    Return _NumeroSumario
                Else
                    ' A new service is created on each uncached read. The result is stored, so
                    ' later reads do not query again unless it was negative.
                    Dim SumarioService = New EnsinoBasico.SumariosService
                    If StringExt.NullOrEmpty(SumarioAulasConjuntas) Then
                        _NumeroSumario = SumarioService.Get_NumeroSumario(PK_ProfessorSumario)
                    Else
                        _NumeroSumario = SumarioService.Get_NumeroSumarioConjunto(SumarioAulasConjuntas)
                    End If
                    Return _NumeroSumario
                End If
            End If
        End Get
        Set(value As Integer)
            ' Writing a negative value here forces a fresh lookup on the next read, unless
            ' sumarioSemNumeracao is true.
            _NumeroSumario = value
        End Set
    End Property

    Public Sub New(pkProfessorSumario As Integer,
                   fkProfessor As Integer,
                   dataSumario As Date,
                   fkTurma As Integer,
                   fkDisciplina As Integer,
                   descricaoSumario As String,
                   dataGravacao As Date,
                   fkOfertaTurno As Integer,
                   materiaDaDisciplina As Boolean,
                   fkProfessorQueFoiSubstituido As Integer,
                   fkDisciplinaQueFoiSubstituida As Integer,
                   fkOfertaTurnoDiscSubstituida As Integer,
                   sumarioAulasConjuntas As String,
                   horaInicio As String,
                   horaTermo As String,
                   nturno As Integer,
                   fkMatrizModuloVocacional As Integer,
                   numModulo As Integer,
                   numeroSumarioAoModulo As Integer,
                   numeroTemposDoModulo As Double,
                   ssSincrona As Integer,
                   Optional fk_HorarioAlunosDisciplinaProfessor As Integer = Nothing)
        PK_ProfessorSumario = pkProfessorSumario
        FK_Professor = fkProfessor
        Me.DataSumario = dataSumario
        FK_Turma = fkTurma
        FK_Disciplina = fkDisciplina
        Me.DescricaoSumario = descricaoSumario
        Me.DataGravacao = dataGravacao
        FK_OfertaTurno = fkOfertaTurno
        Me.MateriaDaDisciplina = materiaDaDisciplina
        FK_ProfessorQueFoiSubstituido = fkProfessorQueFoiSubstituido
        FK_DisciplinaQueFoiSubstituida = fkDisciplinaQueFoiSubstituida
        FK_OfertaTurnoDiscSubstituida = fkOfertaTurnoDiscSubstituida
        Me.SumarioAulasConjuntas = sumarioAulasConjuntas
        HorasSumario = horaInicio & " - " & horaTermo
        NumeroTurno = nturno
        Me.HoraInicio = horaInicio
        Me.HoraTermo = horaTermo

        '3852
        FK_MatrizModuloVocacional = fkMatrizModuloVocacional
        NumeroModulo = numModulo
        Me.NumeroSumarioAoModulo = numeroSumarioAoModulo
        Me.NumeroTemposDoModulo = numeroTemposDoModulo
        SessaoSincrona = ssSincrona
        Me.FK_HorarioAlunosDisciplinaProfessor = fk_HorarioAlunosDisciplinaProfessor

        ' These run last because they read FK_OfertaTurno, FK_Turma, FK_Disciplina, NumeroTurno
        ' and FK_Professor, all assigned above. Moving them earlier would run the lookups with
        ' zeros.
        SetFKGrupoOpcaoDisciplinar()
        SetFKTipoDisciplina()
    End Sub

    ''' <summary>
    ''' Used when the caller fills the properties itself. FK_GrupoOpcaoDisciplinar and
    ''' FK_TipoDisciplina then stay 0 unless they are set directly.
    ''' </summary>
    Public Sub New()

    End Sub

    Private Sub SetFKGrupoOpcaoDisciplinar()
        Dim CService = New CurriculosService
        'REALMENTE É ISTO QUE É SUPOSTO? AINDA EXISTE CURRICULO QUE ESTÁ ASSOCIADO APENAS À OFERTA_TURNO
        If FK_OfertaTurno = Nothing Then
            FK_GrupoOpcaoDisciplinar = CService.GetFKGrupoOpcaoDisciplinar(FK_Turma, FK_Disciplina, NumeroTurno, FK_Professor)
        Else
            FK_GrupoOpcaoDisciplinar = CService.GetFKGrupoOpcaoDisciplinar(FK_OfertaTurno, FK_Professor)
        End If
    End Sub
    Private Sub SetFKTipoDisciplina()
        Dim CService = New CurriculosService
        ' The lookup is keyed only by FK_OfertaTurno and runs even when that value is 0.
        FK_TipoDisciplina = CService.GetFKTipoDisciplina(FK_OfertaTurno)
    End Sub

    ''' <summary>
    ''' NumeroSumario reads this flag, but the constructor never sets it, so it stays False until a
    ''' caller sets it. Setting it true after a read still hides the cached number.
    ''' sumarioSemNumeracaoPelaGestao is not read anywhere in this file.
    ''' </summary>
    Public Property sumarioSemNumeracao As Boolean
    Public Property sumarioSemNumeracaoPelaGestao As Boolean
End Class

''' <summary>
''' Plain data with no lookups. SumarioAulasConjuntas here is only carried along and drives no logic
''' in this class.
''' </summary>
Public Class DTOSumarioParaCopiar
    Public Sub New()

    End Sub
    Public Property IdSumario As Integer
    Public Property IdAno As Integer
    Public Property Turma As String
    Public Property AnoLetivo As Integer
    Public Property Disciplina As String
    Public Property DataSumario As Date
    Public Property DescricaoSumario As String
    Public Property TemRecursos As Boolean
    Public Property IdAplicacao As Integer
    Public Property SumarioAulasConjuntas As String

End Class

End Namespace
