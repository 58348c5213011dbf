' Flattens one of three schedule source objects (DTOHorarioDocente, DTOHorarioDocenteConjunto or
' DTOHorario) into a DTOHorarioDocenteConjuntoWebApi. Each constructor first runs the
' parameterless New(), so the defaults and empty lists exist, and then copies scalar fields and
' snapshots the source's flag methods. It also marks the start and end dates as UTC and builds
' TurmasAgrupadas from (turma, oferta turno) pairs. OfertaTurno() turns TurmasAgrupadas back into
' tuples, so a value built from a DTOHorarioDocenteConjunto gives back the same pairs it was
' given.
Imports MilaLia.Core.Shared

Namespace DALDTOs
    Partial Public Class DTOHorarioDocenteConjuntoWebApi

        Public Sub New(horario As DTOHorarioDocente)

            ' Must run first: it creates the empty GruposApoio list that the Add further down
            ' relies on, and sets defaults for anything not copied.
            Me.New()

            PK_Horario = horario.PK_Horario
            Dia = horario.Dia
            HoraInicio = horario.HoraInicio
            HoraTermo = horario.HoraTermo
            NumeroTurno = horario.NumeroTurno
            GrupoApoio = horario.GrupoApoio
            FK_Professor = horario.FK_Professor
            FK_Turma = horario.FK_Turma
            FK_Disciplina = horario.FK_Disciplina
            FK_GrupoOpcaoDisciplinar = horario.FK_GrupoOpcaoDisciplinar
            FK_ActividadeNaoLectiva = horario.FK_ActividadeNaoLectiva
            FK_Sala = horario.FK_Sala
            Disciplina = horario.Disciplina
            Sala = horario.Sala
            FK_OfertaTurno = horario.FK_OfertaTurno
            FK_OfertaCurricular = horario.FK_OfertaCurricular
            Cargo = horario.Cargo
            Turma = horario.Turma
            Ano = horario.Ano
            FK_TipoDisciplina = horario.FK_TipoDisciplina
            Professor = horario.Professor
            DisciplinaExtenso = horario.DisciplinaExtenso
            ModalidadeDeEnsino = horario.ModalidadeDeEnsino
            IDTempoLetivo = horario.IDTempoLetivo
            ' These flags are evaluated once on the source and stored as plain Booleans, so later
            ' changes to the source are not reflected here.
            TemTurnos = horario.TemTurnos()
            ECargo = horario.ECargo()
            EApoio = horario.EApoio()
            ETurma = horario.ETurma()
            ' Fixed to False for this source, whereas the DTOHorarioDocenteConjunto overload
            ' copies the source's own EConjunto().
            EConjunto = False
            FK_ProfessorActividadeNaoLectiva = horario.FK_ProfessorActividadeNaoLectiva

            ' SpecifyKind only relabels the Kind as Utc and does not shift the clock value, so a
            ' source value of 08:30 stays 08:30 but is now tagged as UTC.
            Inicio = DateTime.SpecifyKind(horario.DataInicio(), DateTimeKind.Utc)
            Termo = DateTime.SpecifyKind(horario.DataTermo(), DateTimeKind.Utc)
            Descricao = horario.Celula
            DescricaoExtenso = horario.CelulaExtenso
            FK_ProfessorActividadeNaoLectiva = horario.FK_ProfessorActividadeNaoLectiva

            AplicacaoOrigem = horario.AplicacaoOrigem
            ActividadeAberta = horario.ActividadeAberta


            'Adição de turmas(oferta turno)
            TurmasAgrupadas = New List(Of HorarioDocenteConjuntoTurmasAgrupadas)
            ' A single source yields exactly one pair, built from its own FK_Turma and
            ' FK_OfertaTurno, so OfertaTurno() later returns a one-element list.
            TurmasAgrupadas.Add(New HorarioDocenteConjuntoTurmasAgrupadas() With {.FK_Turma = horario.FK_Turma,
                                                                        .FK_OfertaTurno = horario.FK_OfertaTurno})

            'Adição dos grupos
            If (EApoio()) Then
                ' Appends to the list created by New(); when EApoio is False, GruposApoio stays
                ' empty even though GrupoApoio was copied.
                GruposApoio.Add(GrupoApoio)
            End If

            ' The source's FK_HorarioAlunosDisciplinaProfessor is stored under a different
            ' property name here.
            IdAlunosDisciplinaProfessor = horario.FK_HorarioAlunosDisciplinaProfessor

        End Sub

        Public Sub New(horario As DTOHorarioDocenteConjunto)
            Me.New()

            PK_Horario = horario.PK_Horario
            Dia = horario.Dia
            HoraInicio = horario.HoraInicio
            HoraTermo = horario.HoraTermo
            NumeroTurno = horario.NumeroTurno
            GrupoApoio = horario.GrupoApoio
            FK_Professor = horario.FK_Professor
            FK_Turma = horario.FK_Turma
            FK_Disciplina = horario.FK_Disciplina
            FK_GrupoOpcaoDisciplinar = horario.FK_GrupoOpcaoDisciplinar
            FK_ActividadeNaoLectiva = horario.FK_ActividadeNaoLectiva
            FK_Sala = horario.FK_Sala
            Disciplina = horario.Disciplina
            Sala = horario.Sala
            FK_OfertaTurno = horario.FK_OfertaTurno
            FK_OfertaCurricular = horario.FK_OfertaCurricular
            Cargo = horario.Cargo
            Turma = horario.Turma
            Ano = horario.Ano
            FK_TipoDisciplina = horario.FK_TipoDisciplina
            Professor = horario.Professor
            DisciplinaExtenso = horario.DisciplinaExtenso
            ModalidadeDeEnsino = horario.ModalidadeDeEnsino
            IDTempoLetivo = horario.IDTempoLetivo
            TemTurnos = horario.TemTurnos()
            ECargo = horario.ECargo()
            EApoio = horario.EApoio()
            ETurma = horario.ETurma()
            EConjunto = horario.EConjunto()
            Inicio = DateTime.SpecifyKind(horario.DataInicio(), DateTimeKind.Utc)
            Termo = DateTime.SpecifyKind(horario.DataTermo(), DateTimeKind.Utc)
            Descricao = horario.Celula
            DescricaoExtenso = horario.CelulaExtenso
            FK_ProfessorActividadeNaoLectiva = horario.FK_ProfessorActividadeNaoLectiva

            AplicacaoOrigem = horario.AplicacaoOrigem
            ActividadeAberta = horario.ActividadeAberta


            'Adição das turmas (oferta turno)
            TurmasAgrupadas = New List(Of HorarioDocenteConjuntoTurmasAgrupadas)
            ' Each source tuple becomes one entry, with Item1 as FK_Turma and Item2 as
            ' FK_OfertaTurno. For example, {(12,3),(15,4)} gives two entries, and an empty source
            ' list gives an empty TurmasAgrupadas.
            TurmasAgrupadas.AddRange(horario.OfertaTurno.Select(Function(turmaTurno) New HorarioDocenteConjuntoTurmasAgrupadas With {.FK_Turma = turmaTurno.Item1,
                                                                        .FK_OfertaTurno = turmaTurno.Item2}))

            'Adição dos grupos
            If (EApoio()) Then
                ' Replaces the empty list from New() with a new list holding the source's groups;
                ' unlike the single-source overloads, GrupoApoio itself is not added.
                GruposApoio = horario.Grupos.ToList()
            End If

            IdAlunosDisciplinaProfessor = horario.FK_HorarioAlunosDisciplinaProfessor

        End Sub

        Public Sub New(horario As DTOHorario)
            Me.New()

            PK_Horario = horario.PK_Horario
            Dia = horario.Dia
            HoraInicio = horario.HoraInicio
            HoraTermo = horario.HoraTermo
            NumeroTurno = horario.NumeroTurno
            GrupoApoio = horario.GrupoApoio
            FK_Professor = horario.FK_Professor
            FK_Turma = horario.FK_Turma
            FK_Disciplina = horario.FK_Disciplina
            FK_GrupoOpcaoDisciplinar = horario.FK_GrupoOpcaoDisciplinar
            FK_ActividadeNaoLectiva = horario.FK_ActividadeNaoLectiva
            FK_Sala = horario.FK_Sala
            Disciplina = horario.Disciplina
            Sala = horario.Sala
            FK_OfertaTurno = horario.FK_OfertaTurno
            FK_OfertaCurricular = horario.FK_OfertaCurricular
            ' DTOHorario supplies this value through its Actividade member rather than a Cargo
            ' member.
            Cargo = horario.Actividade
            Turma = horario.Turma
            Ano = horario.Ano
            FK_TipoDisciplina = horario.FK_TipoDisciplina
            Professor = horario.Professor
            DisciplinaExtenso = horario.DisciplinaExtenso
            ModalidadeDeEnsino = horario.ModalidadeDeEnsino
            IDTempoLetivo = horario.IDTempoLetivo
            TemTurnos = horario.TemTurnos()
            ECargo = horario.ECargo()
            EApoio = horario.EApoio()
            ETurma = horario.ETurma()
            EConjunto = False
            FK_ProfessorActividadeNaoLectiva = horario.FK_ProfessorActividadeNaoLectiva

            Inicio = DateTime.SpecifyKind(horario.DataInicio(), DateTimeKind.Utc)
            Termo = DateTime.SpecifyKind(horario.DataTermo(), DateTimeKind.Utc)
            Descricao = horario.Celula
            DescricaoExtenso = horario.CelulaExtenso
            FK_ProfessorActividadeNaoLectiva = horario.FK_ProfessorActividadeNaoLectiva

            AplicacaoOrigem = horario.AplicacaoOrigem
            ActividadeAberta = horario.ActividadeAberta


            'adição de turmas
            TurmasAgrupadas = New List(Of HorarioDocenteConjuntoTurmasAgrupadas)
            TurmasAgrupadas.Add(New HorarioDocenteConjuntoTurmasAgrupadas() With {.FK_Turma = horario.FK_Turma,
                                                                        .FK_OfertaTurno = horario.FK_OfertaTurno})

            'Adição dos grupos
            If (EApoio()) Then
                GruposApoio.Add(GrupoApoio)
            End If

            IdAlunosDisciplinaProfessor = horario.FK_HorarioAlunosDisciplinaProfessor
        End Sub


        ''' <summary>
        ''' Rebuilds (FK_Turma, FK_OfertaTurno) tuples in TurmasAgrupadas order into a fresh list,
        ''' so callers can modify the result without touching TurmasAgrupadas.
        ''' </summary>
        Public Function OfertaTurno() As List(Of System.Tuple(Of Integer, Integer))
            Dim toReturn As New List(Of System.Tuple(Of Integer, Integer))

            toReturn.AddRange(TurmasAgrupadas.Select(Function(turmaTurno) Tuple.Create(turmaTurno.FK_Turma, turmaTurno.FK_OfertaTurno)))

            Return toReturn
        End Function

    End Class
End Namespace
