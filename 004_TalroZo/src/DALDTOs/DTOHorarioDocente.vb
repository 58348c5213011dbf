' Holds one teacher's timetable slot, built from database values, and turns it into display text,
' start and end timestamps, and a DTOHorario copy. BuildCelula picks one of four layouts in a
' fixed order: non-teaching role, support group, per-student discipline, then a regular class.
' Whether a shift tag is shown depends on the cached _HasBout flag. The flag is computed by
' CheckIfHasBout in the full constructor and again whenever ModalidadeDeEnsino changes. It is not
' refreshed when NumeroTurno, FK_Turma, FK_Disciplina or FK_OfertaTurno change later.
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions

Namespace DALDTOs
Partial Public Class DTOHorarioDocente


    ''' <summary>
    ''' Cached result of CheckIfHasBout. It stays False for objects built with the parameterless or
    ''' single-argument constructors until ModalidadeDeEnsino is set to a different value.
    ''' </summary>
    Private _HasBout As Boolean

    Private _modalidadeDeEnsino As ModalidadeDeEnsino

    Public Property PK_Horario As Integer
    Public Property Dia As Date
    Public Property HoraInicio As String
    Public Property HoraTermo As String
    Public Property NumeroTurno As Integer
    Public Property GrupoApoio As String
    Public Property FK_Professor As Integer
    Public Property FK_Turma As Integer
    Public Property FK_Disciplina As Integer
    Public Property FK_GrupoOpcaoDisciplinar As Integer
    Public Property FK_ActividadeNaoLectiva As Integer
    Public Property FK_Sala As Integer
    Public Property Disciplina As String
    Public Property Sala As String
    Public Property FK_OfertaTurno As Integer
    Public Property FK_OfertaCurricular As Integer
    Public Property Cargo As String
    Public Property Turma As String
    Public Property Ano As String
    Public Property FK_TipoDisciplina As Integer
    Public Property Professor As String
    Public Property DisciplinaExtenso As String
    Public Property IDTempoLetivo As Integer
    ''' <summary>
    ''' This default only matters for the parameterless and single-argument constructors, because
    ''' the full constructor overwrites it.
    ''' </summary>
    Public Property AplicacaoOrigem As AppItem = AppItem.Profissional
    Public Property ActividadeAberta As Boolean = False
    Public Property FKAno As Integer
    Public Property FK_ProfessorActividadeNaoLectiva As Integer

    Public Property ModalidadeDeEnsino As ModalidadeDeEnsino
        Get
            Return _modalidadeDeEnsino
        End Get
        Set(value As ModalidadeDeEnsino)

            ' The flag is recomputed only on a real change, so setting the same value again skips
            ' the service call inside CheckIfHasBout.
            If _modalidadeDeEnsino <> value Then
                _modalidadeDeEnsino = value
                _HasBout = CheckIfHasBout()
            End If

        End Set
    End Property


    Public ReadOnly Property HasBout As Boolean
        Get
            Return _HasBout
        End Get
    End Property

    Public Property ListaAlunos As String
    Public Property FK_HorarioAlunosDisciplinaProfessor As Integer
    Public Property ListaTurmas As String

    Public Property AlunosArticulado As String


    Public Sub New()

    End Sub

    Public Sub New(pkHorario As Integer, dia As Date, horainicio As String, horatermo As String, turno As Integer, grupo As String, fkProfessor As Integer,
                   fkTurma As Integer, fkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, fkActividadeNaoLectiva As Integer, fkSala As Integer,
                   disciplina As String, sala As String, fkOfertaTurno As Integer, fkOfertaCurricular As Integer, cargo As String, turma As String, ano As String,
                   fkTipoDisciplina As Integer, docente As String, disciplinaExtenso As String, fkProfessorActividadeNaoLectiva As Integer)

        ' Fills the extra parameters with defaults: no teaching period or year (0), activity not
        ' open, Regular modality and Profissional origin. _HasBout is therefore computed for the
        ' Regular modality.
        Me.New(pkHorario, dia, horainicio, horatermo, turno, grupo, fkProfessor, fkTurma, fkDisciplina, fkGrupoOpcaoDisciplinar, fkActividadeNaoLectiva, fkSala, disciplina, sala, fkOfertaTurno, fkOfertaCurricular, cargo, turma, ano, fkTipoDisciplina, docente, disciplinaExtenso, fkProfessorActividadeNaoLectiva, 0, 0, False, ModalidadeDeEnsino.Regular, AppItem.Profissional)
    End Sub

    Public Sub New(pkHorario As Integer, dia As Date, horainicio As String, horatermo As String, turno As Integer, grupo As String, fkProfessor As Integer,
                              fkTurma As Integer, fkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, fkActividadeNaoLectiva As Integer, fkSala As Integer,
                              disciplina As String, sala As String, fkOfertaTurno As Integer, fkOfertaCurricular As Integer, cargo As String, turma As String, ano As String,
                              fkTipoDisciplina As Integer, docente As String, disciplinaExtenso As String, fkProfessorActividadeNaoLectiva As Integer, idTempoLectivo As Integer, fkAno As Integer, ActividadeAberta As Boolean, modalidadeEnsino As ModalidadeDeEnsino, aplicacaoOrigem As AppItem, Optional listaDeAlunos As String = "", Optional FKHorarioAlunosDisciplinaProfessor As Integer = 0, Optional listaTurmas As String = "", Optional varAlunosArt As String = "")

        ' HoraInicio and HoraTermo are stored after passing through ListarHora, so they may differ
        ' from the raw text passed in. DataInicio and DataTermo parse these stored values.
        Dim utilService As New GLOBAL_.UtilService
        Me.PK_Horario = pkHorario
        ' Drops any time of day, so Dia always holds midnight and the hours live only in
        ' HoraInicio and HoraTermo.
        Me.Dia = dia.Date
        Me.HoraInicio = utilService.ListarHora(horainicio)
        Me.HoraTermo = utilService.ListarHora(horatermo)
        Me.NumeroTurno = turno
        Me.GrupoApoio = grupo
        Me.FK_Professor = fkProfessor
        Me.FK_Turma = fkTurma
        Me.FK_Disciplina = fkDisciplina
        Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
        Me.FK_ActividadeNaoLectiva = fkActividadeNaoLectiva
        Me.FK_Sala = fkSala
        Me.Sala = sala
        Me.Disciplina = disciplina
        Me.FK_OfertaTurno = fkOfertaTurno
        Me.FK_OfertaCurricular = fkOfertaCurricular
        Me.Cargo = cargo
        Me.Turma = turma
        Me.Ano = ano
        Me.FK_TipoDisciplina = fkTipoDisciplina
        Me.Professor = docente
        Me.DisciplinaExtenso = disciplinaExtenso
        ' Assigns the backing field directly to avoid the setter's recomputation. The single
        ' CheckIfHasBout call at the end then runs after NumeroTurno and the foreign keys are set.
        Me._modalidadeDeEnsino = modalidadeEnsino


        Me.IDTempoLetivo = idTempoLectivo
        Me.AplicacaoOrigem = aplicacaoOrigem
        Me.ActividadeAberta = ActividadeAberta
        Me.FKAno = fkAno
        Me.FK_ProfessorActividadeNaoLectiva = fkProfessorActividadeNaoLectiva
        Me.ListaAlunos = listaDeAlunos
        Me.FK_HorarioAlunosDisciplinaProfessor = FKHorarioAlunosDisciplinaProfessor
        Me.ListaTurmas = listaTurmas
        Me.AlunosArticulado = varAlunosArt
        Me._HasBout = CheckIfHasBout()
    End Sub

    Public Sub New(pkProfessor As Integer)
        Me.FK_Professor = pkProfessor
    End Sub

    Overridable Function Celula() As String

        Return BuildCelula(False)

    End Function

    ''' <summary>
    ''' Example for a regular class: Disciplina "Mat", NumeroTurno 2, Ano "10", Turma "A", Sala
    ''' "B12" and HasBout True give "Mat T2 - 10 A - B12". With omiteSalaQuandoIndefinida True and
    ''' FK_Sala 0, the room part becomes empty.
    ''' </summary>
    Function BuildCelula(omiteSalaQuandoIndefinida As Boolean) As String

        ' For per-student disciplines, the room is pushed onto its own line after the dash.
        Dim celulaSala As String = If(omiteSalaQuandoIndefinida AndAlso Me.FK_Sala <= 0, "", "- " & If(EDisciplinaAlunos(), Environment.NewLine, "") & Me.Sala)

        ' Order matters here: a slot with FK_ActividadeNaoLectiva > 0 is shown as a role even if
        ' GrupoApoio or FK_HorarioAlunosDisciplinaProfessor are also set.
        If ECargo() Then

            If String.IsNullOrEmpty(Turma) Then
                Return String.Format("{0} {1}", Me.Cargo, celulaSala)
            Else

                Return String.Format("{0} - {1} {2} {3}", Me.Cargo, Me.Ano, Me.Turma, celulaSala)
            End If

        ElseIf EApoio() Then
            Return MilaLia.Core.Extensions.StringExt.FormatWith("{0} ({1}) {2}", Me.Disciplina, Me.GrupoApoio, celulaSala)
        ElseIf EDisciplinaAlunos() Then

            ' Placeholder {3} is Environment.NewLine, so the discipline, the student list and the
            ' room end up on separate lines.
            Return MilaLia.Core.Extensions.StringExt.FormatWith("{0} - {3} {1} - {3} {2}", Me.Disciplina, AlunosArticulado, celulaSala, Environment.NewLine)

        Else
            Dim res As String = "{0}{1} - {2} {3} {4}"

            Dim textoTurno As String = " T{0}"

            If HasBout Then

                ' A professional-modality slot with shift 0 is tagged " TT" instead of " T0".
                ' CheckIfHasBout returns True for any shift other than 1, so 0 always reaches this
                ' branch.
                If Me.ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional AndAlso NumeroTurno = 0 Then

                    textoTurno = String.Format(textoTurno, "T")
                Else
                    textoTurno = String.Format(textoTurno, NumeroTurno)
                End If
            Else
                textoTurno = ""
            End If


            Return MilaLia.Core.Extensions.StringExt.FormatWith(res, Me.Disciplina, textoTurno, Me.Ano, Me.Turma, celulaSala)

        End If


    End Function

    ''' <summary>
    ''' Roles and support groups fall back to the short cell. Everything else always shows
    ''' "(T{NumeroTurno})", even when HasBout is False.
    ''' </summary>
    Overridable Function CelulaExtenso() As String

        If ECargo() OrElse EApoio() Then

            Return Me.Celula
        End If

        Return MilaLia.Core.Extensions.StringExt.FormatWith("{0}, aula de {1} (T{2}), ao {3}{4}, na sala '{5}', das {6} às {7}", Me.Professor, DisciplinaExtenso, NumeroTurno, Me.Ano, Me.Turma, Me.Sala, Me.HoraInicio, Me.HoraTermo)
    End Function


    Public Function TemTurnos() As Boolean


        Return _HasBout


    End Function

    Public Function ECargo() As Boolean
        Return FK_ActividadeNaoLectiva > 0
    End Function

    Public Function EApoio() As Boolean
        ' In Visual Basic, comparing a Nothing string with "" gives equality, so a null GrupoApoio
        ' counts as not being a support slot.
        Return Me.GrupoApoio <> ""
    End Function

    Public Function ETurma() As Boolean
        Return Not ECargo() AndAlso Not EApoio()


    End Function

    Public Function EDisciplinaAlunos() As Boolean
        Return FK_HorarioAlunosDisciplinaProfessor > 0
    End Function

    ''' <summary>
    ''' Any shift number other than 1 (for example 0 or 2) counts as having shifts without any
    ''' lookup. Only shift 1 asks a service. The professional modality asks by class and discipline,
    ''' and other modalities ask by FK_OfertaTurno.
    ''' </summary>
    Private Function CheckIfHasBout() As Boolean

        If Me.NumeroTurno <> 1 Then

            Return True
        End If

        If ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional Then

            Dim servicoTurma As New BriteRix.DAL.TurmaService

            Return servicoTurma.VerificaDisciplinaTemTurno(Me.FK_Turma, Me.FK_Disciplina)

        Else

            Dim servicoTurma As New EnsinoBasico.TurmaService

            Return servicoTurma.VerificaDisciplinaTemTurno(Me.FK_OfertaTurno)

        End If

    End Function

    Public Shadows Function DataInicio() As Date

        ' When HoraInicio does not parse as a date, the result is midnight of Dia.
        If Not IsDate(Me.HoraInicio) Then
            Return Me.Dia.Date
        End If
        Dim d As String = Me.Dia.To_ddmmyyyy_ZeroPadded

        ' The day text is joined to the hour text and parsed with Date.Parse. The current culture
        ' must therefore accept the layout that To_ddmmyyyy_ZeroPadded produces.
        Dim re As Date = Date.Parse(d & " " & Me.HoraInicio)


        ' SpecifyKind only relabels the value as UTC and does not shift the clock time.
        re = Date.SpecifyKind(re, DateTimeKind.Utc)

        Return re
    End Function

    Public Shadows Function DataTermo() As Date

        If Not IsDate(Me.HoraTermo) Then
            Return Me.Dia.Date
        End If

        Dim d As String = Me.Dia.To_ddmmyyyy_ZeroPadded

        Dim re As Date = Date.Parse(d & " " & Me.HoraTermo)

        re = Date.SpecifyKind(re, DateTimeKind.Utc)

        ' An end time earlier than the start means the slot crosses midnight. For example, 23:00
        ' to 01:00 gives an end on the following day.
        If re < DataInicio() Then
            re = re.AddDays(1)
        End If

        Return re

    End Function

    ''' <summary>
    ''' Copies the fields into a DTOHorario, passing verificaTemTurno and the modality to its
    ''' constructor. Some properties are set again afterwards through the object initializer and the
    ''' list assignments. Exactly one DTOHorarioAgrupado entry is added, linking this slot's key to
    ''' its teacher.
    ''' </summary>
    Public Function ToDTOHorario(Optional verificaTemTurno As Boolean = True) As DTOHorario

        Dim re As New DTOHorario(Me.PK_Horario, Me.Dia, Me.HoraInicio, Me.HoraTermo, Me.NumeroTurno, Me.GrupoApoio, Me.FK_Professor, Me.FK_Turma, Me.FK_Disciplina, Me.FK_GrupoOpcaoDisciplinar,
                                 Me.FK_ActividadeNaoLectiva, Me.FK_Sala, Me.Disciplina, Me.Sala, Me.FK_OfertaTurno, Me.FK_OfertaCurricular, "", Me.Cargo, Me.Disciplina, Me.FK_TipoDisciplina, Me.Ano,
                                 Me.Turma, Me.AplicacaoOrigem, Me.ActividadeAberta, Me.FK_ProfessorActividadeNaoLectiva, verificaTemTurno, Me.ModalidadeDeEnsino) With {.DisciplinaExtenso = Me.DisciplinaExtenso, .IDTempoLetivo = IDTempoLetivo, .FK_HorarioAlunosDisciplinaProfessor = FK_HorarioAlunosDisciplinaProfessor, .FK_ActividadeNaoLectiva = FK_ActividadeNaoLectiva}

        re.ListaAlunos = Me.ListaAlunos
        re.ListaTurmas = Me.ListaTurmas
        re.AlunosArticulado = Me.AlunosArticulado

        re.Agrupado.Add(New DTOHorarioAgrupado(Me.PK_Horario, Me.FK_Professor, 0, Me.Professor, 0))

        Return re

    End Function

    ''' <summary>
    ''' Compares the slot's time, shift, teacher, class, discipline, room and activity keys.
    ''' PK_Horario, display names, offer keys and modality are ignored. Because this is an overload
    ''' and not an override, collections that rely on Object.Equals or GetHashCode never call it.
    ''' obj must not be Nothing.
    ''' </summary>
    Public Overloads Function Equals(ByVal obj As DTOHorarioDocente) As Boolean

        Return Me.Dia = obj.Dia AndAlso
               Me.HoraInicio = obj.HoraInicio AndAlso
               Me.HoraTermo = obj.HoraTermo AndAlso
               Me.NumeroTurno = obj.NumeroTurno AndAlso
               Me.GrupoApoio = obj.GrupoApoio AndAlso
               Me.FK_Professor = obj.FK_Professor AndAlso
               Me.FK_Turma = obj.FK_Turma AndAlso
               Me.FK_Disciplina = obj.FK_Disciplina AndAlso
               Me.FK_GrupoOpcaoDisciplinar = obj.FK_GrupoOpcaoDisciplinar AndAlso
               Me.FK_ActividadeNaoLectiva = obj.FK_ActividadeNaoLectiva AndAlso
               Me.FK_ProfessorActividadeNaoLectiva = obj.FK_ProfessorActividadeNaoLectiva AndAlso
               Me.FK_Sala = obj.FK_Sala AndAlso
               Me.FK_TipoDisciplina = obj.FK_TipoDisciplina

    End Function

End Class
End Namespace
