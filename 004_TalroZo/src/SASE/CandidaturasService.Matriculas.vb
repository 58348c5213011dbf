' Keeps SASE candidaturas and the related enrolment records in step. It clears the ASE escalão of
' one enrolment, links each candidatura of a school and year to the class and enrolment found in
' one of three enrolment stores, and carries a school's candidaturas forward into the next school
' year. During the link step, the student's class is looked up in the basic-education store first,
' then in the BriteRix.DAL store, then in the recorrente store. The first store that returns a
' class decides which branch computes the escalão and writes it back. Escalão abbreviations
' computed during one run are cached by escalão ID. The carry-forward step first maps last year's
' escalão IDs to the new year's by abbreviation and level, then copies each missing candidatura
' together with its household rows and alínea rows.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.DALSASE
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsSASE

Namespace SASE
Partial Public Class CandidaturasService

#Region "Retira Escalao"
    ''' <summary>
    ''' Blanks EscalaoAse on one enrolment after logging its previous state; AlunoDoProfissional
    ''' chooses whether the enrolment is read through BriteRix.DAL or DALENSINOBASICO. An ID of 0
    ''' returns at once. An ID that loads as a new record (no matching row) also returns without
    ''' logging or saving anything.
    ''' </summary>
    Public Sub RetiraNomeEscalaoMatricula(IDMatricula As Integer, AlunoDoProfissional As Boolean, EnderecoIP As String, User As String)
        If IDMatricula = 0 Then Return
        ' The prefix is added before cutting to 50 characters, so the prefix always survives and
        ' the tail of the built user string is what gets dropped; e.g. a 50-character built string
        ' becomes 57 characters and loses its last 7.
        Dim User2Log As String = Left("A.E.S.-" & TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(User, EnderecoIP, 50), 50)
        If AlunoDoProfissional Then
            Dim matriculaAluno As New BriteRix.DAL.Matricula(IDMatricula)
            If matriculaAluno.IsNew Then Return
            Dim _Log2 As New BriteRix.DAL.LogService()
            Dim vEscAse As String = ""
            Dim vEAF As Integer = 0
            ' vEAF stays 0 when the abono escalão has no value; it is passed to the log as the new
            ' abono value, so the logged change touches only the ASE part.
            If matriculaAluno.EscalaoAse IsNot DBNull.Value Then
                vEscAse = matriculaAluno.EscalaoAse
            End If
            If matriculaAluno.EscalaoAbonoFamiliaHasValue Then
                vEAF = matriculaAluno.EscalaoAbonoFamilia
            End If
            ' The log receives the old ASE and abono values against the new pair, an empty ASE and
            ' the unchanged abono. It is written before the field is cleared, so the old value can
            ' still be read from the record.
            _Log2.SaveLogAlteracaoEscalaoAse(matriculaAluno.EscalaoAse, matriculaAluno.EscalaoAbonoFamilia, "", vEAF, matriculaAluno, EnderecoIP, User, "8C9EDED2-BE85-40FE-9F22-5CF7966EE0CC", True)
            matriculaAluno.EscalaoAse = ""
            matriculaAluno.Save(User2Log)
        Else
            Dim matriculaAluno As New DALENSINOBASICO.Matricula(IDMatricula)
            If matriculaAluno.IsNew Then Return
            Dim _Log As New TalroZo.EnsinoBasico.LogService(User, EnderecoIP)
            ' SetLog is called before the change, so it captures the enrolment as it stands; the
            ' same key is used when the sync writes this kind of enrolment.
            _Log.SetLog(Of DALENSINOBASICO.Matricula)("8C9EDED2-BE85-40FE-9F22-5CF7966EE0CC", matriculaAluno)
            matriculaAluno.EscalaoAse = ""
            matriculaAluno.Save(User2Log)
        End If

    End Sub
    ''' <summary>
    ''' Returns the stored manual-change flag of a candidatura; ID 0 gives False without loading
    ''' anything.
    ''' </summary>
    Public Function VerificaMudouEscalaoManual(IDCandidatura As Integer) As Boolean
        If IDCandidatura = 0 Then Return False
        Dim toReturn = New Candidatura(IDCandidatura)
        Return toReturn.MudouEscalaoManual
    End Function
#End Region

#Region "Recuperar Candidaturas"
    ''' <summary>
    ''' Walks the candidaturas of one school and year, finds each student's current class and
    ''' enrolment, works out the escalão, and then logs and saves each candidatura. tbools.Item1
    ''' switches on writing the escalão into the enrolment record itself; without it, only the
    ''' candidatura and its log change. tbools.Item2 narrows the run to the single candidatura given
    ''' by idcandidatura.
    ''' </summary>
    Public Sub ActualizaMatriculasCandidaturas(AnoLectivo As Integer, IDEscola As Integer, EscolaContinente As Boolean, UsaInovarAlunos As Boolean, UsaInovarProfissional As Boolean,
                                               Utilizador As String, tbools As Tuple(Of Boolean, Boolean), idcandidatura As Integer,
                                               LogUtilizadorIP As String, UsaRecorrente As Boolean, DataAlteracaoEscalao As Date, EnderecoIP As String)

        ' One service per enrolment store. They are asked in a fixed order inside the loop, and a
        ' later store is only consulted when the earlier ones found no class.
        Dim _MatriculasService As New TalroZo.EnsinoBasico.MatriculaService()
        Dim _MatriculasAlunosProfService As New BriteRix.DAL.MatriculaService
        Dim _AlunosProfService As New BriteRix.DAL.AlunoService()
        Dim _AlunosRecorrenteService As New RecorrenteService.Services.AlunoService()
        Dim _MatriculasRecorrenteService As New RecorrenteService.Services.MatriculaService()

        Dim escalaoservice As New EscaloesService

        ' Becomes True as soon as any row is linked to a class in any store; together with
        ' EscolaContinente, it decides whether the full recalculation runs after the loop.
        Dim RecalculaEscoloesContinente As Boolean = False
        ' Maps an escalão ID to its final abbreviation, after any POPH conversion, for the whole
        ' run; e.g. 300 candidaturas sharing three escalões cause only three lookups.
        Dim EscaloesCalculados As New Dictionary(Of Integer, String)
        ' Holds the entries from the last BriteRix.DAL year/class lookup. The professional branch
        ' passes them on when checking whether the student is repeating.
        Dim MatriculasRep As New List(Of String)

        Dim _LogService As New TalroZo.EnsinoBasico.LogService(Utilizador, EnderecoIP)

        ' Reset for every row. A candidatura with a recorded edit date keeps its own escalão,
        ' checked only against the level, instead of having it recalculated.
        Dim MudarEscalao As Boolean = True

        Dim UpdateMatriculaECandidatura As Boolean = tbools.Item1
        ' Appends a hand-written WHERE to the SELECT built from the SubSonic schema; column names
        ' come from the schema, and school and year stay as query parameters.
        Dim SqlQTemp As String = DALSASE.DB.Select().From(DALSASE.Candidatura.Schema).BuildSqlStatement() &
                                " WHERE " &
                                DALSASE.Candidatura.Columns.Fk_Escola & " = @IDEscola" &
                                " AND " & DALSASE.Candidatura.Columns.AnoLectivo & " = @AnoLectivo"
        ' When the extra clause is absent, the @idcandidatura parameter is still supplied but
        ' nothing refers to it.
        If (tbools.Item2) Then
            SqlQTemp &= " AND " & DALSASE.Candidatura.Columns.Pk_Candidatura & " = @idcandidatura"
        End If
        Dim dtCandidaturasMaterEscola As DataTable =
            SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Sase,
                  SqlQTemp, SQL.Parameter("IDEscola", IDEscola), SQL.Parameter("AnoLectivo", AnoLectivo), SQL.Parameter("idcandidatura", idcandidatura))
        dtCandidaturasMaterEscola.UnNullify

        Dim _DiversosService As New GLOBAL_.DiversosService

        Dim EscaloesExtra As List(Of GLOBAL_.DiversosService.DtoEscalaoExtra) = _DiversosService.GetListaEscaloesAseExtra(False)

        ' Each row is processed on its own; a Continue For inside a branch abandons only that row.
        For Each r As DataRow In dtCandidaturasMaterEscola.Rows
            Dim IDCandidaturaLinha As Integer = r.Try("PK_Candidatura", 0)
            ' Two views of the same candidatura: the DTO feeds the log entry, and the Candidatura
            ' record is what gets saved. Every branch sets matching values on both.
            Dim candidarura_dto As DTOCandidatura = DaDadosCandidaturaAluno(IDCandidaturaLinha)
            Dim _Candidatura As New Candidatura(IDCandidaturaLinha)

            Dim IDTurmaProf As Integer = 0
            Dim IDTurmaAlunos As Integer = 0
            Dim IDTurmaRec As Integer = 0
            Dim idTurmaCandidatura As Integer = 0
            Dim idMatriculaCandidatura As Integer = 0

            MudarEscalao = True

            ' Only a date with a year after 1900 counts as an edit; e.g. 1900-01-01 still allows
            ' recalculation, while any later date blocks it.
            If _Candidatura.DataUltimaAlteracaoHasValue Then
                If _Candidatura.DataUltimaAlteracao.Year > 1900 Then MudarEscalao = False
            End If


            'Aqui verifica se a candidatura tem matricula actualizada dos serviços
            _Candidatura.Fk_Matricula = 0
            ' Class and enrolment links are cleared before the lookup, so a student who has no
            ' class in any store ends up unlinked; the branches below set the links again.
            _Candidatura.Fk_Turma = 0
            ' The professional store is asked only when this lookup returned 0, and the recorrente
            ' store only when both returned 0.
            If UsaInovarAlunos Then IDTurmaAlunos = _MatriculasService.GetFKTurmaAtualAluno(r("FK_Aluno"), AnoLectivo)
            If UsaInovarProfissional And IDTurmaAlunos = 0 Then
                MatriculasRep = _AlunosProfService.DaAnoTurmaAluno(_Candidatura.Fk_Aluno, AnoLectivo)
                If MatriculasRep.Count > 0 Then
                    ' Entries are '#'-separated strings whose third field is the class ID, and
                    ' only the first entry is read. E.g. "x#y#57" gives class 57, while an entry
                    ' with fewer than three fields leaves the ID at 0. CInt raises an error if the
                    ' third field is not numeric.
                    Dim tmp() As String = Split(MatriculasRep(0), "#")
                    If tmp.Count > 2 Then
                        IDTurmaProf = CInt(tmp(2))
                    End If
                End If
            End If
            If IDTurmaAlunos = 0 AndAlso IDTurmaProf = 0 Then
                If UsaRecorrente Then
                    ' Same '#'-separated format as the professional store, again reading the third
                    ' field of the first entry.
                    Dim RecMatricula As List(Of String) = _AlunosRecorrenteService.DaAnoTurmaAluno(_Candidatura.Fk_Aluno, AnoLectivo)
                    If RecMatricula.Count > 0 Then
                        Dim tmp() As String = Split(RecMatricula(0), "#")
                        If tmp.Count > 2 Then
                            IDTurmaRec = CInt(tmp(2))
                        End If
                    End If
                End If
            End If
            'FIM: Matricula nos serviços
            'Agora, se houver actualiza a Candidatura para essa turma
            If IDTurmaAlunos <> 0 Then
                idTurmaCandidatura = IDTurmaAlunos
                Dim _Turma As New DALENSINOBASICO.Turma(idTurmaCandidatura)
                ' Most recent enrolment of the student in that class. A result of 0 skips all
                ' escalão work, but the class is still linked below, with Fk_Matricula left at 0.
                idMatriculaCandidatura = _MatriculasService.DaIDMatriculaAlunoMaisRecente(_Candidatura.Fk_Aluno, idTurmaCandidatura)
                Dim repetente As Boolean = _MatriculasService.VerificaAlunoRepetente(r("FK_Aluno"), idTurmaCandidatura, AnoLectivo)
                If idMatriculaCandidatura <> 0 Then
                    Dim matriculaAluno As New DALENSINOBASICO.Matricula(idMatriculaCandidatura)
                    'Modelo Meio de 2019
                    If matriculaAluno.Fk_AnoNaTurmaHasValue Then
                        ' The year is taken from the enrolment's year-in-class. The enrolment's
                        ' level is used only when that leaves Fk_Ano at 0.
                        _Candidatura.Fk_Ano = matriculaAluno.Fk_AnoNaTurma
                    End If
                    If _Candidatura.Fk_Ano = 0 AndAlso matriculaAluno.Fk_NivelHasValue Then
                        _Candidatura.Fk_Ano = matriculaAluno.Fk_Nivel
                    End If
                    ' The NEE flag only ever rises: a True on the enrolment raises a False on the
                    ' candidatura. A False on the enrolment never lowers it, and nothing changes
                    ' when either side has no value.
                    If _Candidatura.AlunoNEEHasValue Then
                        If matriculaAluno.AlunoComNEEHasValue Then
                            If _Candidatura.AlunoNEE = False Then
                                If matriculaAluno.AlunoComNEE = True Then
                                    _Candidatura.AlunoNEE = True
                                End If
                            End If
                        End If
                    End If

                    If matriculaAluno.EscalaoAse IsNot DBNull.Value Then
                        If Not matriculaAluno.EscalaoAse = "" Then
                            'pode ser dupla inclusao, foi deixado enviar o escalao vazio
                            If EscaloesExtra.Exists(Function(o) o._Escalao = matriculaAluno.EscalaoAse) Then
                                Continue For
                            End If
                        End If
                    End If
                    Dim NewEscalao As Integer = _Candidatura.Fk_Escalao
                    ' Three cases. An unedited candidatura in a continente school is recalculated
                    ' from abono escalão, NEE, the no-ASE flag and the class year, unless the row
                    ' is flagged as manually changed; in that case the row's escalão is only
                    ' checked against the class year. An unedited candidatura elsewhere keeps its
                    ' escalão. An edited candidatura keeps its escalão, checked here against the
                    ' candidatura's own year rather than the class year.
                    If MudarEscalao Then
                        If EscolaContinente Then
                            ' The manual flag is read from the query row, not from the loaded
                            ' Candidatura record.
                            Dim MudouEscalao As Boolean = r.Try(Of Boolean)("MudouEscalaoManual", False)
                            If MudouEscalao = False Then
                                ' The last argument is False in this branch and in the recorrente
                                ' branch, and True only in the BriteRix.DAL branch.
                                NewEscalao = CalculaIDEscalaoContinente(_Candidatura.EscAbonoFamilia, _Candidatura.AlunoNEE, _Candidatura.NaoAtribuirAse, _Turma.Fk_Ano, AnoLectivo, IDEscola, False)
                            Else
                                NewEscalao = CheckIDEscalaoManualNivelEnsinoCorreto(r.Try("FK_Escalao", 0), _Turma.Fk_Ano, AnoLectivo)
                            End If
                        Else
                            NewEscalao = _Candidatura.Fk_Escalao
                        End If
                    Else
                        NewEscalao = CheckIDEscalaoManualNivelEnsinoCorreto(_Candidatura.Fk_Escalao, _Candidatura.Fk_Ano, AnoLectivo)
                    End If
                    Dim escala As String = ""
                    ' A cache hit reuses the converted abbreviation. On a miss, the lookup and the
                    ' optional POPH conversion run once, and the result is stored for later rows.
                    If EscaloesCalculados.ContainsKey(NewEscalao) Then
                        escala = EscaloesCalculados.Item(NewEscalao)
                    Else
                        escala = escalaoservice.DaAbreviaturaEscalao(NewEscalao)
                        ' Any abbreviation containing POPH is replaced by its conversion for the
                        ' school year before caching, so the cache never holds the raw POPH form.
                        If escala.Contains("POPH") Then
                            escala = New EscaloesService().GetConversionTipoEscalaoPOPH(AnoLectivo, escala)
                        End If
                        EscaloesCalculados.Add(NewEscalao, escala)
                    End If

                    If UpdateMatriculaECandidatura Then
                        ' Logged before any field changes, so the entry shows the enrolment as it
                        ' was.
                        _LogService.SetLog(Of DALENSINOBASICO.Matricula)("8C9EDED2-BE85-40FE-9F22-5CF7966EE0CC", matriculaAluno)
                        ' The change date is stamped, using only the date part, only when the
                        ' abbreviation actually differs; e.g. X to X keeps the old date, while X
                        ' to Y sets it.
                        If Not matriculaAluno.EscalaoAse = escala Then
                            matriculaAluno.DataAlteracaoEscalao = DataAlteracaoEscalao.Date
                        End If
                        matriculaAluno.EscalaoAse = escala
                        matriculaAluno.EscalaoAbonoFamilia = _Candidatura.EscAbonoFamilia
                        matriculaAluno.Save(Utilizador)
                    End If
                    ' Set whether or not the enrolment was written, so the candidatura always
                    ' carries the escalão ID worked out above.
                    _Candidatura.Fk_Escalao = NewEscalao
                    RecalculaEscoloesContinente = True
                Else
                    'esta a criar as Candidaturas Anteriores ao Lançamento da Matrícula
                    'erradamente está a limpar o Escalao Para Reintegrar no Calculo dos Escaloes no End
                    'alterar para ficar com os Dados originais
                End If
                ' Reached whether or not an enrolment was found. The candidatura is marked as
                ' linked through the basic-education store, with the class name copied from the
                ' class record.
                _Candidatura.Repetente = repetente
                _Candidatura.NomeTurma = _Turma.Designacao
                _Candidatura.Fk_Turma = idTurmaCandidatura
                _Candidatura.Fk_Matricula = idMatriculaCandidatura
                _Candidatura.MatriculaInovarProfissional = False
                _Candidatura.MatriculaInovarEFA = False
                _Candidatura.MatriculaInovarAlunos = True
                ' The DTO gets the same values as the record, so the log shows what is saved; its
                ' source flags are named differently but mirror the record's three flags.
                candidarura_dto.FK_AnoNaCandidatura = _Candidatura.Fk_Ano
                candidarura_dto.FK_Escalao = _Candidatura.Fk_Escalao
                candidarura_dto.Aluno_Repetente = repetente
                candidarura_dto.Nome_Turma = _Turma.Designacao
                candidarura_dto.FK_Turma = idTurmaCandidatura
                candidarura_dto.FK_Matricula = idMatriculaCandidatura
                candidarura_dto.Matricula_GalmelioProfissional = False
                candidarura_dto.Matricula_GalmelioEFA = False
                candidarura_dto.Matricula_GalmelioAlunos = True

            ElseIf IDTurmaProf <> 0 And UsaInovarProfissional Then
                Dim _MatriculaProf As BriteRix.DAL.Matricula
                idTurmaCandidatura = IDTurmaProf
                Dim _Turma As New BriteRix.DAL.Turma(idTurmaCandidatura)
                ' The enrolment ID is found by student and class in the BriteRix.DAL store, and
                ' the enrolment is loaded without an IsNew check.
                idMatriculaCandidatura = _MatriculasAlunosProfService.DaIDMatriculaAluno(_Candidatura.Fk_Aluno, idTurmaCandidatura)
                ' MatriculasRep from the earlier lookup is passed along, so repetition is judged
                ' from the same year/class entries that supplied the class.
                Dim repetenteProf As Boolean = VerificaAlunoRepetenteProfissional(_Candidatura.Fk_Aluno, idTurmaCandidatura, AnoLectivo, MatriculasRep)
                _MatriculaProf = New BriteRix.DAL.Matricula(idMatriculaCandidatura)

                If _Candidatura.AlunoNEEHasValue Then
                    If _MatriculaProf.AlunoComNEEHasValue Then
                        If _Candidatura.AlunoNEE = False Then
                            If _MatriculaProf.AlunoComNEE = True Then
                                _Candidatura.AlunoNEE = True
                            End If
                        End If
                    End If
                End If

                ' Same extra-escalão rule as the basic branch: such an enrolment makes the whole
                ' row be skipped, unlogged and unsaved.
                If _MatriculaProf.EscalaoAse IsNot DBNull.Value Then
                    If Not _MatriculaProf.EscalaoAse = "" Then
                        'pode ser dupla inclusao, foi deixado enviar o escalao vazio
                        If EscaloesExtra.Exists(Function(o) o._Escalao = _MatriculaProf.EscalaoAse) Then
                            Continue For
                        End If
                    End If
                End If

                Dim NewEscalao As Integer = _Candidatura.Fk_Escalao
                If MudarEscalao Then
                    If EscolaContinente Then
                        Dim MudouEscalao As Boolean = r.Try(Of Boolean)("MudouEscalaoManual", False)
                        If MudouEscalao = False Then
                            NewEscalao = CalculaIDEscalaoContinente(_Candidatura.EscAbonoFamilia, _Candidatura.AlunoNEE, _Candidatura.NaoAtribuirAse, _Turma.Fk_Ano, AnoLectivo, IDEscola, True)
                        Else
                            NewEscalao = CheckIDEscalaoManualNivelEnsinoCorreto(r.Try("FK_Escalao", 0), _Turma.Fk_Ano, AnoLectivo)
                        End If
                    Else
                        NewEscalao = _Candidatura.Fk_Escalao
                    End If
                Else
                    ' For an edited candidatura, this branch checks the escalão against the class
                    ' year, whereas the basic branch checks it against the candidatura's year.
                    NewEscalao = CheckIDEscalaoManualNivelEnsinoCorreto(_Candidatura.Fk_Escalao, _Turma.Fk_Ano, AnoLectivo)
                End If
                Dim escala As String = ""
                If EscaloesCalculados.ContainsKey(NewEscalao) Then
                    escala = EscaloesCalculados.Item(NewEscalao)
                Else
                    escala = escalaoservice.DaAbreviaturaEscalao(NewEscalao)
                    If escala.Contains("POPH") Then
                        escala = New EscaloesService().GetConversionTipoEscalaoPOPH(AnoLectivo, escala)
                    End If
                    EscaloesCalculados.Add(NewEscalao, escala)
                End If

                If UpdateMatriculaECandidatura Then
                    Dim _Log As New BriteRix.DAL.LogService()
                    ' Logs the old ASE and abono pair against the new pair before the fields
                    ' change, using a log key different from the one used when clearing.
                    _Log.SaveLogAlteracaoEscalaoAse(_MatriculaProf.EscalaoAse, _MatriculaProf.EscalaoAbonoFamilia, escala, _Candidatura.EscAbonoFamilia, _MatriculaProf, EnderecoIP, Utilizador, "5675357E-ABFF-41C6-B8E7-00975A7712B4", False)

                    If Not _MatriculaProf.EscalaoAse = escala Then
                        _MatriculaProf.DataAlteracaoEscalao = DataAlteracaoEscalao.Date
                    End If
                    _MatriculaProf.EscalaoAse = escala
                    _MatriculaProf.EscalaoAbonoFamilia = _Candidatura.EscAbonoFamilia
                    _MatriculaProf.Save(Utilizador)
                End If

                _Candidatura.Fk_Escalao = NewEscalao
                _Candidatura.Repetente = repetenteProf
                ' The candidatura year is overwritten with the class year here, whereas the basic
                ' branch takes it from the enrolment.
                _Candidatura.Fk_Ano = _Turma.Fk_Ano
                _Candidatura.Fk_Matricula = idMatriculaCandidatura
                _Candidatura.Fk_Turma = idTurmaCandidatura
                _Candidatura.NomeTurma = _Turma.Designacao
                _Candidatura.MatriculaInovarProfissional = True
                _Candidatura.MatriculaInovarEFA = False
                _Candidatura.MatriculaInovarAlunos = False

                candidarura_dto.FK_Escalao = NewEscalao
                candidarura_dto.Aluno_Repetente = repetenteProf
                candidarura_dto.FK_AnoNaCandidatura = _Turma.Fk_Ano
                candidarura_dto.FK_Matricula = idMatriculaCandidatura
                candidarura_dto.FK_Turma = idTurmaCandidatura
                candidarura_dto.Nome_Turma = _Turma.Designacao
                candidarura_dto.Matricula_GalmelioProfissional = True
                candidarura_dto.Matricula_GalmelioEFA = False
                candidarura_dto.Matricula_GalmelioAlunos = False

                RecalculaEscoloesContinente = True

            ElseIf IDTurmaRec <> 0 Then
                idTurmaCandidatura = IDTurmaRec
                ' Class and enrolment are loaded from InovarRecorrenteDAL.DAL. Repetition is not
                ' looked up for this store and is always stored as False.
                Dim aa As New InovarRecorrenteDAL.DAL.Turma(idTurmaCandidatura)
                idMatriculaCandidatura = _MatriculasRecorrenteService.DaIDMatriculaAluno(_Candidatura.Fk_Aluno, idTurmaCandidatura)
                Dim bb As New InovarRecorrenteDAL.DAL.Matricula(idMatriculaCandidatura)
                Dim repetenteProf As Boolean = False

                ' Same rise-only NEE rule as the other branches.
                If _Candidatura.AlunoNEEHasValue Then
                    If bb.AlunoComNEEHasValue Then
                        If _Candidatura.AlunoNEE = False Then
                            If bb.AlunoComNEE = True Then
                                _Candidatura.AlunoNEE = True
                            End If
                        End If
                    End If
                End If

                ' Unlike the other two branches, no extra-escalão skip happens here. The write
                ' below neither logs nor stamps the change date.
                Dim NewEscalao As Integer = _Candidatura.Fk_Escalao
                If MudarEscalao Then
                    If EscolaContinente Then
                        Dim MudouEscalao As Boolean = r.Try(Of Boolean)("MudouEscalaoManual", False)
                        If MudouEscalao = False Then
                            NewEscalao = CalculaIDEscalaoContinente(_Candidatura.EscAbonoFamilia, _Candidatura.AlunoNEE, _Candidatura.NaoAtribuirAse, aa.Fk_Ano, AnoLectivo, IDEscola, False)
                        Else
                            NewEscalao = CheckIDEscalaoManualNivelEnsinoCorreto(r.Try("FK_Escalao", 0), aa.Fk_Ano, AnoLectivo)
                        End If
                    Else
                        NewEscalao = _Candidatura.Fk_Escalao
                    End If
                Else
                    NewEscalao = CheckIDEscalaoManualNivelEnsinoCorreto(_Candidatura.Fk_Escalao, aa.Fk_Ano, AnoLectivo)
                End If

                Dim escala As String = ""
                If EscaloesCalculados.ContainsKey(NewEscalao) Then
                    escala = EscaloesCalculados.Item(NewEscalao)
                Else
                    escala = escalaoservice.DaAbreviaturaEscalao(NewEscalao)
                    If escala.Contains("POPH") Then
                        escala = New EscaloesService().GetConversionTipoEscalaoPOPH(AnoLectivo, escala)
                    End If
                    EscaloesCalculados.Add(NewEscalao, escala)
                End If
                If UpdateMatriculaECandidatura Then
                    bb.EscalaoAse = escala
                    bb.EscalaoAbonoFamilia = _Candidatura.EscAbonoFamilia
                    bb.Save(Utilizador)
                End If
                _Candidatura.Fk_Escalao = NewEscalao
                _Candidatura.Repetente = repetenteProf
                _Candidatura.Fk_Ano = aa.Fk_Ano
                _Candidatura.Fk_Matricula = idMatriculaCandidatura
                _Candidatura.Fk_Turma = idTurmaCandidatura
                _Candidatura.NomeTurma = aa.Designacao
                ' All three source flags end up False for a candidatura linked through this store.
                _Candidatura.MatriculaInovarProfissional = False
                _Candidatura.MatriculaInovarEFA = False
                _Candidatura.MatriculaInovarAlunos = False

                candidarura_dto.FK_Escalao = NewEscalao
                candidarura_dto.Aluno_Repetente = repetenteProf
                candidarura_dto.FK_AnoNaCandidatura = aa.Fk_Ano
                candidarura_dto.FK_Matricula = idMatriculaCandidatura
                candidarura_dto.FK_Turma = idTurmaCandidatura
                candidarura_dto.Nome_Turma = aa.Designacao
                candidarura_dto.Matricula_GalmelioProfissional = False
                candidarura_dto.Matricula_GalmelioEFA = False
                candidarura_dto.Matricula_GalmelioAlunos = False

                RecalculaEscoloesContinente = True
            Else
                ' No class in any store: links and two source flags are cleared, while escalão,
                ' year, repetente and the EFA flag keep their previous values.
                _Candidatura.Fk_Matricula = 0
                _Candidatura.Fk_Turma = 0
                _Candidatura.MatriculaInovarAlunos = False
                _Candidatura.MatriculaInovarProfissional = False
                candidarura_dto.FK_Matricula = 0
                candidarura_dto.FK_Turma = 0
                candidarura_dto.Matricula_GalmelioAlunos = False
                candidarura_dto.Matricula_GalmelioProfissional = False
            End If
            ' The edit date goes into the observations DTO as a short date string, or an empty
            ' string when it has no value.
            Dim observacoesCandidaturaDto As New DTOObservacoesCandidatura(IDCandidaturaLinha _
                 , If(_Candidatura.DataUltimaAlteracaoHasValue, _Candidatura.DataUltimaAlteracao.ToShortDateString(), "") _
                 , _Candidatura.ObservacoesAlteracao)
            ' Every row that was not skipped is logged under the same label before its candidatura
            ' is saved.
            SaveCandidaturaLOG(candidarura_dto.FK_Aluno, _
                       AnoLectivo, _
                       "ATUALIZAÇÃO MATRICULAS", _
                       candidarura_dto.PK_Candidatura, _
                       candidarura_dto, observacoesCandidaturaDto, LogUtilizadorIP)

            _Candidatura.Save(Utilizador)
        Next

        ' The full recalculation runs only for non-continente schools, and only if at least one
        ' row was linked. Its user tag is "A.M.-" plus the user, with Mid keeping the first 50
        ' characters.
        If EscolaContinente = False And RecalculaEscoloesContinente = True Then
            RecalculaEscaloesCandidaturas(IDEscola, AnoLectivo, UsaInovarProfissional, Mid("A.M.-" & Utilizador, 1, 50), EscolaContinente)
        End If
    End Sub

    ''' <summary>
    ''' Returns Fk_Ano of the student's candidatura in the previous school year. It returns 0 when
    ''' no such row exists or the value is null; if several rows match, the first one returned is
    ''' used.
    ''' </summary>
    Public Function DaIDAnoCandidaturaAlunoAnoLectivoAnterior(IDAluno As Integer, AnoLectivoActual As Integer) As Integer

        Dim cand As DataSet = _
            DALSASE.DB.Select(Candidatura.Columns.Fk_Ano).From(Candidatura.Schema).Where(Candidatura.Columns.Fk_Aluno).IsEqualTo(IDAluno) _
                                                                        .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivoActual - 1).ExecuteDataSet

        ' The row count is used as a condition, so any nonzero count counts as True.
        If cand.Tables(0).Rows.Count Then

            If cand.Tables(0).Rows.Item(0).Item(0) Is DBNull.Value Then
                Return 0
            Else
                Return CInt(cand.Tables(0).Rows.Item(0).Item(0))
            End If
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Looks a student up by process number and returns the name, or an empty string when none
    ''' matches.
    ''' </summary>
    Public Function DaNomeAluno(processo As Integer) As String
        Dim aluno As New IdentAluno(IdentAluno.Columns.NumeroProcesso, processo)
        If aluno.IsNew Then Return ""
        Return aluno.Nome
    End Function

    ''' <summary>
    ''' Copies the school's candidaturas from the previous year into NovoAnoLectivo for students who
    ''' do not yet have one. Escalão IDs are remapped, and the household and alínea rows are copied
    ''' along.
    ''' </summary>
    Public Sub RecuperaCandidaturasAnoLectivoAnterior(NovoAnoLectivo As Integer, IDEscola As Integer, UtilizadorLOG As String)

        Dim _EscaloesService As New EscaloesService()

        Dim AnoLectivo As Integer = NovoAnoLectivo - 1

        ' Existing candidaturas of the new year are loaded without a school filter. A student with
        ' a candidatura at any school in that year therefore counts as already present.
        Dim _ListaEscaloesExiste As List(Of Candidatura) = _
            New CandidaturaCollection().Where(Candidatura.Columns.AnoLectivo, NovoAnoLectivo).Load.ToList

        Dim EquivalenciasTabelas As New Dictionary(Of Integer, Integer)
        ' The 0→0 entry lets a candidatura without an escalão map to no escalão.
        EquivalenciasTabelas.Add(0, 0)
        'Aqui para cada escalao do anolectivo anterior vamos criar os mesmos no ano que vêem
        Dim EscaloesUltimoAnoQueExistem As Data.DataSet = DALSASE.DB.Select().From(Escalo.Schema).Where(Escalo.Columns.Fk_Escola).IsEqualTo(IDEscola).And(Escalo.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet
        For Each r As Data.DataRow In EscaloesUltimoAnoQueExistem.Tables(0).Rows

            ' Each old escalão is matched to the new year's escalão of the same abbreviation and
            ' education level. A duplicate old ID would make Add raise an error.
            Dim NewidEscalao As Integer = _EscaloesService.DaIdEscalaoPeloTipo_Nivel(IDEscola, NovoAnoLectivo, r("Abreviatura"), r("FK_NivelEnsino"))
            EquivalenciasTabelas.Add(r("PK_Escalao"), NewidEscalao)
        Next

        'aqui para cada candidatura do ano lectivo anterior vou verificar se existe para o ano lectivo actual.
        'se existir entao salta corrre a proxima.
        'se não existir, entao cria-se uma nova
        Dim CandidaturasUltimoAnoQueExistem As Data.DataSet = DALSASE.DB.Select().From(Candidatura.Schema) _
                                                                .Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                                                .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                                                .ExecuteDataSet
        For Each r As Data.DataRow In CandidaturasUltimoAnoQueExistem.Tables(0).Rows

            Dim IDAluno As Integer = r("FK_Aluno")

            Dim NewidEscalao As Integer
            ' Indexing raises KeyNotFoundException when the row's escalão is not among this
            ' school's escalões of the previous year.
            NewidEscalao = EquivalenciasTabelas(r.Try("FK_Escalao", 0))
            ' Matched by student only, against the list loaded above.
            Dim candidaturaAluno As Candidatura = _ListaEscaloesExiste.Find(Function(ob) ob.Fk_Aluno = IDAluno)

            If candidaturaAluno Is Nothing Then
                Dim FkAno As Integer = CInt(r("FK_Ano"))
                ' From 2017 onwards, a student whose old year is a final year of a cycle, as
                ' decided by CheckAnoFinalCicloEnsino, is not carried forward.
                If NovoAnoLectivo >= 2017 AndAlso CheckAnoFinalCicloEnsino(FkAno) Then
                    Continue For
                End If
                Dim NewCandidatura As New Candidatura

                NewCandidatura.Fk_Escola = IDEscola
                NewCandidatura.Fk_Aluno = IDAluno
                NewCandidatura.Fk_Matricula = 0
                ' The year moves up by one, except year ID 46, which is kept; e.g. 5 becomes 6,
                ' while 46 stays 46.
                NewCandidatura.Fk_Ano = If(FkAno = 46, FkAno, FkAno + 1)
                NewCandidatura.Fk_Turma = 0
                NewCandidatura.NomeTurma = ""
                NewCandidatura.Repetente = False
                NewCandidatura.AnoLectivo = NovoAnoLectivo
                ' Same remapping as NewidEscalao above, so the new candidatura points at the new
                ' year's escalão.
                NewCandidatura.Fk_Escalao = EquivalenciasTabelas.Item(r.Try("FK_Escalao", 0))
                ' Financial, household and flag values are copied from the old row, each with the
                ' default given to Try; the manual-change and incomplete flags start as False.
                NewCandidatura.ValorCapitacao = r.Try(Of Double)("ValorCapitacao", 0)
                NewCandidatura.NumeroElementosAgregado = r.Try("NumeroElementosAgregado", 0)
                NewCandidatura.MudouEscalaoManual = False
                NewCandidatura.FichaIncompleta = False
                NewCandidatura.AlunoNEE = r.Try(Of Boolean)("AlunoNEE", False)
                NewCandidatura.EmprestimoLivros = r.Try(Of Boolean)("EmprestimoLivros", False)
                NewCandidatura.SemLivros = r.Try(Of Boolean)("SemLivros", False)
                NewCandidatura.Institucionalizado = r.Try(Of Boolean)("Institucionalizado", False)
                NewCandidatura.Rsi = False 'como a no novo programa desapareceu este enquadramento meto sempre a falso tb na base de dados, mesmo que haja candidaturas antigas deste ano com esta informação a 1
                NewCandidatura.TemIrmaos = r.Try(Of Boolean)("TemIrmaos", False)
                NewCandidatura.Observacoes = r.Try(Of String)("Observacoes", "")
                NewCandidatura.NaoAtribuirAse = False 'como a no novo programa desapareceu este enquadramento meto sempre a falso tb na base de dados, mesmo que haja candidaturas antigas deste ano com esta informação a 1
                NewCandidatura.EscAbonoFamilia = r.Try("EscAbonoFamilia", 0)

                NewCandidatura.MatriculaInovarAlunos = r.Try(Of Boolean)("MatriculaInovarAlunos", False)
                NewCandidatura.MatriculaInovarProfissional = r.Try(Of Boolean)("MatriculaInovarProfissional", False)
                NewCandidatura.MatriculaInovarEFA = r.Try(Of Boolean)("MatriculaInovarEFA", False)

                ' Saved before the child rows, because those rows take its Pk_Candidatura as their
                ' foreign key.
                NewCandidatura.Save(UtilizadorLOG)

                ' Household rows of the old candidatura are copied one by one onto the new one,
                ' keeping relationship, name, sibling process number and income figures.
                Dim AgregadosAntes As Data.DataSet = DALSASE.DB.Select().From(CandidaturasAgregado.Schema) _
                    .Where(CandidaturasAgregado.Columns.Fk_Candidatura).IsEqualTo(CInt(r("PK_Candidatura"))) _
                    .ExecuteDataSet

                For Each rr As Data.DataRow In AgregadosAntes.Tables(0).Rows

                    Dim aa As New CandidaturasAgregado
                    aa.Fk_Candidatura = NewCandidatura.Pk_Candidatura
                    aa.Fk_Parentesco = rr.Try("FK_Parentesco", 0)
                    aa.Nome = rr.Try(Of String)("Nome", "")
                    aa.NumProcessoIrmao = rr.Try("NumProcessoIrmao", 0)
                    aa.RAnualSujeitoIRS = rr.Try(Of Double)("RAnualSujeitoIRS", 0)
                    aa.RAnualNaoSujeitoIRS = rr.Try(Of Double)("RAnualNaoSujeitoIRS", 0)
                    aa.DeducoesColecta = rr.Try(Of Double)("DeducoesColecta", 0)
                    aa.ColectaLiquida = rr.Try(Of Double)("ColectaLiquida", 0)

                    aa.Save(UtilizadorLOG)
                Next

                ' Alínea rows are copied in the same way, carrying only the alínea reference.
                Dim AlineasAntes As Data.DataSet = DALSASE.DB.Select().From(CandidaturasAlinea.Schema) _
                    .Where(CandidaturasAlinea.Columns.Fk_Candidatura).IsEqualTo(CInt(r("PK_Candidatura"))) _
                    .ExecuteDataSet

                For Each rr As Data.DataRow In AlineasAntes.Tables(0).Rows

                    Dim aa As New CandidaturasAlinea
                    aa.Fk_Candidatura = NewCandidatura.Pk_Candidatura
                    aa.Fk_Alinea = rr.Try("FK_Alinea", 0)

                    aa.Save(UtilizadorLOG)
                Next
            End If
        Next

    End Sub
#End Region

End Class
End Namespace
