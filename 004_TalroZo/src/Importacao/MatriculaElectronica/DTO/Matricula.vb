Namespace Importacao.MatriculaElectronica.DTO
''' <summary>
''' One application of the electronic enrolment portal, as read from its file or service: the student, the guardian,
''' the school and course applied for, and what the import decides about it.
''' </summary>
Partial Public Class Matricula

    ' The student (Aluno_*): portal id, identification, documents, address, contacts and support.
    Public Property Aluno_ID_Matricula_Str As String
    Public Property Aluno_PK_Matricula As Integer
    Public Property Aluno_PK_Aluno As Integer
    Public Property Aluno_Processo As Integer
    Public Property Aluno_NomeProprio As String
    Public Property Aluno_Sexo As String
    Public Property Aluno_DataNascimento As String
    Public Property Aluno_NaturalidadePaisSigla As String
    Public Property Aluno_NacionalidadeSigla As String
    Public Property Aluno_Residencia As String
    Public Property Aluno_CP4 As String
    Public Property Aluno_CP3 As String
    Public Property Aluno_CPLocalidade As String
    Public Property Aluno_CodConcelho As String
    Public Property Aluno_Doc As String
    Public Property Aluno_ID_Doc As Integer
    Public Property Aluno_ValidadeDoc As String
    Public Property Aluno_NIF As Integer
    Public Property Aluno_NumBeneficiario As String
    Public Property Aluno_IDTipoSubsidio As Integer
    Public Property Aluno_NumSubsidio As String
    Public Property Aluno_Email As String
    Public Property Aluno_Telf As String
    Public Property Aluno_Telm As String
    Public Property Aluno_Observacao As String
    Public Property Aluno_CEI As Boolean
    Public Property Aluno_NEE As Boolean
    Public Property Aluno_VacinasEmDia As Boolean
    Public Property Aluno_TemComputador As Boolean?
    Public Property Aluno_AcessoInternet As Boolean?
    Public Property Aluno_AnosFrequentados As Integer
    Public Property Aluno_Cod_Escola As String
    Public Property Aluno_Foto As String
    Public Property Aluno_UrlFoto As String
    Public Property Aluno_FotoByte As Byte()
    Public Property Aluno_Anexos As List(Of Anexo)

    ' The guardian (EncEdc_*) and the parents' schooling.
    Public Property EncEdc_Parentesco As Integer
    Public Property EncEdc_NomeProprio As String
    Public Property EncEdc_Sexo As String
    Public Property EncEdc_DataNascimento As String
    Public Property EncEdc_NaturalidadePaisSigla As String
    Public Property EncEdc_NacionalidadeSigla As String
    Public Property EncEdc_Residencia As String
    Public Property EncEdc_CP4 As String
    Public Property EncEdc_CP3 As String
    Public Property EncEdc_CPLocalidade As String
    Public Property EncEdc_CodDistrito As String
    Public Property EncEdc_CodConcelho As String
    Public Property EncEdc_Doc As String
    Public Property EncEdc_ID_Doc As Integer
    Public Property EncEdc_NIF As String
    Public Property EncEdc_Niss As String
    Public Property EncEdc_Email As String
    Public Property EncEdc_Telf As String
    Public Property EncEdc_Telm As String
    Public Property EncEdc_CodProfissao As String
    Public Property EncEdc_ID_Nivel As Integer
    Public Property EncEdc_ID_SituacaoProfissao As Integer
    Public Property EncEdc_Consentimentos As List(Of String)
    Public Property Pai_Desconhecido As Boolean
    Public Property Pai_ID_Nivel As Integer
    Public Property Mae_Desconhecido As Boolean
    Public Property Mae_ID_Nivel As Integer

    ' The school, course and year applied for, and the import's decision on the application.
    Public Property CodEscola As String
    Public Property NomeEscola As String
    Public Property CodCurso As Integer
    Public Property NomeCurso As String
    Public Property AnoEscolaridadePortal As String
    Public Property EscalaoAbonoFamilia As String
    Public Property Pk_Turma As Integer
    Public Property Matricular As Boolean
    Public Property Bloqueado As Boolean
    Public Property CabecalhoBloqueio As String
    Public Property MotivosBloqueio As List(Of String) = New List(Of String)
End Class

''' <summary>
''' The support scheme of Aluno_IDTipoSubsidio: none, social security (NISS) or the civil servants' scheme (CGA).
''' </summary>
Public Enum TipoSubsidio
    Nenhum = 1
    NISS = 2
    CGA = 3
End Enum
End Namespace
