' Holds a turma's id, name and teaching modality, with no behaviour.
Namespace CEdu
Public Class CEdu_Turma
    Public Property Id As Integer
    Public Property Nome As String
    Public Property ModalidadeEnsino As ModalidadeDeEnsino
End Class
End Namespace
