Imports System.Data
Imports System.Runtime.CompilerServices
Imports ServiceStack.OrmLite

''' <summary>
''' Saving and soft-deleting OrmBase models on an open connection, stamping the user that does it.
''' </summary>
Public Module OrmObjectsExtensions

    ''' <summary>Inserts a model not stored yet (Id 0), and reads its generated Id back; else updates it.</summary>
    <Extension>
    Public Function Save(Of T As OrmBase)(db As IDbConnection, model As T, user As String) As T
        model.User = user
        If model.Id = 0 Then
            db.Insert(model)
        Else
            db.Update(model)
        End If
        Return model
    End Function

    ''' <summary>Saves each model as Save does; returns how many.</summary>
    <Extension>
    Public Function SaveAll(Of T As OrmBase)(db As IDbConnection, models As IEnumerable(Of T), user As String) As Integer
        Dim n = 0
        For Each model In models
            db.Save(model, user)
            n += 1
        Next
        Return n
    End Function

    ''' <summary>Marks the row deleted by user now; the row stays in the table.</summary>
    <Extension>
    Public Sub SoftDelete(Of T As OrmBaseWithStatus)(db As IDbConnection, model As T, user As String)
        model.DeletedBy = user
        model.DeletedOn = Now
        db.Update(model)
    End Sub

End Module
