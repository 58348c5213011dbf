' Carries one daily monitoring record for a student and a descriptor: the descriptor's name, its
' group abbreviation and its own abbreviation, the date as text and an observation.
Namespace DALDTOs
Public Class DTOMonitorizacaoDiariaNew

#Region "Constructor"

    ''' <summary>
    ''' Sets every property except Mes, which stays 0 until it is assigned separately after
    ''' construction.
    ''' </summary>
    Public Sub New(IDMonitorizacaoDiaria As Integer, iDAluno As Integer, iDDescritor As Integer, sigla As String, data As String, nomeDescritor As String, siglaGrupo As String, obs As String)
        Me.IDMonitorizacaoDiaria = IDMonitorizacaoDiaria
        Me.IDAluno = iDAluno
        Me.IDDescritor = iDDescritor
        Me.Sigla = sigla
        Me.Data = data
        Me.NomeDescritor = nomeDescritor
        Me.SiglaGrupo = siglaGrupo
        Me.Obs = obs
    End Sub

#End Region

#Region "Properties"

    Public Property IDMonitorizacaoDiaria As Integer

    Public Property IDAluno As Integer

    Public Property IDDescritor As Integer

    Public Property NomeDescritor As String

    Public Property SiglaGrupo As String

    Public Property Sigla As String

    ''' <summary>
    ''' The date is kept as a string, so comparing or sorting it orders text, not calendar dates.
    ''' </summary>
    Public Property Data As String

    Public Property Obs As String

    Public Property Mes As Integer

#End Region

End Class
End Namespace
