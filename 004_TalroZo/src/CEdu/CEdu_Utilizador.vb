' Extends QUtilizador with a user type, Tipo. The constructor passes id and name to the base and
' then assigns IDUtilizador and Nome again.
Imports InovarDal.QuestionariosCommonObjects

Namespace CEdu
Public Class CEdu_Utilizador
    Inherits QUtilizador

    Public Property Tipo As QTipoUtilizador

    Public Sub New(tipo As QTipoUtilizador, idUtilizador As Integer, nome As String)
        MyBase.New(idUtilizador, nome)
        Me.Tipo = tipo
        Me.IDUtilizador = idUtilizador
        Me.Nome = nome
    End Sub

End Class
End Namespace
