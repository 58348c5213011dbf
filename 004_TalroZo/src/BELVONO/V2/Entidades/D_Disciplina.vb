' Maps a row keyed by IdDisciplina and derives a normalized key from a Disciplina name through two
' BuildKey overloads.
Imports ServiceStack.DataAnnotations
Imports MilaLia.Core.Extensions

Namespace BELVONO.V2.Entidades
Public Class D_Disciplina

#Region "Properties"

    <PrimaryKey>
    Public Property IdDisciplina As Integer

    <System.ComponentModel.DataAnnotations.StringLength(255)>
    Public Property Disciplina As String

    Public Property Ordem As Integer

    <System.ComponentModel.DataAnnotations.StringLength(50)>
    Public Property Sigla As String

#End Region

    Public Function BuildKey() As String

        Return BuildKey(Disciplina)

    End Function

    ''' <summary>
    ''' Trims, removes inner spaces, applies StripAccents and lowercases, so " Ciencias Naturais "
    ''' gives "cienciasnaturais"; tabs inside stay, and Nothing throws on Trim.
    ''' </summary>
    Public Shared Function BuildKey(descricao As String) As String

        Return descricao.Trim.Replace(" ", "").StripAccents.ToLower

    End Function

End Class
End Namespace
