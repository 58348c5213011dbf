' Reads, saves and deletes the two Filiacao records of a student, which are told apart by
' IdParentesco 1 and 2. GetFiliacaoOrNew is the single lookup: it returns the first row with no
' DeletedOn value, or an unsaved instance that carries only the student and kinship ids.
' GetFiliacoes and DeleteFiliacao are both built on that lookup. Each lookup opens a connection of
' its own.
Imports InovarDal
Imports InovarDal.IdentDataConnection
Imports InovarDal.IdentOrmModel
Imports ServiceStack.OrmLite
Imports InovarDal.Utils

Public Class FiliacaoService

    Public Shared Sub DeleteFiliacao(idAluno As Integer)
        Using conn = DBFactory.OpenDbConnection()
            ' The lookup never returns Nothing. An unsaved placeholder has Id 0, so the Id > 0
            ' test lets only stored rows reach Delete.
            Dim dbFiliacao = GetFiliacaoPaiOrNew(idAluno)
            If dbFiliacao IsNot Nothing AndAlso dbFiliacao.Id > 0 Then
                conn.Delete(dbFiliacao)
            End If
            dbFiliacao = GetFiliacaoMaeOrNew(idAluno)
            If dbFiliacao IsNot Nothing AndAlso dbFiliacao.Id > 0 Then
                conn.Delete(dbFiliacao)
            End If
        End Using
    End Sub

    Public Shared Sub Save(filiacao As Filiacao, user As String, ip As String)
        ' The audit info passed to Save is built from the caller's user name and IP address.
        Dim info = UtilService.BuildBySubSonic(user, ip, 250)
        Using conn = DBFactory.OpenDbConnection()
            conn.Save(filiacao, info)
        End Using
    End Sub

    Public Shared Function GetFiliacoes(idAluno As Integer) As List(Of Filiacao)
        ' The list always has two entries, kinship 1 first, with unsaved placeholders where no row
        ' is stored.
        Return New List(Of Filiacao) From {
            GetFiliacaoPaiOrNew(idAluno),
            GetFiliacaoMaeOrNew(idAluno)
            }
    End Function

    Public Shared Function GetFiliacaoPaiOrNew(idAluno As Integer) As Filiacao
        Return GetFiliacaoOrNew(idAluno, 1)
    End Function

    Public Shared Function GetFiliacaoMaeOrNew(idAluno As Integer) As Filiacao
        Return GetFiliacaoOrNew(idAluno, 2)
    End Function

    Private Shared Function GetFiliacaoOrNew(idAluno As Integer, idParentesco As Integer) As Filiacao
        Using conn = DBFactory.OpenDbConnection()
            ' Rows that have DeletedOn set are skipped. If several rows match, only the first one
            ' returned is used.
            Dim dbFiliacao = conn.SelectParam(Of Filiacao) _
                (Function(x) x.IdAluno = idAluno AndAlso x.IdParentesco = idParentesco AndAlso x.DeletedOn = Nothing).FirstOrDefault()

            If dbFiliacao Is Nothing Then
                dbFiliacao = New Filiacao() With
                    {
                        .IdAluno = idAluno,
                        .IdParentesco = idParentesco
                    }
            End If

            Return dbFiliacao
        End Using
    End Function

End Class
