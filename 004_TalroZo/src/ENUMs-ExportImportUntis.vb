''' <summary>
''' Declares a timetable import in which identifiers read from the source, passed as strings such as
''' turmaIn, disciplinaIn or professorInOuNif, are mapped onto integer ids of this system, passed as
''' turmaOut, disciplinaOut or professorOut. Read-only lists expose the rooms, teachers, classes,
''' roles and lessons involved, and the Get functions answer lookups for one source class. The
''' mapping members each take a saveToDB flag, while SaveMapsToDB, RefrescarAssociacoes and
''' ExecutarImportacao are separate calls.
''' </summary>
Public Interface IImportUntisData
    ReadOnly Property AnoLectivo As Integer

    ReadOnly Property Salas As List(Of TuploSala)
    ReadOnly Property Professores As List(Of TuploProfessor)
    ReadOnly Property Turmas As List(Of TuploTurma)
    ReadOnly Property Tipos As TipoTurma()

    ReadOnly Property Cargos As List(Of TuploCargoTurma)
    ReadOnly Property IdsProfessorCargoImportados As List(Of Integer)

    ReadOnly Property AulasImportadas As List(Of TuploAula)
    ReadOnly Property AulasCargos As List(Of TuploAulaCargo)

    ReadOnly Property ActualizarFaltas As Boolean
    ReadOnly Property DataInicio As DateTime
    ReadOnly Property DataFim As DateTime

    ''' <summary>
    ''' Both take a source class identifier and return a HashSet, so each source role or discipline
    ''' identifier appears at most once in the result.
    ''' </summary>
    Function GetIdsCargosUntisDaTurma(turmaIn As String) As HashSet(Of String)
    Function GetIdsDisciplinasUntisApoiosDaTurma(turmaIn As String) As HashSet(Of String)

    Function GetDisciplinasPara(turma As String) As List(Of TuploTurmaDisciplinaTurno)

    ''' <summary>
    ''' Grupo, turno and tipos are all looked up by the same source pair of class and discipline,
    ''' and each is returned as an Integer.
    ''' </summary>
    Function GetGrupoPara(turma As String, disciplina As String) As Integer
    Function GetTurnoPara(turma As String, disciplina As String) As Integer
    Function GetTiposPara(turmaIn As String, disciplinaIn As String) As Integer

    Sub AssociarSala(salaIn As String, salaOut As Integer, saveToDB As Boolean)
    Sub AssociarProfessor(professorInOuNif As String, professorOut As Integer, saveToDB As Boolean)

    ''' <summary>
    ''' tipo is an Integer here, while the support-lesson counterparts in IImportUntisDataApoio take
    ''' the TipoTurma enum.
    ''' </summary>
    Sub AssociarTurma(turmaIn As String, tipo As Integer, turmaOut As Integer, saveToDB As Boolean)
    Sub DesassociarTurma(turmaIn As String, saveToDB As Boolean)


    Sub AssociarTurmaParaCargos(turmaIn As String, tipo As Integer, saveToDB As Boolean)
    Sub DesassociarTurmaParaCargos(turmaIn As String, saveToDB As Boolean)

    ''' <summary>
    ''' Takes the type twice, as the integer tipo and as the TipoTurma value tipoTurma;
    ''' DesassociarAssociarDisciplina takes the same arguments.
    ''' </summary>
    Sub AssociarDisciplina(turmaIn As String, disciplinaIn As String, disciplinaOut As Integer, grupo As Integer, turno As Integer, tipo As Integer, tipoTurma As TipoTurma, saveToDB As Boolean)
    Sub DesassociarDisciplina(turmaIn As String, disciplinaIn As String, saveToDB As Boolean)
    Sub DesassociarAssociarDisciplina(turmaIn As String, disciplinaIn As String, disciplinaOut As Integer, grupo As Integer, turno As Integer, tipo As Integer, tipoTurma As TipoTurma, saveToDB As Boolean)

    Sub AssociarCargo(turmaIn As String, cargoIn As String, cargoOut As Integer, turmaOut As Integer, tipo As Integer, saveToDB As Boolean)

    Sub MarcarDisciplinaParaCargo(turmaIn As String, disciplinaIn As String, tipoTurma As TipoTurma, saveToDB As Boolean)
    Sub DesmarcarDisciplinaParaCargo(turmaIn As String, disciplinaIn As String, saveToDB As Boolean)

    Sub RefrescarAssociacoes()
    Sub ExecutarImportacao(nomeUtilizador As String, ip As String, data As String)

    Sub AtualizaGrelhaZero(l As List(Of EnsinoBasico.AnoLectivo.TempoLectivo.Grelha.DTO.TempoGrelha))
    Sub UpdateToSnapshots(data As String)
    Function VerificaTemDatas() As Boolean

    Sub SaveMapsToDB()
End Interface

''' <summary>
''' Adds support lessons to the base import: Apoios lists them and GetApoiosPara filters them by one
''' source teacher identifier or NIF.
''' </summary>
Public Interface IImportUntisDataApoio
    Inherits IImportUntisData

    ReadOnly Property Apoios As List(Of TuploApoio)

    Function GetApoiosPara(professorInOuNif As String) As List(Of TuploApoio)

    Sub AssociarTurmaParaApoios(turmaIn As String, tipo As TipoTurma, saveToDB As Boolean)
    Sub DesassociarTurmaParaApoios(turmaIn As String, saveToDB As Boolean)

    Sub MarcarDisciplinaParaApoios(turmaIn As String, disciplinaIn As String, tipoTurma As TipoTurma, saveToDB As Boolean)
    Sub DesmarcarDisciplinaParaApoios(turmaIn As String, disciplinaIn As String, saveToDB As Boolean)

    ''' <summary>
    ''' grupoOut is a String here, whereas GetGrupoPara in the base interface returns an Integer.
    ''' </summary>
    Sub AssociarApoio(professorInOuNif As String, turmaIn As String, disciplinaIn As String, professorOut As Integer, tipo As TipoTurma, disciplinaOut As Integer, grupoOut As String, saveToDB As Boolean)
End Interface
