' Holds one disciplinary record as plain properties with no behaviour. Foreign keys for the
' student, enrolment, class, reason, penalty and reporter sit beside matching descriptive texts
' and codes, so one instance carries both the references and what to display.
Imports MilaLia.Core.Shared

Namespace DALDTOs
Public Class DTOAcaoDisciplinar

    Public Property PK_RegistoDisciplinar As Integer
    Public Property NumProcessoDisciplinar As String
    Public Property AnoLetivo As Integer
    Public Property FK_Aluno As Integer
    Public Property FK_Matricula As Integer
    Public Property FK_Turma As Integer
    Public Property DataOcorrencia As Date
    Public Property FK_MotivoDisciplinar As Integer
    Public Property DescricaoMotivo As String
    Public Property ObservacoesOcorrencia As String
    Public Property FK_PenaDisciplinar As Integer
    Public Property DescricaoPena As String
    ''' <summary>
    ''' DataPena is text, unlike DataOcorrencia, so whoever fills or reads it must handle its date
    ''' format.
    ''' </summary>
    Public Property DataPena As String
    Public Property ObservacoesPena As String
    Public Property CodigoMotivo As String
    Public Property CodigoPena As String
    Public Property FK_Relator As Integer
    Public Property NomeRelator As String
    Public Property AlunoNome As String
    Public Property AlunoProcesso As Integer
    Public Property IdEscola As Integer
    Public Property Turma As String
    Public Property TurmaAno As String
    Public Property IDAno As Integer
    Public Property TemAnexos As Boolean
    ''' <summary>
    ''' This is the only property given a starting value, so a new instance carries AppItem.i9 until
    ''' it is overwritten.
    ''' </summary>
    Public Property AppItem As AppItem = AppItem.i9

End Class
End Namespace
