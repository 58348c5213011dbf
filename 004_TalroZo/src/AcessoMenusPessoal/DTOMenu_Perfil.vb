' Holds one submenu entry as seen by one profile: the submenu and parent menu ids and
' descriptions, the profile key, two access flags and a code. The constructor sets every property,
' and VisibilidadeSubControlo derives from the two flags whether the entry should show.
Imports System.Web
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports InovarDal

Namespace AcessoMenusPessoal

Public Class DTOMenu_Perfil

#Region "PROPERTIES"

    Public Property IdSubMenu As Integer
    Public Property DescSubMenu As String
    Public Property FkMenuPai As Integer
    Public Property DescMenuPai As String
    Public Property FkPerfil As Integer
    Public Property AcessoTotal As Boolean
    Public Property SoLeitura As Boolean
    Public Property CodigoMenuSub As String

#End Region

#Region "PUBLIC CONTROLS"

    ''' <summary>
    ''' Returns True when either flag is set, so a read-only entry (AcessoTotal False, SoLeitura
    ''' True) still shows. Only both flags False hides it.
    ''' </summary>
    Public Function VisibilidadeSubControlo() As Boolean
        Return Me.AcessoTotal OrElse Me.SoLeitura
    End Function

#End Region

#Region "CONSTRUCTORS"

    Public Sub New(idsubmenu As Integer, descsubmenu As String, fkmenupai As Integer, descmenupai As String, fkperfil As Integer, acessototal As Boolean, soleitura As Boolean, codigosubmenu As String)
        Me.IdSubMenu = idsubmenu
        Me.DescSubMenu = descsubmenu
        Me.FkMenuPai = fkmenupai
        Me.DescMenuPai = descmenupai
        Me.FkPerfil = fkperfil
        Me.AcessoTotal = acessototal
        Me.SoLeitura = soleitura
        Me.CodigoMenuSub = codigosubmenu
    End Sub

#End Region

End Class

End Namespace
