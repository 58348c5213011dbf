' Adds a Sigla property to DimensaoBase, capped at 50 characters by its StringLength attribute.
' That is the same limit D_Disciplina uses and wider than D_Situacao's 2.
Imports SubSonic.Schema
Imports System.ComponentModel.DataAnnotations
Imports InovarDal
Imports ServiceStack.DataAnnotations
Imports ServiceStack.OrmLite
Imports SubSonic.SqlGeneration.Schema

Namespace BELVONO

    Public Class D_Momento
        Inherits DimensaoBase

#Region " Constructors "

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

        <StringLength(50)>
        Public Property Sigla As String

    End Class

End Namespace
