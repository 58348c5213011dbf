' Adds an integer IdAgrupamento and an IsSede flag to DimensaoBase. Unlike D_Freguesia.IdConcelho,
' IdAgrupamento carries no References attribute, so no link to D_Agrupamento is declared here.
Imports SubSonic.Schema
Imports System.ComponentModel.DataAnnotations
Imports InovarDal
Imports ServiceStack.DataAnnotations
Imports ServiceStack.OrmLite
Imports SubSonic.SqlGeneration.Schema

Namespace BELVONO

    Public Class D_Escola
        Inherits DimensaoBase

#Region " Constructors "

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

        Public Property IdAgrupamento As Integer
        Public Property IsSede As Boolean

    End Class

End Namespace
