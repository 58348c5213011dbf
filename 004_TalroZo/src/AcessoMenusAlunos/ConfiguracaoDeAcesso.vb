Namespace AcessoMenusAlunos

    ''' <summary>
    ''' The access of one profile to one sub-menu of a menu, as the migrations (V14..V17) rewrite it.
    ''' </summary>
    Public Class ConfiguracaoDeAcesso
        Public Property DescSubMenu As String
        Public Property DescMenuPai As String
        Public Property NomePerfil As String
        Public Property PCriar As Boolean
        Public Property PEditar As Boolean
        Public Property PApagar As Boolean
        Public Property SoLeitura As Boolean

        Public Sub New(descSubMenu As String, descMenuPai As String, nomePerfil As String, pCriar As Boolean, pEditar As Boolean, pApagar As Boolean, soLeitura As Boolean)
            Me.DescSubMenu = descSubMenu
            Me.DescMenuPai = descMenuPai
            Me.NomePerfil = nomePerfil
            Me.PCriar = pCriar
            Me.PEditar = pEditar
            Me.PApagar = pApagar
            Me.SoLeitura = soLeitura
        End Sub
    End Class

End Namespace
