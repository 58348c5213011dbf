' Deletes absence records, integrated or not integrated, by primary key, logging each deletion
' through LogService with the user and IP given at construction; a key of zero is ignored.
Imports InovarDal.DALENSINOBASICO
Imports System.Data.SqlClient
Imports SubSonic
Imports MilaLia.Core

Namespace EnsinoBasico
Class FaltasEliminaService
    Private _user As String
    Private _ip As String

    Sub New(user As String, ip As String)
        _user = user
        _ip = ip
    End Sub

    Sub Delete(pkMatriculaFalta As Integer)
        If pkMatriculaFalta = 0 Then Exit Sub
        Dim objLs As New LogService(_user, _ip)
        ' The log entry is written before the delete, so it is recorded even if the delete then
        ' fails.
        objLs.FaltaApagada(pkMatriculaFalta)
        MatriculaFaltum.Delete(pkMatriculaFalta)
    End Sub

    Sub DeleteNaoIntegrado(pkMatriculaFaltaNaoIntegrado As Integer)
        If pkMatriculaFaltaNaoIntegrado = 0 Then Exit Sub
        Dim objLs As New LogService(_user, _ip)
        objLs.FaltaApagadaNaoIntegrado(pkMatriculaFaltaNaoIntegrado)
        MatriculaFaltaNaoIntegrado.Delete(pkMatriculaFaltaNaoIntegrado)
    End Sub


End Class
End Namespace
