Imports System.Runtime.CompilerServices
Imports InovarDal.DALIDENT

Namespace GLOBAL_
    ''' <summary>
    ''' The short name of a school year as classes show it ("7.º ano"): the year's NomeAbreviadoParaTurma,
    ''' or its designation when the year has no short name. A module, as callers also ask a year key for its
    ''' name (ano.GetNomeAnoAbreviadoTurma()).
    ''' </summary>
    Public Module NomeAnoEscolarService

        Public Function GetNomeAnoAbreviadoTurma(nomeAno As NomeAnoEscolar) As String
            If nomeAno Is Nothing Then Return ""
            If Not String.IsNullOrEmpty(nomeAno.NomeAbreviadoParaTurma) Then Return nomeAno.NomeAbreviadoParaTurma
            Return If(nomeAno.Designacao, "")
        End Function

        ''' <summary>The short name of the year with this key; an unknown key gives "".</summary>
        <Extension()>
        Public Function GetNomeAnoAbreviadoTurma(idAno As Integer) As String
            If idAno <= 0 Then Return ""
            Dim nomeAno As New NomeAnoEscolar(idAno)
            If nomeAno.IsNew Then Return ""
            Return GetNomeAnoAbreviadoTurma(nomeAno)
        End Function

        ''' <summary>
        ''' The short name of a class's year in a school year. The year already read (nomeAno) is used when it
        ''' is the one asked for; otherwise it is read by its key.
        ''' </summary>
        Public Function GetNomeAnoAbreviadoTurma(idAno As Integer, anoLectivo As Integer, Optional nomeAno As NomeAnoEscolar = Nothing) As String
            If nomeAno IsNot Nothing AndAlso nomeAno.Pk_NomeAnoEscolar = idAno Then Return GetNomeAnoAbreviadoTurma(nomeAno)
            Return GetNomeAnoAbreviadoTurma(idAno)
        End Function

        ''' <summary>The short name already known for the class's year (nomeAnoAbreviado) or, when blank, the year's own.</summary>
        Public Function GetNomeAnoAbreviadoTurma(idAno As Integer, anoLectivo As Integer, nomeAnoAbreviado As String) As String
            If Not String.IsNullOrEmpty(nomeAnoAbreviado) Then Return nomeAnoAbreviado
            Return GetNomeAnoAbreviadoTurma(idAno)
        End Function

        ''' <summary>The short names of the years, by the same keys.</summary>
        Public Function ConvertEmNomeAbreviadoTurma(anos As Dictionary(Of Integer, NomeAnoEscolar)) As Dictionary(Of Integer, String)
            Return anos.ToDictionary(Function(a) a.Key, Function(a) GetNomeAnoAbreviadoTurma(a.Value))
        End Function

    End Module
End Namespace
