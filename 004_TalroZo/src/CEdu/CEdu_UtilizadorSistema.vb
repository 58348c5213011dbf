' Adds an active flag, true by default, and a school year to a typed user. The second constructor
' copies type, id and name from an existing CEdu_Utilizador and sets only the year.
Namespace CEdu
Public Class CEdu_UtilizadorSistema
    Inherits CEdu_Utilizador

    Public Property Ativo As Boolean = True
    Public Property AnoLectivo As Integer

    Public Sub New(tipo As GalmelioDal.QuestionariosCommonObjects.QTipoUtilizador, idUtilizador As Integer, nome As String, anoLectivo As Integer)
        MyBase.New(tipo, idUtilizador, nome)
        Me.AnoLectivo = anoLectivo
    End Sub

    Public Sub New(util As CEdu_Utilizador, anoLectivo As Integer)
        MyBase.New(util.Tipo, util.IDUtilizador, util.Nome)
        Me.AnoLectivo = anoLectivo
    End Sub

End Class
End Namespace
