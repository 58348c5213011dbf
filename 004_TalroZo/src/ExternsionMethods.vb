' Saves or inserts OrmBase records through OrmLite on a given connection, stamping each with the
' user name and writing the new key back after an insert.
Imports ServiceStack.OrmLite
Imports System.Data
Imports InovarDal

Public Module ExternsionMethods

    Function [Save](db As IDbConnection, e As OrmBase, [user] As String) As OrmBase
        e.User = user
        ' An Id equal to Nothing, the type's default, marks a record not yet stored, so it is
        ' inserted; otherwise it is updated.
        If e.Id = Nothing Then
            db.Insert(Of OrmBase)(e)
            e.Id = CInt(db.GetLastInsertId())
        Else
            db.Update(Of OrmBase)(New OrmBase() {e})
        End If

        Return e
    End Function

    Function [SaveAll](db As IDbConnection, e As IEnumerable(Of OrmBase), [user] As String) As IEnumerable(Of OrmBase)
        For Each item In e
            Save(db, item, [user])
        Next

        Return e
    End Function

    Function [Insert](db As IDbConnection, e As OrmBase, [user] As String) As OrmBase
        e.User = user
        ' Unlike Save, this inserts whatever the current Id is.
        db.Insert(Of OrmBase)(e)
        e.Id = CInt(db.GetLastInsertId())

        Return e
    End Function

    Function [InsertAll](db As IDbConnection, e As IEnumerable(Of OrmBase), [user] As String) As IEnumerable(Of OrmBase)
        For Each item In e
            Insert(db, item, [user])
        Next

        Return e
    End Function

End Module
