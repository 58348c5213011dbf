' DTOHorario carries one timetable slot: its day, start and end hour, turno number, support group
' and the foreign keys and display texts for teacher, class, subject, room, offer and non-teaching
' activity. Most constructors chain into the 27-argument one, which normalises the day and hours,
' records the teaching modality and can set the turno flag by querying TurmaService objects. The
' Celula functions turn the stored texts into cell labels, and that flag decides whether a turno
' suffix appears. DataInicio and DataTermo rebuild full date-times by parsing the day together
' with the stored hour strings.
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_
Imports BriteRix.DAL
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections

Namespace DALDTOs
    Public Class DTOHorario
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

        Public Property Professor As String
        Public Property FK_TipoDisciplina As Integer
        Public Property Disciplina As String
        Public Property DisciplinaExtenso As String

        Public Property Sala As String
        Public Property FK_OfertaTurno As Integer
        Public Property FK_OfertaCurricular As Integer
        Public Property Actividade As String
        Public Property Ano As String
        Public Property Turma As String
        Public Property IDTempoLetivo As Integer

        ''' <summary>
        ''' Chains to the main constructor with ModalidadeDeEnsino.Regular, so CheckIfHasBout always
        ''' takes the regular path for objects built here.
        ''' </summary>
        Public Sub New(pkHorario As Integer,
                       dia As Date,
                       horainicio As String,
                       horatermo As String,
                       turno As Integer,
                       grupo As String,
                       fkProfessor As Integer,
                       fkTurma As Integer,
                       fkDisciplina As Integer,
                       fkGrupoOpcaoDisciplinar As Integer,
                       fkActividadeNaoLectiva As Integer,
                       fkSala As Integer,
                       disciplina As String,
                       sala As String,
                       fkOfertaTurno As Integer,
                       fkOfertaCurricular As Integer,
                       professor As String,
                       actividade As String,
                       disciplinaExtenso As String,
                       fkTipoDisciplina As Integer,
                       ano As String,
                       turma As String,
                       AppItem As MilaLia.Core.Shared.AppItem,
                       ActAberta As Boolean,
                       fkProfessorActividadeNaoLectiva As Integer,
                       verificaTemTurno As Boolean)
            Me.New(pkHorario,
                   dia,
                   horainicio,
                   horatermo,
                   turno,
                   grupo,
                   fkProfessor,
                   fkTurma,
                   fkDisciplina,
                   fkGrupoOpcaoDisciplinar,
                   fkActividadeNaoLectiva,
                   fkSala,
                   disciplina,
                   sala,
                   fkOfertaTurno,
                   fkOfertaCurricular,
                   professor,
                   actividade,
                   disciplinaExtenso,
                   fkTipoDisciplina,
                   ano,
                   turma,
                   AppItem,
                   ActAberta,
                   fkProfessorActividadeNaoLectiva,
                   verificaTemTurno,
                   ModalidadeDeEnsino.Regular)
        End Sub

        ''' <summary>
        ''' Main constructor. It is the only one that passes hours through UtilService.ListarHora,
        ''' strips the time from the day and can compute the turno flag. The other chained
        ''' constructors all end here.
        ''' </summary>
        Public Sub New(pkHorario As Integer,
                       dia As Date,
                       horainicio As String,
                       horatermo As String,
                       turno As Integer,
                       grupo As String,
                       fkProfessor As Integer,
                       fkTurma As Integer,
                       fkDisciplina As Integer,
                       fkGrupoOpcaoDisciplinar As Integer,
                       fkActividadeNaoLectiva As Integer,
                       fkSala As Integer,
                       disciplina As String,
                       sala As String,
                       fkOfertaTurno As Integer,
                       fkOfertaCurricular As Integer,
                       professor As String,
                       actividade As String,
                       disciplinaExtenso As String,
                       fkTipoDisciplina As Integer,
                       ano As String,
                       turma As String,
                       AppItem As MilaLia.Core.Shared.AppItem,
                       ActAberta As Boolean,
                       fkProfessorActividadeNaoLectiva As Integer,
                       verificaTemTurno As Boolean,
                       modalidadeEnsino As ModalidadeDeEnsino)

            Dim u As New UtilService

            Me.PK_Horario = pkHorario
            ' Only the date part is kept, so DataInicio and DataTermo can attach the hour text to
            ' the day.
            Me.Dia = dia.Date
            ' Stores the text returned by ListarHora, not the raw argument. DataInicio and
            ' DataTermo later run IsDate and Date.Parse on this text, so its format must stay
            ' parseable for them to give a real time.
            Me.HoraInicio = u.ListarHora(horainicio)
            Me.HoraTermo = u.ListarHora(horatermo)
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


            Me.Professor = professor '-- pode haver mais que um ou nenhum
            Me.Actividade = actividade
            Me.DisciplinaExtenso = disciplinaExtenso

            Me.FK_TipoDisciplina = fkTipoDisciplina
            Me.Ano = ano
            Me.Turma = turma

            Me.AplicacaoOrigem = AppItem
            Me.ActividadeAberta = ActAberta
            Me.FK_ProfessorActividadeNaoLectiva = fkProfessorActividadeNaoLectiva

            ' Assigned before CheckIfHasBout runs, because that method branches on
            ' ModalidadeDeEnsino. Swapping these two steps would evaluate the turno rule against
            ' the enum's default value.
            _modalidadeDeEnsino = modalidadeEnsino
            ' When verificaTemTurno is False, _HasBout stays False, so Celula never shows a turno
            ' suffix for this object.
            If verificaTemTurno Then
                Me._HasBout = CheckIfHasBout()
            End If
        End Sub

        ''' <summary>
        ''' Convenience overload: ActividadeAberta is False and verificaTemTurno is False, so no
        ''' TurmaService query is made and HasBout stays False.
        ''' </summary>
        Public Sub New(pkHorario As Integer,
                       dia As Date,
                       horainicio As String,
                       horatermo As String,
                       turno As Integer,
                       grupo As String,
                       fkProfessor As Integer,
                       fkTurma As Integer,
                       fkDisciplina As Integer,
                       fkGrupoOpcaoDisciplinar As Integer,
                       fkActividadeNaoLectiva As Integer,
                       fkSala As Integer,
                       disciplina As String,
                       sala As String,
                       fkOfertaTurno As Integer,
                       fkOfertaCurricular As Integer,
                       professor As String,
                       actividade As String,
                       disciplinaExtenso As String,
                       fkTipoDisciplina As Integer,
                       ano As String,
                       turma As String,
                       AppItem As MilaLia.Core.Shared.AppItem,
                       fkProfessorActividadeNaoLectiva As Integer)
            Me.New(pkHorario,
                   dia,
                   horainicio,
                   horatermo,
                   turno,
                   grupo,
                   fkProfessor,
                   fkTurma,
                   fkDisciplina,
                   fkGrupoOpcaoDisciplinar,
                   fkActividadeNaoLectiva,
                   fkSala,
                   disciplina,
                   sala,
                   fkOfertaTurno,
                   fkOfertaCurricular,
                   professor,
                   actividade,
                   disciplinaExtenso,
                   fkTipoDisciplina,
                   ano,
                   turma,
                   AppItem,
                   False,
                   fkProfessorActividadeNaoLectiva,
                   False)
        End Sub

        ''' <summary>
        ''' Fixes the origin application to EB_EnsinoBasico and ActividadeAberta to False, and
        ''' leaves the turno check to the caller.
        ''' </summary>
        Public Sub New(pkHorario As Integer,
                       dia As Date,
                       horainicio As String,
                       horatermo As String,
                       turno As Integer,
                       grupo As String,
                       fkProfessor As Integer,
                       fkTurma As Integer,
                       fkDisciplina As Integer,
                       fkGrupoOpcaoDisciplinar As Integer,
                       fkActividadeNaoLectiva As Integer,
                       fkSala As Integer,
                       disciplina As String,
                       sala As String,
                       fkOfertaTurno As Integer,
                       fkOfertaCurricular As Integer,
                       professor As String,
                       actividade As String,
                       disciplinaExtenso As String,
                       fkTipoDisciplina As Integer,
                       ano As String,
                       turma As String,
                       fkProfessorActividadeNaoLectiva As Integer,
                       verificaTemTurno As Boolean)
            Me.New(pkHorario,
                   dia,
                   horainicio,
                   horatermo,
                   turno,
                   grupo,
                   fkProfessor,
                   fkTurma,
                   fkDisciplina,
                   fkGrupoOpcaoDisciplinar,
                   fkActividadeNaoLectiva,
                   fkSala,
                   disciplina,
                   sala,
                   fkOfertaTurno,
                   fkOfertaCurricular,
                   professor,
                   actividade,
                   disciplinaExtenso,
                   fkTipoDisciplina,
                   ano,
                   turma,
                   MilaLia.Core.Shared.AppItem.EB_EnsinoBasico,
                   False,
                   fkProfessorActividadeNaoLectiva,
                   verificaTemTurno)

        End Sub

        ''' <summary>
        ''' Same as the overload above except that verificaTemTurno is forced to True, so building
        ''' the object may query TurmaService. The attribute's False argument makes its use a
        ''' compiler warning, not an error.
        ''' </summary>
        <Obsolete("Evitar estes construtores que passam o verificaTemTurno a true", False)>
        Public Sub New(pkHorario As Integer,
                       dia As Date,
                       horainicio As String,
                       horatermo As String,
                       turno As Integer,
                       grupo As String,
                       fkProfessor As Integer,
                       fkTurma As Integer,
                       fkDisciplina As Integer,
                       fkGrupoOpcaoDisciplinar As Integer,
                       fkActividadeNaoLectiva As Integer,
                       fkSala As Integer,
                       disciplina As String,
                       sala As String,
                       fkOfertaTurno As Integer,
                       fkOfertaCurricular As Integer,
                       professor As String,
                       actividade As String,
                       disciplinaExtenso As String,
                       fkTipoDisciplina As Integer,
                       ano As String,
                       turma As String,
                       fkProfessorActividadeNaoLectiva As Integer)
            Me.New(pkHorario,
                   dia,
                   horainicio,
                   horatermo,
                   turno,
                   grupo,
                   fkProfessor,
                   fkTurma,
                   fkDisciplina,
                   fkGrupoOpcaoDisciplinar,
                   fkActividadeNaoLectiva,
                   fkSala,
                   disciplina,
                   sala,
                   fkOfertaTurno,
                   fkOfertaCurricular,
                   professor,
                   actividade,
                   disciplinaExtenso,
                   fkTipoDisciplina,
                   ano,
                   turma,
                   MilaLia.Core.Shared.AppItem.EB_EnsinoBasico,
                   False,
                   fkProfessorActividadeNaoLectiva,
                   True)
        End Sub

        ''' <summary>
        ''' Builds from a Horario entity. Display texts become empty strings and both offer keys
        ''' become 0, so Celula yields only the turno part and the room parentheses. With the
        ''' Regular modality and FK_OfertaTurno 0, a NumeroTurno of 1 gives HasBout False with no
        ''' query, and any other number gives True.
        ''' </summary>
        Public Sub New(schedule As Horario,
                       verificaTemTurno As Boolean)

            Me.New(schedule.Pk_Horario,
                   schedule.Dia,
                   schedule.HoraInicio,
                   schedule.HoraTermo,
                   schedule.NumeroTurno,
                   schedule.GrupoApoio,
                   schedule.Fk_Professor,
                   schedule.Fk_Turma,
                   schedule.Fk_Disciplina,
                   schedule.Fk_GrupoOpcaoDisciplinar,
                   schedule.Fk_ActividadeNaoLectiva,
                   schedule.Fk_Sala,
                   "",
                   "",
                   0,
                   0,
                   "",
                   "",
                   "",
                   schedule.Fk_TipoDisciplina,
                   "",
                   "",
                   schedule.AplicacaoOrigem,
                   schedule.AtividadeAberta,
                   schedule.Fk_ProfessorActividadeNaoLectiva,
                   verificaTemTurno)
        End Sub

        ''' <summary>
        ''' Separate constructor that does not chain. Dia keeps any time part, and the hours are
        ''' stored unformatted. ModalidadeDeEnsino stays at the enum's default value, HasBout stays
        ''' False, and AplicacaoOrigem keeps its initialiser. FK_TipoDisciplina is not assigned.
        ''' </summary>
        Public Sub New(pkHorario As Integer, dia As Date, horaInicio As String, horaTermo As String, numeroTurno As Integer, grupoApoio As String,
                       fkProfessor As Integer, fkTurma As Integer, fkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer,
                       fkActividadeNaoLectiva As Integer, fkSala As Integer, disciplina As String, sala As String,
                       fkOfertaTurno As Integer, fkOfertaCurricular As Integer, professor As String, actividade As String,
                       disciplinaExtenso As String, fkTipoDisciplina As Integer, alunosArticulado As String,
                       ano As String, turma As String, fkMatricula As Integer, fkAluno As Integer, fkGrupoAlunos As Integer,
                       fkProfessorActividadeNaoLectiva As Integer)

            Me.Dia = dia
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
            Me.FK_Professor = fkProfessor
            Me.Professor = professor
            Me.FK_Turma = fkTurma
            Me.Turma = turma
            Me.FK_Disciplina = fkDisciplina
            Me.Disciplina = disciplina
            Me.DisciplinaSigla = DisciplinaSigla
            Me.FK_GrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar
            Me.FK_Sala = fkSala
            Me.Sala = sala
            Me.FK_Matricula = fkMatricula
            Me.FK_Aluno = fkAluno
            Me.AlunosArticulado = alunosArticulado
            Me.Ano = ano
            Me.DisciplinaExtenso = disciplinaExtenso
            Me.FK_OfertaCurricular = fkOfertaCurricular
            Me.FK_OfertaTurno = fkOfertaTurno
            Me.GrupoApoio = grupoApoio
            ' This constructor alone initialises ListaAlunos and ListaTurmas to empty strings;
            ' elsewhere they stay Nothing until set.
            Me.ListaAlunos = ""
            Me.ListaTurmas = ""
            Me.NumeroTurno = numeroTurno
            Me.PK_Horario = pkHorario
            ' The fkGrupoAlunos argument is stored in FK_HorarioAlunosDisciplinaProfessor, not in
            ' a property of its own name.
            Me.FK_HorarioAlunosDisciplinaProfessor = fkGrupoAlunos
            Me.FK_ActividadeNaoLectiva = fkActividadeNaoLectiva
            Me.FK_ProfessorActividadeNaoLectiva = fkProfessorActividadeNaoLectiva
            Me.Actividade = actividade
        End Sub

        ''' <summary>
        ''' The initialiser only survives for objects built by the non-chaining constructor; the
        ''' main constructor always overwrites it with its AppItem argument.
        ''' </summary>
        Public Property AplicacaoOrigem As MilaLia.Core.Shared.AppItem = MilaLia.Core.Shared.AppItem.EB_EnsinoBasico

        ''' <summary>
        ''' Builds the short cell label. EFA returns only subject and room; every other modality
        ''' gets subject, an optional turno suffix and the room in parentheses.
        ''' </summary>
        Public Function Celula() As String

            If _modalidadeDeEnsino = ModalidadeDeEnsino.EFA Then
                Return CelulaEFA()
            Else
                'Celula EnsinoRegular / Recorrente /Profissional
                Dim a As String = "{0}{1} ({2})"
                ' The template already has a leading space, so the suffix sits between the subject
                ' and the room.
                Dim turno As String = " (T{0})"
                If HasBout Then
                    ' For Profissional with NumeroTurno 0 the placeholder gets the letter T,
                    ' giving " (TT)" instead of " (T0)".
                    If Me.ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional AndAlso
                        NumeroTurno = 0 Then
                        turno = String.Format(turno, "T")
                    Else
                        ' Example: Disciplina "MAT", NumeroTurno 2, HasBout True and Sala "A1"
                        ' produce "MAT (T2) (A1)"; with HasBout False the result is "MAT (A1)".
                        turno = String.Format(turno, NumeroTurno)
                    End If

                Else
                    turno = ""
                End If

                Return a.FormatWith(Disciplina, turno, Sala)
            End If
        End Function

        ''' <summary>
        ''' The EFA label never includes the turno, whatever HasBout holds.
        ''' </summary>
        Public Function CelulaEFA() As String
            Return "{0} ({1})".FormatWith(Disciplina, Sala)
        End Function

        ''' <summary>
        ''' Same shape as the EFA label but with the activity text. It suits entries built for
        ''' non-teaching activities, where Disciplina may be empty.
        ''' </summary>
        Public Function CelulaAtividade() As String
            Return "{0} ({1})".FormatWith(Actividade, Sala)
        End Function

        ''' <summary>
        ''' Long description. It joins the Agrupado entries, made distinct by Professor, with
        ''' commas, then adds subject, turno, year plus class, room and hours. The turno is printed
        ''' as T followed by NumeroTurno even when HasBout is False, and an empty Agrupado leaves
        ''' the leading part empty.
        ''' </summary>
        Public Function CelulaExtenso() As String
            Return "{0}, aula de {1} (T{2}), ao {3}{4}, na sala '{5}', das {6} às {7}".FormatWith(String.Join(", ", Agrupado.Distinct(Function(x) x.Professor)), DisciplinaExtenso, NumeroTurno, Ano,
                                                            Turma, Sala, HoraInicio, HoraTermo)
        End Function

        ''' <summary>
        ''' Returns the same flag as HasBout, so it reflects only what the main constructor
        ''' computed.
        ''' </summary>
        Public Function TemTurnos() As Boolean
            Return _HasBout
        End Function

        ''' <summary>
        ''' Any positive activity key marks the slot as a role (cargo); 0 or a negative key does
        ''' not.
        ''' </summary>
        Public Function ECargo() As Boolean
            Return FK_ActividadeNaoLectiva > 0
        End Function

        ''' <summary>
        ''' VB string comparison treats Nothing as equal to "", so a GrupoApoio of Nothing counts as
        ''' no support group.
        ''' </summary>
        Public Function EApoio() As Boolean
            Return GrupoApoio <> ""
        End Function

        ''' <summary>
        ''' A slot counts as a class slot only when it is neither a role nor support. A slot with
        ''' both an activity key and a group is both ECargo and EApoio, and not ETurma.
        ''' </summary>
        Public Function ETurma() As Boolean
            Return Not ECargo() AndAlso Not EApoio()
        End Function

        ''' <summary>
        ''' Decides whether the subject is split into turnos. EFA and Recorrente never are. Any
        ''' other modality needs no lookup unless NumeroTurno is exactly 1, where a TurmaService
        ''' instance is asked. It reads NumeroTurno, FK_Turma, FK_Disciplina and FK_OfertaTurno,
        ''' which the main constructor assigns before calling it.
        ''' </summary>
        Private Function CheckIfHasBout() As Boolean
            If Me.ModalidadeDeEnsino = ModalidadeDeEnsino.EFA Then
                Return False
            ElseIf Me.ModalidadeDeEnsino = ModalidadeDeEnsino.Recorrente Then
                Return False
            Else
                ' Any turno number other than 1, including 0, is taken as proof of turnos without
                ' a query.
                If NumeroTurno <> 1 Then
                    Return True
                Else
                    If Me.ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional Then
                        ' Professional courses are checked per class and subject through the
                        ' BriteRix.DAL service.
                        Dim t As New BriteRix.DAL.TurmaService()
                        Return t.VerificaDisciplinaTemTurno(FK_Turma, FK_Disciplina)
                    Else
                        ' With no valid shift-offer key there is nothing to look up, so the answer
                        ' is False without a query. This is always the case for objects built from
                        ' a Horario entity.
                        If FK_OfertaTurno <= 0 Then
                            Return False
                        Else
                            Dim t As New EnsinoBasico.TurmaService()
                            Return t.VerificaDisciplinaTemTurno(FK_OfertaTurno)
                        End If
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Written only by the main constructor, and only when verificaTemTurno is True; otherwise
        ''' it stays False.
        ''' </summary>
        Private _HasBout As Boolean

        Private _modalidadeDeEnsino As ModalidadeDeEnsino
        Public Property ModalidadeDeEnsino() As ModalidadeDeEnsino
            Get
                Return _modalidadeDeEnsino
            End Get
            Set(ByVal value As ModalidadeDeEnsino)
                ' Changing the modality after construction does not recompute _HasBout, so Celula
                ' keeps the turno decision made for the original modality.
                If _modalidadeDeEnsino <> value Then
                    _modalidadeDeEnsino = value
                End If
            End Set
        End Property

        ReadOnly Property HasBout() As Boolean
            Get
                Return _HasBout
            End Get
        End Property

        ''' <summary>
        ''' Copied from the ActAberta argument by the main constructor; the overloads without that
        ''' argument pass False.
        ''' </summary>
        Public Property ActividadeAberta As Boolean = False


        ''' <summary>
        ''' Usado para actividade não lectiva e articulado, semelhante a fk_ActividadeNaoLectiva
        ''' </summary>
        Public Property FK_ProfessorActividadeNaoLectiva As Integer

        ''' <summary>
        ''' Starts as an empty list, so CelulaExtenso can enumerate it before any entries are added.
        ''' </summary>
        Public Property Agrupado As New List(Of DTOHorarioAgrupado)

        ''' <summary>
        ''' If HoraInicio is not a recognisable date/time, it falls back to midnight of Dia.
        ''' Otherwise it parses the day text from To_ddmmyyyy_ZeroPadded plus the hour text
        ''' together, using the current culture, so that day text must be readable in it.
        ''' </summary>
        Public Function DataInicio() As Date
            If Not IsDate(HoraInicio) Then Return Dia.Date
            Dim d = Dia.To_ddmmyyyy_ZeroPadded

            Return Date.Parse(d & " " & HoraInicio)
        End Function

        Public Function DataTermo() As Date
            ' This checks HoraInicio, as DataInicio does, and HoraTermo, and falls back to midnight of Dia.
            If Not IsDate(HoraInicio) OrElse Not IsDate(HoraTermo) Then Return Dia.Date
            Dim d = Dia.To_ddmmyyyy_ZeroPadded

            ' The end time is first placed on the same day as the start.
            Dim f = Date.Parse(d & " " & HoraTermo)
            Dim i = DataInicio()

            ' Handles slots that cross midnight: a start of 23:00 and an end of 01:00 on day D
            ' give an end before the start, so the end moves to 01:00 on day D+1. Equal times are
            ' left unchanged.
            If f < i Then f = f.AddDays(1)
            Return f
        End Function

        Public Property ListaTurmas As String
        Public Property ListaAlunos As String
        ''' <summary>
        ''' Has no initialiser, so it is Nothing until a caller assigns a list.
        ''' </summary>
        Public Property AlunosDetalhes As List(Of DTOAlunoDetalhes)
        Public Property FK_HorarioAlunosDisciplinaProfessor As Integer
        Public Property AlunosArticulado As String

        Public Property VerificaTemTurno As Boolean

        Public Property DisciplinaSigla As String

        Public Property FK_Aluno As Integer

        Public Property FK_Matricula As Integer

        ''' <summary>
        ''' HoraExtra, HoraLetiva and AtribuidaHorarioInicial are left False by every constructor in
        ''' this class; they change only when a caller sets them.
        ''' </summary>
        Public Property HoraExtra As Boolean = False

        Public Property HoraLetiva As Boolean = False

        Public Property AtribuidaHorarioInicial As Boolean = False

    End Class
End Namespace
