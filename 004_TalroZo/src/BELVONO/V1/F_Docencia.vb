' Defines an OrmLite-mapped fact record with a school year, an age, a link type and seniority
' stored both in years and in days. Two integer foreign keys point to dimension classes that add
' nothing to DimensaoBase.
Imports ServiceStack.DataAnnotations
Imports System.ComponentModel.DataAnnotations

Namespace BELVONO.V1
    Public Class F_Docencia
        <PrimaryKey>
        <AutoIncrement>
        Public Property Id As Integer

        Public Property AnoLetivo As Integer

        Public Property Idade As Integer

        ''' <summary>
        ''' Each References attribute ties the key to a dimension type by class. OrmLite takes table
        ''' names from class names, so the two empty subclasses give each reference its own table.
        ''' </summary>
        <References(GetType(D_FormacaoAcademicaDocencia))>
        Public Property IdFormacaoAcademica As Integer

        <References(GetType(D_ConcelhoDocencia))>
        Public Property IdConcelho As Integer

        Public Property Vinculo As String

        Public Property AntiguidadeAnos As Double
        Public Property AntiguidadeDias As Double
    End Class

    Public Class D_ConcelhoDocencia
        Inherits DimensaoBase
    End Class
    Public Class D_FormacaoAcademicaDocencia
        Inherits DimensaoBase
    End Class
End Namespace
