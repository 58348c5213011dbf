' Fact row with one teacher in one school year and grouping: age, municipality, qualification,
' link type and seniority. The municipality and qualification ids reference the two docência
' dimension tables.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades
Public Class F_Docencia
  <PrimaryKey, AutoIncrement>
  Public Property Id As Int32

  Public Property AnoLetivo As Int32
  <References(GetType(D_Agrupamento))>
  Public Property IdAgrupamento As Int32

  Public Property Idade As Int32
  <References(GetType(D_FormacaoAcademicaDocencia))>
  Public Property IdFormacaoAcademica As Int32
  <References(GetType(D_ConcelhoDocencia))>
  Public Property IdConcelho As Int32

  Public Property Vinculo As String

#Region "Antiguidade - ANOS"

  ''' <summary>
  ''' Filled from total service days divided by 365, so it can be fractional, for example 548 days
  ''' gives about 1.5.
  ''' </summary>
  Public Property AntiguidadeAnos As Double

  Public Property AntiguidadeDias As Int32

#End Region 'Antiguidade - ANOS

End Class
End Namespace
