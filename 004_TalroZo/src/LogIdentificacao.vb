' Records and reads back an audit trail of changes to a student's identification record and parent
' records. The first Log overload builds a list of differences with
' LogIdentificacaoCompare.BuildDiff and saves one row with the serialized list, timestamp, IP and
' user id. The second overload saves a list the caller supplies. GetLog loads a student's rows and
' rebuilds each one as an ObjLog keyed by its timestamp.
Imports InovarDal.DALIDENT
Imports InovarDal.Inovar
Imports InovarDal.IdentOrmModel
Imports MilaLia.Core.Extensions
Imports System.Web.Security

Public Class LogIdentificacao

    Public Shared Function GetLog(idAluno As Integer) As Dictionary(Of Date, ObjLog)
        Dim oLogs As IdentAlunoLogCollection = New IdentAlunoLogCollection().Where(IdentAlunoLog.Columns.Fk_IdentAluno, idAluno).Load()
        If Not oLogs.Any Then Return New Dictionary(Of Date, ObjLog)

        Dim result As New Dictionary(Of Date, ObjLog)

        For Each registo In oLogs
            Dim user As MembershipUser = InovarMembership.GetUser(registo.IDUtilizador)
            Dim username As String = ""
            ' An id with no membership user leaves the name as an empty string.
            If user IsNot Nothing Then
                username = user.UserName
            End If

            ' Assigning through the indexer means rows that share the same timestamp overwrite
            ' each other, so the last one loaded wins.
            result.Item(registo.Data) = New ObjLog With {
                .alteracoes = registo.Alteracoes.Deserialize(Of List(Of String)),
                .ip = registo.Ip,
                .user = username
            }
        Next registo

        Return result
    End Function

    Public Shared Sub Log(oldI As IdentAluno, newI As IdentAluno,
                   oldFPai As Filiacao, newFPai As Filiacao,
                   oldFMae As Filiacao, newFMae As Filiacao,
                   idUtilizador As Integer, ip As String)


        Dim listaAlteracoes = New List(Of String)
        listaAlteracoes.AddRange(LogIdentificacaoCompare.BuildDiff(oldI, newI))

        ' A parent is compared only when both its old and new records exist, so adding or removing
        ' a whole parent record adds no entry.
        If oldFPai IsNot Nothing AndAlso newFPai IsNot Nothing Then
            listaAlteracoes.AddRange(LogIdentificacaoCompare.BuildDiff(oldFPai, newFPai))
        End If

        If oldFMae IsNot Nothing AndAlso newFMae IsNot Nothing Then
            listaAlteracoes.AddRange(LogIdentificacaoCompare.BuildDiff(oldFMae, newFMae))
        End If

        ' When nothing differs, no row is saved.
        If listaAlteracoes.Count = 0 Then Return

        Dim registo As New IdentAlunoLog
        ' The row is linked through the old record's key, so oldI must not be null.
        registo.Fk_IdentAluno = oldI.Pk_IdentAluno
        registo.Data = Now
        registo.Ip = ip
        registo.IDUtilizador = idUtilizador
        registo.Alteracoes = listaAlteracoes.Serialize
        registo.Save()
    End Sub

    ''' <summary>
    ''' No empty check here, so an empty list is still saved as a row.
    ''' </summary>
    Public Shared Sub Log(FKAluno As Integer, idUtilizador As Integer, ip As String, ListaAlteracoes As List(Of String))
        Dim registo As New IdentAlunoLog
        registo.Fk_IdentAluno = FKAluno
        registo.Data = Now
        registo.Ip = ip
        registo.IDUtilizador = idUtilizador
        registo.Alteracoes = ListaAlteracoes.Serialize
        registo.Save()
    End Sub

    Public Class ObjLog
        Public Property user As String
        Public Property alteracoes As List(Of String)
        Public Property ip As String
    End Class
End Class
