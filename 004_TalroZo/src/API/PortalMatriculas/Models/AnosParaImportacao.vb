' Describes one school year available for import, identified by teaching level, modality and year
' type, with an id and a description.
Imports System.Runtime.CompilerServices
Imports TalroZo.API.PortalMatriculas.Models

Namespace API.PortalMatriculas.Models
Public Class AnosParaImportacao

    Property AnoLetivo As Integer

    Property ProcessType As String

    Property NivelEnsino As Integer

    Property Modalidade As String

    Property AnoTipo As String

    Property IdAno As Integer

    Property DescricaoAno As String

    ''' <summary>
    ''' The constructor leaves AnoLetivo at 0 and ProcessType at Nothing, so callers must set both
    ''' separately after construction.
    ''' </summary>
    Sub New(ByVal nivelEnsino As Integer, modalidade As String, anoTipo As String, idAno As Integer, descricaoAno As String)

        Me.NivelEnsino = nivelEnsino
        Me.Modalidade = modalidade
        Me.AnoTipo = anoTipo
        Me.IdAno = idAno
        Me.DescricaoAno = descricaoAno

    End Sub

End Class
End Namespace
