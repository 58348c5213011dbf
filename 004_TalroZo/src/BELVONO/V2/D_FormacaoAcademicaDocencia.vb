' Lookup row that F_Docencia.IdFormacaoAcademica references; its key is not generated by the
' database, so each insert must supply a unique value.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V2
Public Class D_FormacaoAcademicaDocencia
    <PrimaryKey()>
    Public Property IdFormacaoAcademica As Integer
    <StringLength(255)>
    Public Property FormacaoAcademica As String
    Public Property Ordem As Integer
End Class
End Namespace
