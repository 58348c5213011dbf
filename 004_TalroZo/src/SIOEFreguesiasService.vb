' Keeps the list of SIOE parishes (FreguesiasSIOE rows) with add, rename, remove and list
' operations, each opening and disposing its own DBFactory connection. Delete passes the row and
' the user name to OrmObjectsExtensions.SoftDelete, and GetAll returns only rows whose DeletedOn
' is unset.
Imports InovarDal
Imports InovarDal.PessoalOrmModel
Imports InovarDal.PessoalDataConnection
Imports ServiceStack.OrmLite

Public Class SIOEFreguesiasService

    Public Shared Function GetAll() As List(Of PessoalOrmModel.FreguesiasSIOE)
        Using db = DBFactory.OpenDbConnection()
            Return db.Select(Of FreguesiasSIOE)(Function(x) x.DeletedOn = Nothing)
        End Using
    End Function

    Public Shared Sub Delete(id As Integer, user As String)
        Using db = DBFactory.OpenDbConnection()
            Dim existing = db.GetByIdParam(Of FreguesiasSIOE)(id)
            ' An unknown id returns quietly with no error, so callers cannot tell a missing row
            ' from a deleted one.
            If existing Is Nothing Then
                Return
            End If
            OrmObjectsExtensions.SoftDelete(db, existing, user)
        End Using
    End Sub

    Public Shared Sub Add(idFreguesia As Integer, freguesia As String)
        Using db = DBFactory.OpenDbConnection()
            ' Only IdFreguesia and Freguesia are set, so any other column keeps its default value.
            db.Insert(New FreguesiasSIOE() With {
                .IdFreguesia = idFreguesia,
                .Freguesia = freguesia
            })
        End Using
    End Sub

    Public Shared Sub Update(id As Integer, freguesia As String)
        Using db = DBFactory.OpenDbConnection()
            Dim existing = db.GetByIdParam(Of FreguesiasSIOE)(id)
            If existing Is Nothing Then
                Return
            End If
            ' Only the name changes; IdFreguesia and the row's deletion state stay as stored.
            existing.Freguesia = freguesia
            db.Update(existing)
        End Using
    End Sub

End Class
