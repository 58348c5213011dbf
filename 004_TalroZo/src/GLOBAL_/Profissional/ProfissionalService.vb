' Gathers data for the professional teaching mode: its classes, the groups of joint lessons a
' teacher shares across classes, and the classes and teachers scheduled together in one lesson
' slot. Most public methods first check that the professional subsystem is present, and return an
' empty result or 0 when it is not or when a required key is 0. The joint-lesson lookups chain
' together. A group key yields its teacher, year, discipline and group number, and these feed the
' per-teacher query, whose list in turn picks a group for a timetable cell. Results come back as
' the two nested data classes declared here or as class DTOs.
Imports InovarDal.DALIDENT
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports MilaLia.Core.SQL
Imports BriteRix.DAL
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT
Imports TalroZo.DALDTOs
Imports SubSonic

Namespace GLOBAL_.Profissional
''' <summary>
''' All its methods are Shared and none keeps state between calls, so they can be called in any
''' order.
''' </summary>
Public Class ProfissionalService


    ''' <summary>
    ''' Read-only row for one joint-lesson group entry. Values are set only through the full
    ''' constructor, and the empty constructor leaves every key at 0. FK_OfertaTurnoTurma is filled
    ''' from the offer-turn primary key of the query row.
    ''' </summary>
    Public Class GruposAulasConjuntasProfissional
        Private _pkGrupoAulasConjuntas As Integer = 0
        Private _fkOfertaCurricular As Integer = 0
        Private _fkOfertaTurnoProfessor As Integer = 0
        Private _fkTurma As Integer = 0
        Private _fkDisciplina As Integer = 0
        Private _grupo As Integer = 0
        Private _numeroTurno As Integer = 0
        Private _fkOfertaTurnoTurma As Integer = 0

        Public ReadOnly Property PK_GrupoAulasConjuntas() As Integer
            Get
                Return _pkGrupoAulasConjuntas
            End Get
        End Property

        Public ReadOnly Property FK_OfertaCurricular() As Integer
            Get
                Return _fkOfertaCurricular
            End Get
        End Property
        Public ReadOnly Property FK_OfertaTurnoProfessor() As Integer
            Get
                Return _fkOfertaTurnoProfessor
            End Get
        End Property
        Public ReadOnly Property FK_Turma() As Integer
            Get
                Return _fkTurma
            End Get
        End Property

        Public ReadOnly Property FK_Disciplina() As Integer
            Get
                Return _fkDisciplina
            End Get
        End Property

        Public ReadOnly Property Grupo() As Integer
            Get
                Return _grupo
            End Get
        End Property

        Public ReadOnly Property NumeroTurno() As Integer
            Get
                Return _numeroTurno
            End Get
        End Property
        Public ReadOnly Property FK_OfertaTurnoTurma() As Integer
            Get
                Return _fkOfertaTurnoTurma
            End Get
        End Property


        Public Sub New()

        End Sub
        ''' <summary>
        ''' All arguments are positional Integers, so their order must match the call in
        ''' DaListaAulasConjuntasDoProfessor. Swapping two of them would still compile but would
        ''' silently mix up keys.
        ''' </summary>
        Public Sub New(ByVal pkGrupoAulasConjuntas As Integer, ByVal fkOfertaCurricular As Integer, ByVal fkOfertaTurnoProfessor As Integer, ByVal fkTurma As Integer, ByVal fkDisciplina As Integer, ByVal grupo As Integer, ByVal numeroTurno As Integer, ByVal fkOfertaTurnoTurma As Integer)
            _pkGrupoAulasConjuntas = pkGrupoAulasConjuntas
            _fkOfertaCurricular = fkOfertaCurricular
            _fkOfertaTurnoProfessor = fkOfertaTurnoProfessor
            _fkTurma = fkTurma
            _fkDisciplina = fkDisciplina
            _grupo = grupo
            _numeroTurno = numeroTurno
            _fkOfertaTurnoTurma = fkOfertaTurnoTurma
        End Sub
    End Class
    ''' <summary>
    ''' Mutable row for one class and teacher scheduled in a joint lesson on a given date and slot.
    ''' ListarTurmasEDocentesDoConjunto fills it with an object initialiser.
    ''' </summary>
    Public Class DetalhesTurmaConjuntoNoHorarioProfissional

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Overwrites this instance with the values of the argument and returns Me, so no new
        ''' object is created and the caller gets back the same reference. Grupo is not among the
        ''' copied fields, so it keeps this instance's value.
        ''' </summary>
        Public Function GetCopy(ByVal value As DetalhesTurmaConjuntoNoHorarioProfissional) As DetalhesTurmaConjuntoNoHorarioProfissional
            With value
                PK_Horario = .PK_Horario
                PK_Turma = .PK_Turma
                PK_Ano = .PK_Ano
                PK_Professor = .PK_Professor
                PK_Disciplina = .PK_Disciplina
                PK_OfertaTurno = .PK_OfertaTurno
                PK_OfertaCurricular = .PK_OfertaCurricular
                PK_GrupoOpcaoDisciplinar = .PK_GrupoOpcaoDisciplinar
                Professor = .Professor
                Ano = .Ano
                Turma = .Turma
                Turno = .Turno
                PK_Sala = .PK_Sala

            End With

            Return Me
        End Function



        ''' <summary>
        ''' Backing fields: the integer keys start at 0 and the strings at Nothing until a setter or
        ''' the initialiser assigns them.
        ''' </summary>
        Dim _PK_Horario As Integer
        Dim _PK_Turma As Integer
        Dim _PK_Ano As Integer
        Dim _PK_Professor As Integer
        Dim _PK_Disciplina As Integer
        Dim _PK_Sala As Integer
        Dim _PK_OfertaTurno As Integer
        Dim _PK_OfertaCurricular As Integer
        Dim _PK_GrupoOpcaoDisciplinar As Integer
        Dim _Grupo As Integer
        Dim _Professor As String
        Dim _Ano As String
        Dim _Turma As String
        Dim _Turno As Integer
        Public Property PK_Horario() As Integer
            Get
                Return _PK_Horario
            End Get
            Set(ByVal value As Integer)
                _PK_Horario = value
            End Set
        End Property
        Public Property PK_Turma() As Integer
            Get
                Return _PK_Turma
            End Get
            Set(ByVal value As Integer)
                _PK_Turma = value
            End Set
        End Property
        Public Property PK_Ano() As Integer
            Get
                Return _PK_Ano
            End Get
            Set(ByVal value As Integer)
                _PK_Ano = value
            End Set
        End Property
        Public Property PK_Professor() As Integer
            Get
                Return _PK_Professor
            End Get
            Set(ByVal value As Integer)
                _PK_Professor = value
            End Set
        End Property


        Public Property PK_Disciplina() As Integer
            Get
                Return _PK_Disciplina
            End Get
            Set(ByVal value As Integer)
                _PK_Disciplina = value
            End Set
        End Property
        Public Property PK_Sala() As Integer
            Get
                Return _PK_Sala
            End Get
            Set(ByVal value As Integer)
                _PK_Sala = value
            End Set
        End Property
        Public Property PK_OfertaTurno() As Integer
            Get
                Return _PK_OfertaTurno
            End Get
            Set(ByVal value As Integer)
                _PK_OfertaTurno = value
            End Set
        End Property
        Public Property PK_OfertaCurricular() As Integer
            Get
                Return _PK_OfertaCurricular
            End Get
            Set(ByVal value As Integer)
                _PK_OfertaCurricular = value
            End Set
        End Property
        Public Property PK_GrupoOpcaoDisciplinar() As Integer
            Get
                Return _PK_GrupoOpcaoDisciplinar
            End Get
            Set(ByVal value As Integer)
                _PK_GrupoOpcaoDisciplinar = value
            End Set
        End Property
        Public Property Grupo() As Integer
            Get
                Return _Grupo
            End Get
            Set(ByVal value As Integer)
                _Grupo = value
            End Set
        End Property
        Public Property Professor() As String
            Get
                Return _Professor
            End Get
            Set(ByVal value As String)
                _Professor = value
            End Set
        End Property
        Public Property Ano() As String
            Get
                Return _Ano
            End Get
            Set(ByVal value As String)
                _Ano = value
            End Set
        End Property
        Public Property Turma() As String
            Get
                Return _Turma
            End Get
            Set(ByVal value As String)
                _Turma = value
            End Set
        End Property
        Public Property Turno() As Integer
            Get
                Return _Turno
            End Get
            Set(ByVal value As Integer)
                _Turno = value
            End Set
        End Property

    End Class


    ''' <summary>
    ''' Passes straight through to the shared utility, with no subsystem check of its own.
    ''' </summary>
    Public Shared Function CheckProfissionalSumariosHoraInicioFim() As Boolean
        Return BriteRix.DAL.UtilService.GetSumariosPorHoraInicioFim()
    End Function
    ''' <summary>
    ''' Without the professional subsystem this returns a blank configuration instead of loading
    ''' one. Otherwise it builds the record from the Fk_Escola column matched against the school id.
    ''' </summary>
    Public Shared Function GetConfig(ByVal idEscola As Integer) As Configuracao
        If Not SubSistema.TemProfissional(False) Then Return New Configuracao
        Return New Configuracao(Configuracao.Columns.Fk_Escola, idEscola)
    End Function


    ''' <summary>
    ''' Lists the classes of the professional mode for a school and year and wraps each one in a
    ''' class DTO. The DTO carries the group-of-schools name, the sub-director, a fixed
    ''' teaching-level key and, optionally, the class director's attendance hours.
    ''' </summary>
    Public Shared Function DevolveTurmasProfissional(ByVal EscolaID As Integer, ByVal AnoLetivo As Integer, ByVal comHorarioAtendimentoDT As Boolean, ByVal AnoCurricular123 As Boolean) As IEnumerable(Of TalroZo.DALDTOs.DTOTurmas)
        Dim turmas = New BriteRix.DAL.TurmaService().DaListaTurmasDisponiveis(EscolaID, AnoLetivo, ModalidadeDeEnsino.Profissional, AnoCurricular123)

        Dim toReturn As New List(Of TalroZo.DALDTOs.DTOTurmas)


        ' Returning early skips the school and sub-director lookups, and keeps the IN list of the
        ' query below from being empty.
        If Not turmas.Any Then
            Return toReturn
        End If

        Dim escolasAgrupamento = New BriteRix.DAL.EscolaService().DaListaEscolaAgrupamento(EscolaID)
        ' Grouping by key before ToDictionary keeps duplicate group-of-schools rows from raising
        ' on a repeated key. The first name seen for each key wins.
        Dim nomesAgrupamento = escolasAgrupamento.GroupBy(Function(x) x.Pk_EscolaAgrupamento).ToDictionary(Function(x) x.Key, Function(z) z.First.NomeEscola)

        ' Maps each class key to its sub-director in a single round trip rather than one query per
        ' class. The list is built from the integer keys of the classes already fetched.
        Dim subDT = Q(1, "select pk_turma, subdt from m_turma where pk_turma in (" & String.Join(", ", turmas.Select(Function(x) x.PK_Turma)) & ")", EmptyParam).ToDictionary(Of Int32, Int32)("pk_turma", "subdt")

        For Each turma In turmas
            ' The year key is shifted by a fixed offset, so a class with year key 3 is given 90.
            Dim pKAnoProfssionalEB As Integer = GetFKAnoProfissionalMartelado(turma._FKAnoTurma)
            ' Classes whose group-of-schools key has no entry get an empty name rather than
            ' raising.
            Dim nomeAgrupamento As String = nomesAgrupamento.Try(turma.FK_EscolaAgrupamento, "")
            Dim Novo As New TalroZo.DALDTOs.DTOTurmas(turma.PK_Turma, pKAnoProfssionalEB, turma.FK_EscolaAgrupamento, turma.Nome_Turma, turma.Ano_Turma, "Prof - " & turma.Ano_Turma, nomeAgrupamento,
                                      True, turma._FKCurso, turma.Nome_Curso, turma.FK_ProfessorDirectorTurma,
                                      turma.DiaSemanaAtendeDT, 0, "", "", turma.AnoLectivo, ModalidadeDeEnsino.Profissional)
            ' A class missing from the sub-director map gets 0.
            Novo.FK_SubDirectorTurma = subDT.Try(turma.PK_Turma, 0)
            Novo.FK_NivelEnsino = 46

            ' This runs one extra director lookup per class, so callers that do not need the hours
            ' pass False.
            If comHorarioAtendimentoDT Then
                Dim horaAt = DevolveHoraAtendimentoDT_Completo(turma.PK_Turma)
                Novo.HoraInicioAtendimentoDT = horaAt.Item1
                Novo.HoraTermoAtendimentoDT = horaAt.Item2
            End If

            toReturn.Add(Novo)
        Next

        Return toReturn
    End Function
    ''' <summary>
    ''' Adds a fixed 87 to the year key, e.g. 1 becomes 88 and 3 becomes 90.
    ''' </summary>
    Private Shared Function GetFKAnoProfissionalMartelado(ByVal fkAno As Integer) As Integer
        Return 87 + fkAno
    End Function
    ''' <summary>
    ''' Splits the class director's free-text attendance time into a start and an end. For "10:00 às
    ''' 11:30 horas" the start is "10:00". The end, after stripping "às", "horas" and spaces, is
    ''' "10:0011:30", and dropping its first five characters leaves "11:30".
    ''' </summary>
    Private Shared Function DevolveHoraAtendimentoDT_Completo(ByVal idturma As Integer) As Tuple(Of String, String)


        Dim lista As List(Of BriteRix.DALDTOs.DTODirectorTurma) = New TurmaService().DaDadosDirectorTurma(idturma)
        ' Only the first director row is used. A missing row or a text shorter than six characters
        ' gives an empty pair, which also protects the Substring below.
        If lista Is Nothing OrElse lista.Count = 0 OrElse lista(0).HoraAtendimento Is Nothing OrElse lista(0).HoraAtendimento.Length < 6 Then
            Return New Tuple(Of String, String)("", "")
        End If
        Dim inicio As String = lista(0).HoraAtendimento.Substring(0, 5)
        ' The replacements are case-sensitive, so variants such as "Horas" stay in the text.
        Dim fim As String = lista(0).HoraAtendimento.Replace("às", "").Replace("horas", "").Replace(" ", "")

        ' When four or fewer characters remain, the end is returned as it is, with nothing
        ' removed.
        If fim.Length > 4 Then
            fim = fim.Remove(0, 5)
        End If
        Return New Tuple(Of String, String)(inicio, fim)

    End Function

    ''' <summary>
    ''' Returns the joint-lesson group rows for a teacher's active assignments in one school year. A
    ''' discipline of 0 means any discipline, and a group of -1 (or any negative value) means any
    ''' group number.
    ''' </summary>
    Public Shared Function DaListaAulasConjuntasDoProfessor(pkProfessor As Int32, anoLectivo As Int32, Optional pkDisciplina As Int32 = 0, Optional grupo As Int32 = -1) As List(Of GruposAulasConjuntasProfissional)
        Dim toReturn As New List(Of GruposAulasConjuntasProfissional)

        If Not SubSistema.TemProfissional(False) Then Return toReturn

        If pkProfessor = 0 OrElse anoLectivo = 0 Then Return toReturn

        ' DISTINCT is prefixed to the first column only as text, so it applies to the whole
        ' selected row. The joins walk from the group through the teacher's turn, the offer turn,
        ' the curricular offer, its distribution and matrix to the class, which carries the school
        ' year.
        Dim Query As SqlQuery = DB.Select("DISTINCT " & GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas, GrupoAulasConjunta.Columns.Fk_OfertaTurnoProfessor, GrupoAulasConjunta.Columns.Grupo, OfertaTurno.Columns.Fk_OfertaCurricular, OfertaTurno.Columns.Numero, OfertaCurricular.Columns.Fk_Turma, MatrizCurricular.Columns.Fk_Disciplina, OfertaTurno.Columns.Pk_OfertaTurno) _
            .From(GrupoAulasConjunta.Schema) _
            .InnerJoin(BriteRix.DAL.ProfessorTurno.Pk_ProfessorTurnoColumn, GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor).IsEqualTo(pkProfessor) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
            .And(BriteRix.DAL.ProfessorTurno.Columns.Activo).IsNotEqualTo(0)
        ' Adding this filter only when the discipline is positive lets callers pass 0 to widen the
        ' search.
        If pkDisciplina > 0 Then
            Query.And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina)
        End If
        ' Group 0 is a real filter value here, and only negative numbers disable it.
        If grupo >= 0 Then
            Query.And(GrupoAulasConjunta.Columns.Grupo).IsEqualTo(grupo)
        End If
        Dim table = Query.ExecuteDataSet.Tables(0)

        For Each row As DataRow In table.Rows
            ' Any null or missing column becomes 0 in the row object, so a 0 key can mean either
            ' no data or a real zero.
            toReturn.Add(New GruposAulasConjuntasProfissional(row.Try(GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas, 0), row.Try(OfertaTurno.Columns.Fk_OfertaCurricular, 0), row.Try(GrupoAulasConjunta.Columns.Fk_OfertaTurnoProfessor, 0), row.Try(OfertaCurricular.Columns.Fk_Turma, 0), row.Try(MatrizCurricular.Columns.Fk_Disciplina, 0), row.Try(GrupoAulasConjunta.Columns.Grupo, 0), row.Try(OfertaTurno.Columns.Numero, 0), row.Try(OfertaTurno.Columns.Pk_OfertaTurno, 0)))
        Next
        Return toReturn
    End Function

    ''' <summary>
    ''' Finds every entry that belongs to the same joint-lesson group as the given key. It reads
    ''' that group's teacher, year, discipline and group number, then reruns the per-teacher query
    ''' with those four filters.
    ''' </summary>
    Public Shared Function DaListaAulasConjuntas(pkGrupoAulasConjuntas As Int32) As List(Of GruposAulasConjuntasProfissional)
        Dim toReturn As New List(Of GruposAulasConjuntasProfissional)

        If Not SubSistema.TemProfissional(False) Then Return toReturn

        If pkGrupoAulasConjuntas = 0 Then Return toReturn

        Dim table = DB.Select(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor, Turma.Columns.AnoLectivo, MatrizCurricular.Columns.Fk_Disciplina, GrupoAulasConjunta.Columns.Grupo) _
            .From(GrupoAulasConjunta.Schema) _
            .InnerJoin(BriteRix.DAL.ProfessorTurno.Pk_ProfessorTurnoColumn, GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(BriteRix.DAL.Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(GrupoAulasConjunta.Columns.Pk_GrupoAulasConjuntas).IsEqualTo(pkGrupoAulasConjuntas) _
            .ExecuteDataSet.Tables(0)
        ' Only the first row is read, so if the key joins to several rows the others are ignored.
        If table.Rows.Count = 0 Then Return toReturn

        Dim pkProfessor = table.Rows(0).Try(BriteRix.DAL.ProfessorTurno.Columns.Fk_Professor, 0)
        Dim anoLectivo = table.Rows(0).Try(Turma.Columns.AnoLectivo, 0)
        Dim pkDisciplina = table.Rows(0).Try(MatrizCurricular.Columns.Fk_Disciplina, 0)
        ' -1 is the default so that a missing group number can be told apart from group 0.
        Dim grupo = table.Rows(0).Try(GrupoAulasConjunta.Columns.Grupo, -1)

        If pkProfessor = 0 OrElse anoLectivo = 0 OrElse anoLectivo = 0 OrElse grupo = -1 Then Return toReturn
        Return DaListaAulasConjuntasDoProfessor(pkProfessor, anoLectivo, pkDisciplina, grupo)
    End Function

    ''' <summary>
    ''' Overload that unpacks a timetable cell. It returns 0 without querying only when the cell is
    ''' neither in the professional mode nor marked as joint.
    ''' </summary>
    Public Shared Function DaPk_GrupoAulasConjuntasPelaCelulaHorario(horario As DTOHorarioDocenteConjunto, anoLectivo As Int32) As Int32
        If Not horario.ModalidadeDeEnsino = ModalidadeDeEnsino.Profissional AndAlso Not horario.EConjunto Then Return 0
        Return DaPk_GrupoAulasConjuntasPelaCelulaHorario(horario.FK_Professor, horario.FK_Disciplina, horario.FK_Turma, horario.NumeroTurno, anoLectivo)
    End Function

    ''' <summary>
    ''' Picks the joint-lesson group that a teacher's lesson in a given class and turn belongs to.
    ''' It returns 0 when none matches.
    ''' </summary>
    Public Shared Function DaPk_GrupoAulasConjuntasPelaCelulaHorario(fkProfessor As Int32, fkDisciplina As Int32, fkTurma As Int32, numeroTurno As Int32, anoLectivo As Int32) As Int32
        If Not SubSistema.TemProfissional(False) Then Return 0

        If fkProfessor = 0 OrElse fkDisciplina = 0 OrElse fkTurma = 0 OrElse anoLectivo = 0 Then Return 0 'Nestes casos dificilmente faz sentido procurar pelo grupo de aulas conjuntas.

        ' Passing -1 fetches every group number for this teacher and discipline, so that all
        ' groups can be scanned here.
        Dim lista As List(Of GruposAulasConjuntasProfissional) = DaListaAulasConjuntasDoProfessor(fkProfessor, anoLectivo, fkDisciplina, -1)
        If lista.Count > 0 Then
            ' Groups numbered 0 or below are skipped. The groups are tried in the order they first
            ' appear in the query result, and the first one containing a match wins.
            Dim gruposEncontrados As IEnumerable(Of Int32) = lista.Where(Function(ac) ac.Grupo > 0).Select(Function(ac) ac.Grupo).Distinct
            For Each grupo As Int32 In gruposEncontrados
                Dim lista2 As List(Of GruposAulasConjuntasProfissional) = lista.Where(Function(ac) ac.Grupo = grupo).ToList
                If lista2.Any(Function(ac) ac.FK_Turma = fkTurma AndAlso ac.NumeroTurno = numeroTurno) Then
                    ' A group spans several rows, so the smallest key among them is returned. For
                    ' example, group 2 with keys 15 and 12, one of them for class 7 turn 1, gives
                    ' 12 when asked for class 7 turn 1.
                    Return lista2.Min(Function(ac) ac.PK_GrupoAulasConjuntas)
                End If
            Next
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Overload keyed by clock times. It turns the start and end strings into the lesson-slot
    ''' number of the year's time grid, then delegates to the overload that takes the slot number.
    ''' </summary>
    Public Shared Function ListarTurmasEDocentesDoConjunto(dia As DateTime, horaInicio As String, horaTermo As String, pkDisciplina As Integer, anoLectivo As Integer, AnoCurricular123 As Boolean, PKTurma As Integer) As IEnumerable(Of DetalhesTurmaConjuntoNoHorarioProfissional)
        If Not SubSistema.TemProfissional(False) Then Return New List(Of DetalhesTurmaConjuntoNoHorarioProfissional)

        ' The times must match the grid strings exactly. When nothing matches, the placeholder
        ' built from zeros and empty strings stands in, and the check below then yields an empty
        ' list. If several slots match, the first one is used.
        Dim tempoLectivo As Integer = (From t As BriteRix.DALDTOs.DTOTemposLectivos In (New AnoLectivoService).DaListaTemposLectivosByAnoLectivo(anoLectivo, PKTurma) _
                          Where t.HoraInicio = horaInicio AndAlso t.HoraTermo = horaTermo _
                          Select t).DefaultIfEmpty(New BriteRix.DALDTOs.DTOTemposLectivos(0, 0, 0, "", "")).FirstOrDefault.Tempo
        If tempoLectivo > 0 Then
            Return ListarTurmasEDocentesDoConjunto(dia, tempoLectivo, pkDisciplina, anoLectivo, AnoCurricular123)
        End If
        Return New List(Of DetalhesTurmaConjuntoNoHorarioProfissional)
    End Function
    ''' <summary>
    ''' Lists every class and teacher scheduled on a date and slot for a discipline, keeping only
    ''' those whose active teacher assignment belongs to a joint-lesson group numbered above 0.
    ''' </summary>
    Public Shared Function ListarTurmasEDocentesDoConjunto(dia As DateTime, tempoLectivo As Integer, pkDisciplina As Integer, anoLectivo As Integer, AnoCurricular123 As Boolean) As IEnumerable(Of DetalhesTurmaConjuntoNoHorarioProfissional)
        Dim toReturn As New List(Of DetalhesTurmaConjuntoNoHorarioProfissional)

        If Not SubSistema.TemProfissional(False) Then Return toReturn

        If tempoLectivo = 0 OrElse pkDisciplina = 0 OrElse anoLectivo = 0 Then Return toReturn

        ' The selected columns are given aliases, and the loop reads them back by those exact
        ' names, so renaming an alias here breaks the reading below. The WHERE clause is added as
        ' text after the SQL is built, including the match of the assignment's teacher to the
        ' scheduled teacher.
        Dim Query As String = DB.Select(HorarioData.Columns.Pk_HorarioDatas, HorarioProfessore.Fk_ProfessorColumn.QualifiedName & " PK_Professor",
                                          HorarioData.Fk_TurmaColumn.QualifiedName & " PK_Turma",
                                          HorarioData.Fk_OfertaCurricularColumn.QualifiedName & " PK_OfertaCurricular",
                                          HorarioData.Fk_OfertaTurnoColumn.QualifiedName & " PK_OfertaTurno",
                                          OfertaTurno.Columns.Numero & " Turno",
                                          HorarioData.Fk_SalaColumn.QualifiedName & " PK_Sala",
                                          Turma.Fk_AnoColumn.QualifiedName & " FK_Ano",
                                          Turma.DesignacaoColumn.QualifiedName & " DesignacaoTurma",
                                          "ISNULL(" & MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & ", 0) FK_GrupoOpcaoDisciplinar",
                                          GrupoAulasConjunta.GrupoColumn.QualifiedName & " Grupo") _
        .From(HorarioData.Schema) _
        .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, HorarioData.Fk_OfertaTurnoColumn) _
        .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, HorarioData.Fk_OfertaCurricularColumn) _
        .InnerJoin(Turma.Pk_TurmaColumn, HorarioData.Fk_TurmaColumn) _
        .InnerJoin(HorarioProfessore.Fk_HorarioDatasColumn, HorarioData.Pk_HorarioDatasColumn) _
        .InnerJoin(BriteRix.DAL.ProfessorTurno.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
        .InnerJoin(BriteRix.DAL.GrupoAulasConjunta.Fk_OfertaTurnoProfessorColumn, BriteRix.DAL.ProfessorTurno.Pk_ProfessorTurnoColumn) _
        .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
        .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
        .BuildSqlStatement() & " WHERE " & String.Join(" AND ",
        HorarioData.DataColumn.QualifiedName & " = " & "'" & dia.ToSqlDate & "'",
        HorarioData.TempoLectivoColumn.QualifiedName & " = " & tempoLectivo,
        Turma.AnoLectivoColumn.QualifiedName & " = " & anoLectivo,
        MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & pkDisciplina,
        GrupoAulasConjunta.GrupoColumn.QualifiedName & " > 0",
        BriteRix.DAL.ProfessorTurno.Fk_ProfessorColumn.QualifiedName & " = " & HorarioProfessore.Fk_ProfessorColumn.QualifiedName,
        BriteRix.DAL.ProfessorTurno.ActivoColumn.QualifiedName & " <> 0")

        Dim result As DataTable = Q(1, Query, EmptyParam)
        ' Teacher identities are fetched once for the distinct teacher keys in the result, instead
        ' of once per row.
        Dim dictIdentProfs As Dictionary(Of Int32, InovarDal.DALIDENT.Professor) = EnsinoBasico.UtilService.DaIdentProfs(result.Distinct("PK_Professor"))

        For Each row As DataRow In result.Rows
            Dim pkhorario As Int32 = row.Try(HorarioData.Columns.Pk_HorarioDatas, 0)
            Dim pkTurma As Int32 = row.Try("PK_Turma", 0)
            Dim pkAno As Int32 = row.Try("FK_Ano", 0)
            Dim pkProfessor As Int32 = row.Try("PK_Professor", 0)


            ' A teacher missing from the map gets a fresh empty identity object, so its name comes
            ' from that object's default rather than raising.
            Dim prof As InovarDal.DALIDENT.Professor = dictIdentProfs.Try(pkProfessor, New InovarDal.DALIDENT.Professor)
            toReturn.Add(New DetalhesTurmaConjuntoNoHorarioProfissional With {.Ano = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(pkAno, AnoCurricular123),
                                                                              .PK_Ano = pkAno, .PK_Horario = pkhorario,
                                                                              .PK_Turma = pkTurma, .Turma = row.Try("DesignacaoTurma", ""),
                                                                              .PK_Professor = pkProfessor, .Professor = prof.Nome,
                                                                              .PK_Disciplina = pkDisciplina,
                                                                              .PK_OfertaTurno = row.Try("PK_OfertaTurno", 0), .PK_OfertaCurricular = row.Try("PK_OfertaCurricular", 0),
                                                                              .Turno = row.Try("Turno", 0), .Grupo = row.Try("Grupo", 0),
                                                                              .PK_Sala = row.Try("PK_Sala", 0)})

        Next

        ' The result is ordered by year key, then by class name. The ordering is deferred and is
        ' applied each time the sequence is enumerated.
        Return toReturn.OrderBy(Function(x) x.PK_Ano).ThenBy(Function(x) x.Turma)
    End Function


End Class 'ProfissionalService
End Namespace
