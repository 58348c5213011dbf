Namespace DALDTOs
''' <summary>
''' A student of a class as the class lists, prints and enrolment saves read it: identity, enrolment,
''' order number in the class, situation, level and year in the class, guardian and enrolment flags.
''' </summary>
Public Class DTOAlunosTurma
    Public Property FK_Aluno As Integer
    Public Property FK_Matricula As Integer
    Public Property NomeAluno As String
    Public Property NomeAbreviado As String
    Public Property DataNascimento As Date
    Public Property NumeroProcesso As Integer
    Public Property NumeroOrdemTurma As Integer
    Public Property FK_SituacaoMatricula As Integer
    Public Property SituacaoMatricula As String
    ''' <summary>
    ''' DataSituacao, DataMatricula and DataInicioContrato are Strings, while DataNascimento,
    ''' DataConclusaoPIEF and DataMatriculaAsDate are Date values. Nothing here converts between
    ''' DataMatricula and DataMatriculaAsDate, and the constructor fills only the String one.
    ''' </summary>
    Public Property DataSituacao As String
    Public Property TransitaAno As Boolean
    Public Property FK_Nivel As Integer
    Public Property Nivel As String
    Public Property FK_AnoNaTurma As Integer
    Public Property AnoNaTurma As String
    Public Property Turma As String
    Public Property RepresentanteDosPais As Boolean
    Public Property DataMatricula As String
    Public Property IDMatriculaMISI As String
    Public Property PK_EncEdc As Integer
    Public Property DataInicioContrato As String
    Public Property NEE As Boolean
    Public Property PIEF As Boolean
    Public Property CurriculoAlternativo As Boolean
    Public Property AdmitidoExameCasosEspeciais As Boolean
    Public Property AnoLectivo As Integer
    Public Property DataConclusaoPIEF As Date
    Public Property ExportaAlunoMISI As Boolean
    ''' <summary>
    ''' TemComputador and TemInternet are nullable, so an unanswered question stays Nothing instead
    ''' of becoming False. The constructor's optional parameters default to Nothing, so a caller
    ''' that omits them leaves both unknown.
    ''' </summary>
    Public Property TemComputador As Boolean?
    Public Property TemInternet As Boolean?

    ''' <summary>
    ''' DataMatriculaAsDate and every property from here to NomeEncEducacao are left out of the
    ''' constructor. Each keeps its type's default (Nothing for Strings, False, 0, or the default
    ''' Date) until a caller sets it.
    ''' </summary>
    Public Property DataMatriculaAsDate As Date
    Public Property Ase As String
    Public Property Abono As String
    Public Property CEI As Boolean
    Public Property Observ As String
    Public Property FK_EscolaRegular As Integer
    Public Property NomeEncEducacao As String

    ''' <summary>The student's key under the name the class list's de-duplication reads.</summary>
    Public ReadOnly Property ID_Aluno As Integer
        Get
            ' This property has no setter and always returns FK_Aluno, so the two can never
            ' differ. Setting FK_Aluno changes ID_Aluno as well.
            Return FK_Aluno
        End Get
    End Property

    ''' <summary>
    ''' Each argument is copied into the property of the same name. Several neighbouring parameters
    ''' share a type, for example fkNivel and fkAnoNaTurma (both Integer) and dataSituacao and
    ''' dataMatricula (both String). If a caller swaps such a pair, the code still compiles and
    ''' stores the values in the wrong properties, so named arguments make calls easier to check.
    ''' </summary>
    Sub New(fkAluno As Integer, fkMatricula As Integer, nomeAluno As String, nomeAbreviado As String,
            dataNascimento As Date, numeroProcesso As Integer, numeroOrdemTurma As Integer,
            fkSituacaoMatricula As Integer, situacaoMatricula As String, dataSituacao As String, transitaAno As Boolean,
            fkNivel As Integer, nivel As String, fkAnoNaTurma As Integer, anoNaTurma As String, turma As String,
            representanteDosPais As Boolean, dataMatricula As String, idMatriculaMISI As String, pkEncEdc As Integer,
            dataInicioContrato As String, nee As Boolean, pief As Boolean, curriculoAlternativo As Boolean,
            admitidoExameCasosEspeciais As Boolean, anoLectivo As Integer, dataConclusaoPIEF As Date,
            exportaAlunoMISI As Boolean, Optional temComputador As Boolean? = Nothing, Optional temInternet As Boolean? = Nothing)
        Me.FK_Aluno = fkAluno
        Me.FK_Matricula = fkMatricula
        Me.NomeAluno = nomeAluno
        Me.NomeAbreviado = nomeAbreviado
        Me.DataNascimento = dataNascimento
        Me.NumeroProcesso = numeroProcesso
        Me.NumeroOrdemTurma = numeroOrdemTurma
        Me.FK_SituacaoMatricula = fkSituacaoMatricula
        Me.SituacaoMatricula = situacaoMatricula
        Me.DataSituacao = dataSituacao
        Me.TransitaAno = transitaAno
        Me.FK_Nivel = fkNivel
        Me.Nivel = nivel
        Me.FK_AnoNaTurma = fkAnoNaTurma
        Me.AnoNaTurma = anoNaTurma
        Me.Turma = turma
        Me.RepresentanteDosPais = representanteDosPais
        Me.DataMatricula = dataMatricula
        Me.IDMatriculaMISI = idMatriculaMISI
        Me.PK_EncEdc = pkEncEdc
        Me.DataInicioContrato = dataInicioContrato
        Me.NEE = nee
        Me.PIEF = pief
        Me.CurriculoAlternativo = curriculoAlternativo
        Me.AdmitidoExameCasosEspeciais = admitidoExameCasosEspeciais
        Me.AnoLectivo = anoLectivo
        Me.DataConclusaoPIEF = dataConclusaoPIEF
        Me.ExportaAlunoMISI = exportaAlunoMISI
        Me.TemComputador = temComputador
        Me.TemInternet = temInternet
    End Sub

    ''' <summary>
    ''' The age on the school year's counting day: 15 September when diaContagem is 15, otherwise
    ''' 31 December of AnoLectivo.
    ''' </summary>
    Public Function Idade(diaContagem As Integer) As Integer
        ' The age is not computed here: CalculaIdade receives the birth date, the counting day,
        ' AnoLectivo and FK_AnoNaTurma. Those values must already be set, and the constructor sets
        ' all three. How the year in class affects the result is decided inside CalculaIdade, not
        ' in this class.
        Return EnsinoBasico.UtilService.CalculaIdade(DataNascimento, diaContagem, AnoLectivo, FK_AnoNaTurma)
    End Function
End Class
End Namespace
