' Carries a candidacy key together with the date of its last change and the note for that change,
' both stored as strings. All three values come in through the constructor and are reached through
' read-write properties.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Web
Imports galnevex.endpoint.api
Imports InovarRecorrenteDAL
Imports System.ComponentModel.DataAnnotations

Namespace DALDTOsSASE
Public Class DTOObservacoesCandidatura

    Private _PK_Candidatura As Integer
    ''' <summary>
    ''' Kept as text, so its format is whatever the caller supplied.
    ''' </summary>
    Private _DataUltimaAlteracao As String
    Private _ObsAlteracao As String

    Public Property PK_Candidatura() As Integer
        Get
            Return _PK_Candidatura
        End Get
        Set(ByVal value As Integer)
            _PK_Candidatura = value
        End Set
    End Property

    Public Property DataUltimaAlteracao() As String
        Get
            Return _DataUltimaAlteracao
        End Get
        Set(ByVal value As String)
            _DataUltimaAlteracao = value
        End Set
    End Property

    Public Property ObsAlteracao() As String
        Get
            Return _ObsAlteracao
        End Get
        Set(ByVal value As String)
            _ObsAlteracao = value
        End Set
    End Property

    ''' <summary>
    ''' Writes the backing fields directly. The parameter names differ from the property names only
    ''' by case, which VB ignores, so the Me._ prefix is what makes each target unambiguous.
    ''' </summary>
    Public Sub New(ByVal idCandidatura As Integer, ByVal dataUltimaAlteracao As String, obsAlteracao As String)
        Me._PK_Candidatura = idCandidatura
        Me._DataUltimaAlteracao = dataUltimaAlteracao
        Me._ObsAlteracao = obsAlteracao
    End Sub

End Class
End Namespace
