' Two property bags for active-student listings with no behaviour. The first keys a student by
' integer process number and student key. The second keeps identifying and class data mostly as
' text.
Imports MilaLia.Core.Shared

Namespace DALDTOs
Public Class DTOAlunosAtivosBrivoza

    Property Nome As String
    Property NIF As String
    Property Processo As Integer
    Property Email As String
    Property PkAluno As Integer
    Property Fk_encarregadoEducaco As Integer

    Property ApplicacaoOrigem As AppItem
End Class

Public Class DTOAlunosAtivosCC
    Property Nome As String
    ''' <summary>
    ''' Processo is String here but Integer in DTOAlunosAtivosBrivoza, so values need conversion
    ''' between the two.
    ''' </summary>
    Property Processo As String
    Property Documento As String
    Property Turma As String
    Property Validade As String
    Property Situacao As String

    Public Property FKAno As Integer
    Public Property DataNascimento As String

    Public Property EE As String
End Class
End Namespace
