' Plain data holders for highlight sections. Destaque carries one item's section name, title,
' message and active flag. SeccaoDeDestaquesDaAplicacao groups two named sections, each with its
' own Destaque list, for one school year and program. Styler holds four button strings.
Imports MilaLia.Gizmox
Imports Gizmox.WebGUI.Forms
Imports Gizmox.WebGUI.Common.Resources
Imports MilaLia.Core.Extensions
Imports MilaLia.Core
Imports System.Data.SqlClient
Imports System.Web
Imports System.Drawing.Imaging

Namespace Destaques

    Public Class Destaque

        Public Property NomeSeccao As String

        Public Property Titulo As String

        Public Property Mensagem As String

        Public Property Ativo As Boolean

        Public Sub New(NomeSeccao As String, Titulo As String, Mensagem As String, Ativo As Boolean)

            Me.NomeSeccao = NomeSeccao

            Me.Titulo = Titulo

            Me.Mensagem = Mensagem

            Me.Ativo = Ativo

        End Sub

    End Class


    Public Class Styler

        Public Property BtNovoLogotipo As String

        Public Property BtApagarLogotipo As String

        Public Property BtGravar As String

        Public Property BtPrevisualizar As String


    End Class

    Public Class SeccaoDeDestaquesDaAplicacao

        Public Property IdImagem As Integer


        Public Property AnoLetivo As Integer

        Public Property Programa As String


        Public Property seccao1 As String

        Public Property seccao2 As String

        ''' <summary>
        ''' Both lists start as empty instances, so callers can Add to them without a null check
        ''' unless a list is later set to Nothing.
        ''' </summary>
        Public Property LDestaques1 As New List(Of Destaque)

        Public Property LDestaques2 As New List(Of Destaque)


        ''' <summary>
        ''' Only year and program are set here; the image id and section names keep their defaults
        ''' (0 and Nothing), and the lists stay empty.
        ''' </summary>
        Public Sub New(AnoLetivo As Integer, Programa As String)


            Me.AnoLetivo = AnoLetivo

            Me.Programa = Programa

        End Sub




    End Class

End Namespace
