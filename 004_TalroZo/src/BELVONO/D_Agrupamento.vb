' Declares D_Agrupamento, which inherits DimensaoBase and adds no members, so everything it
' exposes comes from that base; its public parameterless constructor allows New D_Agrupamento().
Imports SubSonic.Schema
Imports System.ComponentModel.DataAnnotations
Imports InovarDal
Imports ServiceStack.DataAnnotations
Imports ServiceStack.OrmLite
Imports SubSonic.SqlGeneration.Schema

Namespace BELVONO

    Public Class D_Agrupamento
        Inherits DimensaoBase

#Region " Constructors "

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

    End Class

End Namespace
