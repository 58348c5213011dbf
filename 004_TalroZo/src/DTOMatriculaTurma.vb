''' <summary>
''' A student's enrolment in a class of a school year: the enrolment's situation and dates (as dd-mm-yyyy
''' text), the class, its year and school, and the application the enrolment belongs to. In the root namespace, as
''' the enrolment services of every part name it without an import.
''' </summary>
Public Class DTOMatriculaTurma
    Public Property Pk_Matricula As Integer
    Public Property Pk_Turma As Integer
    Public Property TurmaDesignacao As String
    Public Property Fk_Ano As Integer
    Public Property AnoTurma As String
    Public Property AnoNomeExtensoTurma As String
    Public Property Fk_Escola As Integer
    Public Property Fk_Nivel As Integer
    Public Property Fk_NivelEnsino As Integer
    Public Property NumeroOrdem As Integer
    Public Property RepresentanteDosPais As Boolean
    Public Property Fk_SituacaoDaMatricula As Integer
    Public Property SituacaoMatricula As String
    Public Property SituacaoMatriculaDescricao As String
    Public Property DataSituacaoMatricula As String
    Public Property DataMatricula As String
    Public Property DataInicioContrato As String
    Public Property NEE As Boolean
    Public Property PIEF As Boolean
    Public Property DataConclusaoPIEF As Date
    Public Property CEI As Boolean
    Public Property RedutorTurma As Boolean
    Public Property AppItem As MilaLia.Core.[Shared].AppItem
End Class
