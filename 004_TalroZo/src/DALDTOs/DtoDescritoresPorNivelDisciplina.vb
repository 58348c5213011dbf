' Holds a descriptor for a level and discipline with its conteudo and domain ids, observation
' texts at three levels and the chosen observation, all as auto-properties. The constructor fills
' eleven of them. IDAluno stays 0 and ListaMonitorizacaoProDescritor stays Nothing until a caller
' sets them.
Namespace DALDTOs
Public Class DtoDescritoresPorNivelDisciplina


    Property TextoObsPorConteudo As String
    Property ObsEscolhidas As String
    Property TextoObsPorDominio As String
    Property TextoObsPorDescritor As String
    Property ListaMonitorizacaoProDescritor As DtoMonitorizacao
    Property IdTextoObs As Integer
    Property IdDescritor As Integer
    Property IdNivel As Integer
    Property IdDisciplinas As Integer
    Property IdConteudo As Integer
    Property IdDominio As Integer
    Property TextoDescritor As String

    Property IDAluno As Integer

    ''' <summary>
    ''' The argument obsSelecionada is stored in ObsEscolhidas. The descriptor text sits between the
    ''' domain and descriptor observation texts in the argument list.
    ''' </summary>
    Public Sub New(idDescritor As Integer, idNivel As Integer, idDisciplinas As Integer,
                   idConteudo As Integer, idDominio As Integer, idTextoObs As Integer, textoObsPorDominio As String,
                   textoDescritor As String, textoObsPorDescritor As String, textoObsPorConteudo As String,
                   obsSelecionada As String)

        Me.IdDescritor = idDescritor
        Me.IdNivel = idNivel
        Me.IdDisciplinas = idDisciplinas
        Me.IdConteudo = idConteudo
        Me.IdDominio = idDominio
        Me.TextoDescritor = textoDescritor
        Me.IdTextoObs = idTextoObs
        Me.TextoObsPorDominio = textoObsPorDominio
        Me.TextoObsPorDescritor = textoObsPorDescritor
        Me.ObsEscolhidas = obsSelecionada
        Me.TextoObsPorConteudo = textoObsPorConteudo

    End Sub

End Class
End Namespace
