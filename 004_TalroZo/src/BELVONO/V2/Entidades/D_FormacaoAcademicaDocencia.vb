' Academic qualification dimension row for teachers, keyed by qualification code, with a name
' limited to 255 characters and an order.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V2.Entidades
Public Class D_FormacaoAcademicaDocencia
  <PrimaryKey>
  Public Property IdFormacaoAcademica As Int32
  <StringLength(255)>
  Public Property FormacaoAcademica As String
  Public Property Ordem As Int32

End Class
End Namespace
