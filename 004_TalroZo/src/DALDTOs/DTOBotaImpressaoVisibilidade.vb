' Carries a Visivel flag together with a Cod_Menu code and a FullName, all three supplied at once
' by the constructor.
Namespace DALDTOs

Public Class DTOBotaImpressaoVisibilidade

    Public Property Visivel() As Boolean

    Public Property Cod_Menu() As Integer

    Public Property FullName() As String


    Public Sub New(visivel As Boolean, codMenu As Integer, fullname As String)
        Me.Visivel = visivel
        Me.Cod_Menu = codMenu
        Me.FullName = fullname
    End Sub

End Class

End Namespace
