' Persisted row with a database-generated Id and foreign keys declared through References to
' D_Agrupamento, D_FormacaoAcademicaDocencia and D_ConcelhoDocencia.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2
Public Class F_Docencia
    <AutoIncrement()>
    <PrimaryKey()>
    Public Property Id As Integer
    Public Property AnoLetivo As Integer
    <References(GetType(D_Agrupamento))>
    Public Property IdAgrupamento As Integer
    Public Property Idade As Integer
    <References(GetType(D_FormacaoAcademicaDocencia))>
    Public Property IdFormacaoAcademica As Integer
    <References(GetType(D_ConcelhoDocencia))>
    Public Property IdConcelho As Integer
    ''' <summary>
    ''' Vinculo has no StringLength attribute, unlike the lookup text columns, so its column size is
    ''' left to the ORM default.
    ''' </summary>
    Public Property Vinculo As String
    Public Property AntiguidadeAnos As Double
    Public Property AntiguidadeDias As Integer
End Class
End Namespace
