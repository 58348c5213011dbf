' Holds the data needed to enrol one student in a class, including special-needs and equipment
' flags. Two read-only properties derive status from the stored keys on every read.
Namespace DALDTOs
Public Class DTOMatricularAluno
    Public Property Processo As Integer
    Public Property PK_Aluno As Integer
    Public Property Aluno As String
    Public Property PK_Turma As Integer
    ''' <summary>
    ''' True only when `PK_Turma` is exactly 0. For example, a constructor call with `pkTurma` = 0
    ''' gives True, while 5 or -1 gives False.
    ''' </summary>
    Public ReadOnly Property NovaMatricula As Boolean
        Get
            Return PK_Turma = 0
        End Get
    End Property
    ''' <summary>
    ''' Recomputed on each read, so a key of 0 or any negative value reports False.
    ''' </summary>
    Public ReadOnly Property ProcessoValido As Boolean
        Get
            Return PK_Aluno > 0
        End Get
    End Property
    Public Property PK_EncEdc As Integer
    Public Property Turma As String
    ' Novos Caracteres MISI
    Public Property NEE As Boolean ' Campo booleano
    Public Property NArquivo As String
    Public Property PIEF As Boolean ' Campo booleano
    Public Property CurriculoAlternativo As Boolean ' Campo booleano 
    Public Property AdmitidoExameCasosEspeciais As Boolean 'Campo booleano 
    Public Property DataConclusaoPIEF As Date
    ''' <summary>
    ''' Nullable, so an unanswered value (`Nothing`) stays distinct from an explicit False.
    ''' </summary>
    Public Property TemComputador As Boolean?
    Public Property TemInternet As Boolean?

    'NOVA ASE 
    Public Property ASE As String

    Public Property Abono As Int32

    Public Property IsCursoLivre As Boolean
    Public Property IsArticuladoSupletivoValido As Boolean

    Public Sub New(ByVal processo As Integer, ByVal pkAluno As Integer, ByVal aluno As String, ByVal pkTurma As Integer, ByVal pkEncEdc As Integer, ByVal turma As String, ByVal nee As Boolean, ByVal narquivo As String, ByVal pief As Boolean, ByVal curriculoalternativo As Boolean, ByVal admitidoexamecasosespeciais As Boolean, ByVal dataConclusaoPIEF As Date, ByVal temComputador As Boolean?, ByVal temInternet As Boolean?)
        Me.Processo = processo
        Me.PK_Aluno = pkAluno
        Me.Aluno = aluno
        Me.PK_Turma = pkTurma
        Me.PK_EncEdc = pkEncEdc
        Me.Turma = turma
        ' Novos Campos MISI
        Me.NEE = nee
        Me.NArquivo = narquivo
        Me.PIEF = pief
        Me.CurriculoAlternativo = curriculoalternativo
        Me.AdmitidoExameCasosEspeciais = admitidoexamecasosespeciais
        Me.DataConclusaoPIEF = dataConclusaoPIEF
        Me.TemComputador = temComputador
        Me.TemInternet = temInternet
    End Sub
End Class
End Namespace
