' Adds an integer Valor and two flags, Positiva and QualidadeEnsino, to DimensaoBase. Nothing in
' this class derives either flag from Valor, so callers must set all three.
Imports System.ComponentModel.DataAnnotations
Imports ServiceStack.OrmLite

Namespace BELVONO

    Public Class D_Avaliacao
        Inherits DimensaoBase

#Region " Constructors "

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

        Public Property Valor As Integer
        Public Property Positiva As Boolean
        Public Property QualidadeEnsino As Boolean

    End Class

End Namespace
