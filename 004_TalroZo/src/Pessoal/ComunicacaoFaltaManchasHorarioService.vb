' Stores, reads and removes the ComunicacaoFaltaManchasHorario rows that belong to one
' IdComunicacaoFalta through OrmLite, with each call opening and disposing its own connection.
Imports System.Collections.Generic
Imports InovarDal.PessoalOrmModel
Imports ServiceStack.OrmLite
Imports PessoalDataConnection = InovarDal.PessoalDataConnection

Namespace Pessoal
Public Class ComunicacaoFaltaManchasHorarioService

    Public Function GetManchas(ByVal idComunicacaoFalta As Integer) As List(Of ComunicacaoFaltaManchasHorario)

        Using ctx = PessoalDataConnection.DBFactory.OpenDbConnection()
            Return ctx.[Select](Of ComunicacaoFaltaManchasHorario)(Function(x) x.IdComunicacaoFalta = idComunicacaoFalta)
        End Using

    End Function

    ''' <summary>
    ''' Replaces the whole set: every existing row for the id is deleted, then each given item is
    ''' inserted.
    ''' </summary>
    Public Sub SaveManchas(ByVal idComunicacaoFalta As Integer, ByVal manchas As List(Of ComunicacaoFaltaManchasHorario), ByVal logUser As String)

        Using ctx = PessoalDataConnection.DBFactory.OpenDbConnection()

            'Apaga primeiro
            ctx.Delete(Of ComunicacaoFaltaManchasHorario)(Function(x) x.IdComunicacaoFalta = idComunicacaoFalta)

            ' A Nothing or empty list returns after the delete, so it clears the set.
            If manchas Is Nothing OrElse Not manchas.Any() Then Return

            For Each mancha In manchas
                ' Overwrites each caller object's id, binding it to this communication whatever it
                ' held.
                mancha.IdComunicacaoFalta = idComunicacaoFalta
                mancha.CreatedBy = logUser
                mancha.CreatedOn = Now
                ctx.Insert(mancha)
            Next

        End Using

    End Sub

    Public Sub DeleteByComunicacaoFalta(ByVal idComunicacaoFalta As Integer, ByVal logUser As String)

        Using ctx = PessoalDataConnection.DBFactory.OpenDbConnection
            ' Same result as SaveManchas with an empty list.
            ctx.Delete(Of ComunicacaoFaltaManchasHorario)(Function(x) x.IdComunicacaoFalta = idComunicacaoFalta)
        End Using

    End Sub

End Class
End Namespace
