Imports System
Imports TalroZo.DALDTOs
Imports MilaLia.Core

Namespace DALDTOs
    Public Class SumarioRecurso
        'id = PK_SumarioConteudo
        'TipoSumario = TipoSumario (2 - Link; 3 -  Anexo)
        'IdConteudo = FK_Conteudo
        'Descricao = TituloFicheiro

        Public Property Id As Integer
        ''' <summary>
        ''' Link rewriting happens only in the setter, so every assignment, including object
        ''' initialisers, goes through it.
        ''' </summary>
        Public Property IdSumario As Integer
        Public Property TipoSumario As TipoSumarioEnum
        Public Property App As Integer 'define se tem de ser mostrado na Aula Virtual
        Public Property Descricao As String

        Private _link As String
        Public Property Link As String
            Get
                Return _link
            End Get
            Set(value As String)
                'adiciona protocolo ao link se nao estiver preenchido, porque o WebBrowser tem
                'um bug que nao mostra nada caso o link nao tenha o protocolo

                If (Not String.IsNullOrWhiteSpace(value) AndAlso Not value.Trim().StartsWith("http://", StringComparison.OrdinalIgnoreCase) AndAlso Not value.Trim().StartsWith("https://", StringComparison.OrdinalIgnoreCase)) Then
                    _link = "https://" & value.Trim()
                Else
                    ' Null, blank or already http/https values are kept unchanged, untrimmed, and
                    ' http is not turned into https.
                    _link = value
                End If
            End Set
        End Property

        Public Property Data As Date
        Public Property Origem As Integer

        'ThumbanailBase64: So vai ser usado para mostrar links, nao e grardade na BD
        Public Property ThumbnailBase64 As String

        'no caso dos links pode ser o id do recurso do iconsight, caso seja um conteudo normal este campo tem a ver com o tipo de ficheiro
        Public Property TipoRecurso As Integer

        Public Property NomeFicheiro As String

        Public Property IdAulasConjuntas As String
    End Class
End Namespace
