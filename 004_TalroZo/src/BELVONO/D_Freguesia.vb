' Adds IdConcelho to DimensaoBase. The OrmLite References attribute on it declares a foreign key
' to the D_Concelho table, so each row points to one D_Concelho.
Imports SubSonic.Schema
Imports System.ComponentModel.DataAnnotations
Imports InovarDal
Imports ServiceStack.DataAnnotations
Imports ServiceStack.OrmLite
Imports SubSonic.SqlGeneration.Schema

Namespace BELVONO

    Public Class D_Freguesia
        Inherits DimensaoBase

#Region " Constructors "

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

        <References(GetType(D_Concelho))>
        Public Property IdConcelho As Integer

    End Class

End Namespace
