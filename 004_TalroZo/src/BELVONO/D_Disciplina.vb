' Adds a Sigla of up to 50 characters to DimensaoBase, plus a key built from a description that
' ignores spaces and letter case.
Imports SubSonic.Schema
Imports System.ComponentModel.DataAnnotations
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports ServiceStack.DataAnnotations
Imports ServiceStack.OrmLite
Imports SubSonic.SqlGeneration.Schema

Namespace BELVONO

    Public Class D_Disciplina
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

        ''' <summary>
        ''' Uses the inherited Descricao, so a key built from an instance matches one built from the
        ''' same raw text.
        ''' </summary>
        Public Function BuildKey() As String
            Return BuildKey(Descricao)
        End Function

        Public Shared Function BuildKey(descricao As String) As String
            ' Trims the ends, removes every remaining space, applies StripAccents and lower-cases
            ' the result: " Ciencias Naturais " becomes "cienciasnaturais". Passing Nothing throws
            ' on Trim.
            Return descricao.Trim.Replace(" ", "").StripAccents.ToLower()
        End Function

    End Class

End Namespace
