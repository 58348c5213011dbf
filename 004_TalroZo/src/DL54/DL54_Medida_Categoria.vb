' Fixes three measure categories as shared instances with ids 1, 2 and 3 and a plural description,
' and maps an id back to one of them.
Namespace DL54
    Public Class DL54_Medida_Categoria
        Inherits DL54_Categoria

        Public Shared ReadOnly Universais As New DL54_Medida_Categoria(1, "Universal", "Universais")
        Public Shared ReadOnly Seletivas As New DL54_Medida_Categoria(2, "Seletiva", "Seletivas")
        Public Shared ReadOnly Adicionais As New DL54_Medida_Categoria(3, "Adicional", "Adicionais")

        Public Property DescricaoPlural As String = ""


        Private Sub New(id As Integer, descr As String, descrPlural As String)
            ' Passes 0 as the school year, so all three shared categories carry year 0 and are
            ' always official and active.
            MyBase.New(0)
            Me.Id = id
            Me.Descricao = descr
            Me.Oficial = True
            Me.Ativa = True
            Me.DescricaoPlural = descrPlural
        End Sub

        ''' <summary>
        ''' Any id other than 1 or 2, including 0 or a negative value, returns Adicionais; for
        ''' example FromID(7) gives the category with id 3.
        ''' </summary>
        Public Overloads Shared Function FromID(id As Integer) As DL54_Medida_Categoria
            Select Case id
                Case 1
                    Return DL54_Medida_Categoria.Universais
                Case 2
                    Return DL54_Medida_Categoria.Seletivas
                Case Else
                    Return DL54_Medida_Categoria.Adicionais
            End Select
        End Function
    End Class

End Namespace
