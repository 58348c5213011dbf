' Groups the data of a secondary-school diploma: the graduate, the signing management official,
' the course with its marks for each component, the issue details, and the register book, page and
' school. Callers build Diplomado, OrgaoDeGestao and Curso (with its LinhaComponente lists) first
' and pass them to the DTODiplomaSecundario constructor, which only stores the references. None of
' these classes computes or checks anything.
Imports System.Web

Namespace DALDTOs.Diplomas
Public Class DTODiplomaSecundario

    Public Property Diplomado As Diplomado
    Public Property OrgaoDeGestao As OrgaoDeGestao
    Public Property Curso As Curso
    Public Property Emissao As Emissao
    Public Property Livro As String
    Public Property Folha As String
    Public Property Escola As String
    Public Property FreguesiaEscola As String
    Public Property ConcelhoEscola As String


    Public Property AnoLivro As String

    ''' <summary>
    ''' FreguesiaEscola and ConcelhoEscola are not parameters, so they stay Nothing until they are
    ''' set through their properties after construction.
    ''' </summary>
    Public Sub New(ByVal diplomado As TalroZo.DALDTOs.Diplomas.Diplomado, ByVal orgaoDeGestao As OrgaoDeGestao, ByVal curso As Curso, ByVal emissao As Emissao, livro As String, folha As String, escola As String, anoLivro As String)
        Me.Diplomado = diplomado
        Me.OrgaoDeGestao = orgaoDeGestao
        Me.Emissao = emissao
        Me.Curso = curso
        Me.Livro = livro
        Me.Folha = folha
        Me.Escola = escola
        Me.AnoLivro = anoLivro



    End Sub
End Class

Public Class Diplomado
    Public Property Nome As String
    Public Property NumeroBI As String
    ''' <summary>
    ''' Unlike DataNascimento, the identity card's issue date is kept as text, so its format is
    ''' whatever the caller supplies.
    ''' </summary>
    Public Property DataEmissaoBI As String
    Public Property LocalEmissaoBI As String
    Public Property Pai As String
    Public Property Mae As String
    Public Property ConcelhoNaturalidade As String
    Public Property FreguesiaNaturalidade As String
    Public Property DataNascimento As Date

    Public Sub New(ByVal nome As String, ByVal numeroBI As String, ByVal dataEmissaoBI As String, ByVal localEmissaoBI As String, ByVal pai As String, ByVal mae As String, ByVal concelhoNaturalidade As String, ByVal freguesiaNaturalidade As String, ByVal dataNascimento As Date)
        Me.Nome = nome
        Me.NumeroBI = numeroBI
        Me.DataEmissaoBI = dataEmissaoBI
        Me.LocalEmissaoBI = localEmissaoBI
        Me.Pai = pai
        Me.Mae = mae
        Me.ConcelhoNaturalidade = concelhoNaturalidade
        Me.FreguesiaNaturalidade = freguesiaNaturalidade
        Me.DataNascimento = dataNascimento
    End Sub
End Class

Public Class OrgaoDeGestao
    Public Property Nome As String
    Public Property Cargo As String
  

    Public Sub New(ByVal nome As String, ByVal cargo As String)
        Me.Nome = nome
        Me.Cargo = cargo
       
    End Sub
End Class

Public Class Curso

    Public Property Nome As String
    Public Property Decreto As String
    Public Property Area As String
    Public Property AnoConclusao As String
    ''' <summary>
    ''' Media and AnoConclusao are strings, so any rounding or formatting has to be done before they
    ''' are passed in.
    ''' </summary>
    Public Property Media As String
    Public Property ComponenteGeral As List(Of LinhaComponente)
    Public Property ComponenteEspecifica As List(Of LinhaComponente)
    Public Property ComponenteTecnica As List(Of LinhaComponente)

    ''' <summary>
    ''' The three lists are stored as the same objects the caller passed, so adding to or changing
    ''' them afterwards also changes this Curso, and a Nothing list stays Nothing.
    ''' </summary>
    Public Sub New(ByVal nome As String, ByVal decreto As String, ByVal area As String, ByVal anoConclusao As String, ByVal media As String, ByVal componenteGeral As List(Of LinhaComponente), ByVal componenteEspecifica As List(Of LinhaComponente), ByVal componenteTecnica As List(Of LinhaComponente))
        Me.Nome = nome
        Me.Decreto = decreto
        Me.Area = area
        Me.AnoConclusao = anoConclusao
        Me.Media = media
        Me.ComponenteGeral = componenteGeral
        Me.ComponenteEspecifica = componenteEspecifica
        Me.ComponenteTecnica = componenteTecnica

    End Sub

    ''' <summary>
    ''' Because this class is nested inside Curso, code outside refers to it as
    ''' Curso.LinhaComponente. Each instance is one row of a component: the name of a curricular
    ''' unit and its mark as text.
    ''' </summary>
    Public Class LinhaComponente
        Public Property UnidadeCuricular As String
        Public Property Nota As String

        Public Sub New(ByVal unidadeCuricular As String, ByVal nota As String)
            Me.UnidadeCuricular = unidadeCuricular
            Me.Nota = nota
        End Sub
    End Class
End Class
End Namespace
