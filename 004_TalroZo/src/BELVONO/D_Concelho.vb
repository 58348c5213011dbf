Imports SubSonic.Schema
Imports System.ComponentModel.DataAnnotations
Imports InovarDal
Imports ServiceStack.DataAnnotations
Imports ServiceStack.OrmLite
Imports SubSonic.SqlGeneration.Schema

Namespace BELVONO

    ''' <summary>
    ''' Municipality dimension. It has only the members inherited from DimensaoBase and no
    ''' GetDefaults list.
    ''' </summary>
    Public Class D_Concelho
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
