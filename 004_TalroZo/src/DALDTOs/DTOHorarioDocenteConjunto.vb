' Represents one teacher timetable cell that can join several timetable entries, such as one
' lesson given to more than one class at once. Each constructor fills the inherited single-entry
' data and, through the field constructor, seeds the per-class collections with that entry.
' Further entries are merged by calling AddAll, which spreads one entry across lists and
' dictionaries keyed by class id, shift offer id or entry id. Celula and CelulaExtenso then build
' the cell text from those collections, asking TurmaService classes whether each class shows a
' shift number. EConjunto tells whether more than one entry was merged.
Imports TalroZo.EnsinoBasico
Imports TalroZo.DALDTOs
Imports MilaLia.Core.Extensions

Namespace DALDTOs
Public Class DTOHorarioDocenteConjunto
    Inherits DTOHorarioDocente

    ''' <summary>
    ''' Holds one (class id, entry id) pair per AddAll call; repeating a pair adds a duplicate,
    ''' which still counts towards EConjunto.
    ''' </summary>
    Dim _Horarios As New List(Of Tuple(Of Integer, Integer))
    ''' <summary>
    ''' Keyed by class id, so a later AddAll for the same class overwrites the stored name; the
    ''' curricular offer and year dictionaries below behave the same way.
    ''' </summary>
    Dim _Turmas As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Holds one (class id, shift offer id) pair per AddAll call; GetTextoTurmasETurnos searches it
    ''' from shift offer back to class.
    ''' </summary>
    Dim _OfertaTurno As New List(Of Tuple(Of Integer, Integer))
    Dim _OfertaCurricular As New Dictionary(Of Integer, Integer)
    Dim _TurmasAnos As New Dictionary(Of Integer, String)
    ''' <summary>
    ''' Maps shift offer id to shift number; each key yields one text piece, so classes sharing a
    ''' shift offer appear only once.
    ''' </summary>
    Dim _Turnos As New Dictionary(Of Integer, Integer)
    ''' <summary>
    ''' Maps entry id to group name; only Grupos and the support cell text read it.
    ''' </summary>
    Dim _Grupos As New Dictionary(Of Integer, String)
    Dim _HashCode As String = ""


    Public ReadOnly Property OfertaTurno() As List(Of Tuple(Of Integer, Integer))
        Get
            Return _OfertaTurno
        End Get
    End Property

    Public ReadOnly Property Turmas() As Dictionary(Of Integer, String)
        Get
            Return _Turmas
        End Get
    End Property

    ''' <summary>
    ''' Yields each distinct group name across all merged entries, and it is evaluated again on
    ''' every enumeration.
    ''' </summary>
    Public ReadOnly Property Grupos() As IEnumerable(Of String)
        Get
            Return _Grupos.Select(Function(x)
                                      Return x.Value
                                  End Function).Distinct()
        End Get
    End Property

    Public ReadOnly Property Horarios() As List(Of Tuple(Of Integer, Integer))
        Get
            Return _Horarios
        End Get
    End Property

    Public ReadOnly Property HashCode() As String
        Get
            ' The first read creates a new GUID string and keeps it, so the value is stable per
            ' instance but unrelated to the data: two instances with identical fields get
            ' different values.
            If _HashCode.NullOrEmpty Then _HashCode = System.Guid.NewGuid.ToString
            Return _HashCode
        End Get
    End Property

    ''' <summary>
    ''' Copies a DTOHorarioDocente; the properties set after the chained call are not parameters of
    ''' the field constructor, so they must be copied here.
    ''' </summary>
    Sub New(horario As DTOHorarioDocente)
        Me.New(horario.PK_Horario,
                   horario.Dia,
                   horario.HoraInicio,
                   horario.HoraTermo,
                   horario.NumeroTurno,
                   horario.GrupoApoio,
                   horario.FK_Professor,
                   horario.FK_Turma,
                   horario.FK_Disciplina,
                   horario.FK_GrupoOpcaoDisciplinar,
                   horario.FK_ActividadeNaoLectiva,
                   horario.FK_Sala,
                   horario.Disciplina,
                   horario.Sala,
                   horario.FK_OfertaTurno,
                   horario.FK_OfertaCurricular,
                   horario.Cargo,
                   horario.Turma,
                   horario.Ano, horario.FK_TipoDisciplina, horario.DisciplinaExtenso,
                   horario.FK_ProfessorActividadeNaoLectiva)

        MyBase.AplicacaoOrigem = horario.AplicacaoOrigem
        MyBase.ActividadeAberta = horario.ActividadeAberta
        MyBase.ModalidadeDeEnsino = horario.ModalidadeDeEnsino
        MyBase.IDTempoLetivo = horario.IDTempoLetivo
        MyBase.Professor = horario.Professor
        MyBase.ListaAlunos = horario.ListaAlunos
        MyBase.FK_HorarioAlunosDisciplinaProfessor = horario.FK_HorarioAlunosDisciplinaProfessor
        MyBase.ListaTurmas = horario.ListaTurmas
        MyBase.AlunosArticulado = horario.AlunosArticulado
    End Sub

    ''' <summary>
    ''' Passes the DTOHorario's Actividade where the other constructor passes Cargo, and copies the
    ''' same extra properties except AplicacaoOrigem and ActividadeAberta.
    ''' </summary>
    Sub New(horario As DTOHorario)
        Me.New(horario.PK_Horario,
                   horario.Dia,
                   horario.HoraInicio,
                   horario.HoraTermo,
                   horario.NumeroTurno,
                   horario.GrupoApoio,
                   horario.FK_Professor,
                   horario.FK_Turma,
                   horario.FK_Disciplina,
                   horario.FK_GrupoOpcaoDisciplinar,
                   horario.FK_ActividadeNaoLectiva,
                   horario.FK_Sala,
                   horario.Disciplina,
                   horario.Sala,
                   horario.FK_OfertaTurno,
                   horario.FK_OfertaCurricular,
                   horario.Actividade,
                   horario.Turma,
                   horario.Ano, horario.FK_TipoDisciplina, horario.DisciplinaExtenso,
                  horario.FK_ProfessorActividadeNaoLectiva)
        MyBase.ModalidadeDeEnsino = horario.ModalidadeDeEnsino
        MyBase.IDTempoLetivo = horario.IDTempoLetivo
        MyBase.Professor = horario.Professor
        MyBase.ListaAlunos = horario.ListaAlunos
        MyBase.FK_HorarioAlunosDisciplinaProfessor = horario.FK_HorarioAlunosDisciplinaProfessor
        MyBase.ListaTurmas = horario.ListaTurmas
        MyBase.AlunosArticulado = horario.AlunosArticulado
    End Sub

    Sub New(pkHorario As Integer, dia As DateTime,
                    horainicio As String, horatermo As String,
                    turno As Integer, grupo As String, fkProfessor As Integer, fkTurma As Integer,
                    fkDisciplina As Integer, fkGrupoOpcaoDisciplinar As Integer, fkActividadeNaoLectiva As Integer,
                    fkSala As Integer, disciplina As String, sala As String, fkOfertaTurno As Integer, fkOfertaCurricular As Integer,
                    cargo As String,
                    turma As String,
                    ano As String, fkTipoDisciplina As Integer, disciplinaExtenso As String, fkProfessorActividadeNaoLectiva As Integer)
        MyBase.New(pkHorario, dia, horainicio, horatermo, turno, grupo, fkProfessor, fkTurma, fkDisciplina, fkGrupoOpcaoDisciplinar, fkActividadeNaoLectiva, fkSala, disciplina, sala, fkOfertaTurno, fkOfertaCurricular, cargo, turma, ano, fkTipoDisciplina, "", disciplinaExtenso, fkProfessorActividadeNaoLectiva)

        ' Registers this entry in the collections, so a single-entry instance still renders its
        ' own class in the cell text and EConjunto starts false.
        AddAll(fkTurma, turma, pkHorario, fkOfertaTurno, fkOfertaCurricular, ano, turno, grupo)
    End Sub

    ''' <summary>
    ''' Merges one more timetable entry: only its class, entry, offer, year, shift and group values
    ''' are recorded, while the inherited fields keep describing the first entry.
    ''' </summary>
    Public Sub AddAll(pkTurma As Integer, turma As String, pkHorario As Integer, pkOfertaTurno As Integer, pkOfertaCurricular As Integer, ano As String, turno As Integer, grupo As String)
        AddHorario(pkTurma, pkHorario)
        AddTurma(pkTurma, turma)
        AddOfertaTurno(pkTurma, pkOfertaTurno)
        AddOfertaCurricular(pkTurma, pkOfertaCurricular)
        AddAnoDaTurma(pkTurma, ano)
        AddTurno(pkOfertaTurno, turno)
        AddGrupo(pkHorario, grupo)

    End Sub

    Private Sub AddHorario(pkTurma As Integer, pkHorario As Integer)
        _Horarios.Add(Tuple.Create(pkTurma, pkHorario))
    End Sub

    Private Sub AddTurma(pkTurma As Integer, turma As String)
        _Turmas(pkTurma) = turma
    End Sub

    Private Sub AddOfertaTurno(pkTurma As Integer, pkOfertaTurno As Integer)
        _OfertaTurno.Add(Tuple.Create(pkTurma, pkOfertaTurno))
    End Sub

    Private Sub AddOfertaCurricular(pkTurma As Integer, pkOfertaCurricular As Integer)
        _OfertaCurricular(pkTurma) = pkOfertaCurricular
    End Sub

    Private Sub AddAnoDaTurma(pkTurma As Integer, designacao As String)
        _TurmasAnos(pkTurma) = designacao
    End Sub

    Private Sub AddTurno(pkOfertaTurno As Integer, turno As Integer)
        _Turnos(pkOfertaTurno) = turno
    End Sub

    Private Sub AddGrupo(pkHorario As Integer, grupo As String)
        _Grupos(pkHorario) = grupo
    End Sub

    Private Function GetTextoTurmasETurnos() As List(Of String)
        Dim Resultado As New List(Of String)
        Dim TurmaSVC As New TalroZo.EnsinoBasico.TurmaService

        For Each _t As KeyValuePair(Of Integer, Integer) In _Turnos

            Dim _Turno As String = _t.Value.ToString
            ' Takes the first class registered with this shift offer; First would throw if there
            ' were none, but AddAll always fills both collections together.
            Dim pkTurma As Integer = _OfertaTurno.Where(Function(x) x.Item2 = _t.Key).First().Item1

            ' Direct indexing throws KeyNotFoundException unless AddAll registered this class.
            Dim ano As String = _TurmasAnos(pkTurma)
            Dim turma As String = _Turmas(pkTurma)

            ' Every class is checked against the FK_Disciplina of the first entry.
            Dim comTurnos As Boolean = CheckIfHasBout(pkTurma, FK_Disciplina, _t.Key, ModalidadeDeEnsino)

            ' In professional courses, shift 0 on a class that has shifts is shown as T, so the
            ' suffix reads TT instead of T0.
            If comTurnos AndAlso ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional AndAlso _Turno = "0" Then
                _Turno = "T"
            End If

            ' Example: year 7, class A and shift 2 with shifts give 7 A T2, and without shifts
            ' they give 7 A; Trim drops the leading space when the year is empty.
            Resultado.Add(Trim("{0} {1}{2}".FormatWith(ano, turma, If(comTurnos, " T{0}".FormatWith(_Turno), ""))))
        Next

        Return Resultado
    End Function

    ''' <summary>
    ''' Cargo and student-list cells keep the base text; other cells list every merged class instead
    ''' of only the first one.
    ''' </summary>
    Public Overrides Function Celula() As String
        If Me.ECargo Then
            Return MyBase.Celula()
        End If

        If Me.EDisciplinaAlunos Then
            Return MyBase.Celula()
        End If

        Dim x As String = "{0} {1} - {2}"
        If Me.EApoio Then
            ' Example: subject Mat, groups A and B and room S1 give Mat (A) / (B) - S1; Sala is
            ' the room of the first entry.
            Return x.FormatWith(Disciplina, String.Join(" / ", _Grupos.Select(Function(y)
                                                                          Return "({0})".FormatWith(y.Value)
                                                                      End Function)), Sala)
        ElseIf ModalidadeDeEnsino = ModalidadeDeEnsino.EFA Then
            ' EFA uses only the inherited Turma of the first entry, not the merged classes.
            Return "{0} - {1} - {2}".FormatWith(Me.Disciplina, Me.Turma, Sala)
        Else
            ' Example: Mat - 7 A T1 / 7 B T1 - S1.
            Return "{0} - {1} - {2}".FormatWith(Me.Disciplina, String.Join(" / ", GetTextoTurmasETurnos), Sala)
        End If
    End Function

    Public Overrides Function CelulaExtenso() As String
        ' Cargo, support and student-list cells reuse Celula, so they never produce the long
        ' sentence below.
        If Me.ECargo OrElse Me.EApoio Then
            Return Celula()
        ElseIf Me.EDisciplinaAlunos Then
            Return Celula()
        End If

        ' Example: teacher P, subject Matemática, shift 1, classes 7 A / 7 B, room S1 and times
        ' 08:00 to 08:50 fill each placeholder in order.
        Dim x As String = "{0}, aula de {1} (T{2}), aos {3}, na sala '{4}', das {5} às {6}"
        Return x.FormatWith(Professor, DisciplinaExtenso, NumeroTurno, String.Join(" / ", GetTextoTurmasETurnos), Sala, HoraInicio, HoraTermo)
    End Function

    Public Function EConjunto() As Boolean
        ' This is true only after a second AddAll call, because the constructor already registers
        ' one pair.
        Return _Horarios.Count > 1
    End Function

    ''' <summary>
    ''' Returns true whenever this entry's NumeroTurno is not 1, without calling a service.
    ''' Otherwise the data layer answers, by class and subject for professional courses and by shift
    ''' offer for the others. The parameter named ModalidadeDeEnsino hides the property inside this
    ''' method.
    ''' </summary>
    Private Function CheckIfHasBout(FkTurma As Integer, FkDisciplina As Integer, FkOfertaTurno As Integer, ModalidadeDeEnsino As ModalidadeDeEnsino) As Boolean
        'Verifica se a disciplina tem mais que um turno
        If Me.NumeroTurno <> 1 Then
            Return True
        End If

        'No Profissional a disciplina pode não ter Bot mas a turma ter, por isso verifica o bot da turma caso a disciplina não tenha Bot
        If ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional Then
            Dim vSVC As New BriteRix.DAL.TurmaService
            Return vSVC.VerificaDisciplinaTemTurno(FkTurma, FkDisciplina)

            'Na modalidade do Basico e Secundario 
            'deve verificar o Bot associada à linha retornada consoante a oferta que foi sorteada no TT0001
        Else
            ' Verifica se a disciplina tem Bot
            Dim vSVCEB As New TurmaService
            Return vSVCEB.VerificaDisciplinaTemTurno(FkOfertaTurno)
        End If
    End Function

    ''' <summary>
    ''' Chooses the professional application item for professional courses and the basic one
    ''' otherwise. It then passes only the inherited fields of the first entry to
    ''' RascunhoFactory.GetKeySumarios, so merged classes do not change the key.
    ''' </summary>
    Public Function GetKeyRascunho() As String

        Dim Modalidade As MilaLia.Core.Shared.AppItem = MilaLia.Core.Shared.AppItem.MILALIA_EB
        If ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional Then
            Modalidade = MilaLia.Core.Shared.AppItem.MILALIA_PRO
        End If

        Return InovarDal.DataAcessFactorys.RascunhoFactory.GetKeySumarios(Dia, HoraInicio, HoraTermo, NumeroTurno, GrupoApoio, FK_Professor, FK_Turma, FK_Disciplina, FK_GrupoOpcaoDisciplinar, FK_ActividadeNaoLectiva, FK_TipoDisciplina, Modalidade, FK_ProfessorActividadeNaoLectiva)

    End Function

End Class
End Namespace
