' Groups a matricula line's subject ids and name with a string-keyed dictionary of possible
' Avaliacao entries. FromDTO fills those fields in one call. IdLinhaAvaliacao, SinteseDisciplina
' and TipoDeImportacao stay at their defaults until they are set separately.
Imports InovarDAL.exames

Namespace DALDTOs
    Public Class DTORepositorioAvaliacoes

        Public Property IdLinhaMatricula As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupoOpcaoDisciplinar As Integer
        Public Property IdTipoDisciplina As Integer
        Public Property NomeDisciplina As String
        ''' <summary>
        ''' FromDTO stores the caller's dictionary reference as is, so later changes to it by the
        ''' caller show up here too.
        ''' </summary>
        Public Property AvaliacoesPossiveis As Dictionary(Of String, Avaliacao)
        Public Property IdLinhaAvaliacao As Integer
        Public Property SinteseDisciplina As String

        Public Enum TipoLog
            Rececao
            Envio
        End Enum

        Public Enum TipoImportacao
            Nenhum
            Todos
            Nota
            SinteseDisciplina
        End Enum

        ''' <summary>
        ''' Left unset, this reads as Nenhum, because Nenhum is the enum's first member and has
        ''' value 0.
        ''' </summary>
        Public Property TipoDeImportacao As TipoImportacao

        Public Class Avaliacao
            Public Property Valor As String
            Public Property Descricao As String
            Public Property Positiva() As Boolean
            Public Property ValorFantasia() As String
            Public Property LinhaAvaliacao As Integer

            Public Sub New()
            End Sub

        End Class

        Public Shared Function FromDTO(idLinhaMatricula As Integer, idDisciplina As Integer,
         idGrupoOpcaoDisciplinar As Integer, idTipoDisciplina As Integer, nomeDisciplina As String, avaliacoes As Dictionary(Of String, Avaliacao)) As DTORepositorioAvaliacoes

            ' After this call, IdLinhaAvaliacao is 0, SinteseDisciplina is Nothing and
            ' TipoDeImportacao is Nenhum.
            Return New DTORepositorioAvaliacoes() With {
                .IdLinhaMatricula = idLinhaMatricula,
                .IdDisciplina = idDisciplina,
                .IdGrupoOpcaoDisciplinar = idGrupoOpcaoDisciplinar,
                .IdTipoDisciplina = idTipoDisciplina,
                .NomeDisciplina = nomeDisciplina,
                .AvaliacoesPossiveis = avaliacoes
            }
        End Function


    End Class
End Namespace
