' Lookup row (key, label, sort position) plus a formatter that labels a year as a span.
Imports ServiceStack.DataAnnotations

Namespace BELVONO.V2.Entidades

  Public Class D_AnoLetivo
    <PrimaryKey()>
    Public Property IdAnoLetivo As Integer
    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property AnoLetivo As String
    Public Property Ordem As Integer

    ''' <summary>
    ''' 2023 gives "2023/24"; if ano + 1 has fewer than four digits, Substring throws.
    ''' </summary>
    Public Shared Function GetDescricao(ano As Integer) As String
      Return String.Format("{0}/{1}", ano, CInt(ano + 1).ToString().Substring(2, 2))
    End Function


  End Class

End Namespace
