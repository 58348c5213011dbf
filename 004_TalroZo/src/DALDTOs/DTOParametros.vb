' Carries one assessment parameter's identifiers and labels: parameter, domain, discipline, group
' and type keys, a code, a school year, an ordering number and an AppItem tag. The short
' constructor forwards to the full one with AppItem.EnsinoBasico as the default. The parameter key
' arrives as a string and is converted to an integer. The availability list is not filled by
' either constructor.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.DTOs
Imports MilaLia.Core.Shared
Imports TalroZo.EnsinoBasico.ParametroAvaliacao
Imports TalroZo.EnsinoBasico.TipoAvaliacao

Namespace DALDTOs
Public Class DTOParametros
    Public Property Pk_Parametro As Integer
    Public Property Designacao As String
    Public Property Pk_Dominio As Integer
    Public Property DesignacaoDominio As String
    Public Property Codigo As String
    Public Property AnoLectivo As Integer
    Public Property Pk_Disciplina As Integer
    Public Property Pk_Grupo As Integer
    Public Property Pk_Tipo As Integer
    ''' <summary>
    ''' The New initializer runs before either constructor body, so this list is an empty List
    ''' rather than Nothing on every new instance.
    ''' </summary>
    Public Property lDisponibilidade As New List(Of DTOParametroAvaliacao.AnoDisponivel)

    Public Property Ordem As Integer

    Public Property AppItem As AppItem

    Public Sub New(idParametro As String, nomeParametro As String, idDominio As Integer, nomeDominio As String, vCodigo As String, ano As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, ordem As Integer)
        ' Forwarding keeps a single place for the assignments and fixes the AppItem default to
        ' EnsinoBasico for callers that omit it.
        Me.New(idParametro, nomeParametro, idDominio, nomeDominio, vCodigo, ano, idDisciplina, idGrupo, idTipo, ordem, AppItem.EnsinoBasico)
    End Sub

    Public Sub New(idParametro As String, nomeParametro As String, idDominio As Integer, nomeDominio As String, vCodigo As String, ano As Integer, idDisciplina As Integer, idGrupo As Integer, idTipo As Integer, ordem As Integer, appItem As AppItem)
        ' CInt parses the text, so "42" becomes 42. Non-numeric text such as "abc" throws
        ' InvalidCastException, and a number beyond Integer range throws OverflowException.
        _Pk_Parametro = CInt(idParametro)
        ' Assigning the auto-property backing fields directly has the same effect as assigning the
        ' properties.
        _Designacao = nomeParametro
        _Pk_Dominio = idDominio
        _DesignacaoDominio = nomeDominio
        _Codigo = vCodigo
        _AnoLectivo = ano
        _Pk_Disciplina = idDisciplina
        _Pk_Grupo = idGrupo
        _Pk_Tipo = idTipo
        Me.Ordem = ordem
        Me.AppItem = appItem
    End Sub

End Class
End Namespace
