Imports MilaLia.Core.Shared

''' <summary>
''' A student's enrolment with its class: situation, year, level and order number in the class,
''' enrolment dates (day-month-year text) and flags, and the application (regular or vocational)
''' it belongs to.
''' </summary>
Public Class DTOMatriculaTurma
    Public Property Pk_Matricula As Integer
    Public Property Pk_Turma As Integer
    Public Property TurmaDesignacao As String
    Public Property AnoTurma As String
    Public Property AnoNomeExtensoTurma As String
    Public Property Fk_Ano As Integer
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
    Public Property DataConclusaoPIEF As Date
    Public Property NEE As Boolean
    Public Property PIEF As Boolean
    Public Property CEI As Boolean
    Public Property RedutorTurma As Boolean
    Public Property AppItem As AppItem
End Class
