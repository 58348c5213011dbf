' Loads, edits and exposes a per-program, per-school-year set of two highlight sections, each with
' a name and a list of highlights, plus an optional logo image kept in a file database. The
' constructor builds a key from the program and the year and deserializes the saved sections under
' that key, or starts empty ones. The same key addresses the image. The mutators change the
' in-memory object that GetDestaques returns. MostraMensagemLogin builds a short-lived instance
' only to collect the active highlights and the colours for a login footer.
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports MilaLia.Core.Extensions

Public Class MenuDestaquesVM
    Private objGlobal As Destaques.SeccaoDeDestaquesDaAplicacao
    Private key As String
    Private CorGeral As Color
    Private CorBarra As Color
    Private s As FicheirosDB
    Private cnnImagens As String
    Private username As String
    ''' <summary>
    ''' cnnImagem is the connection for the image store; cnnIdent is the connection for the
    ''' serialized section model.
    ''' </summary>
    Public Sub New(anoLetivo As Integer, programa As String, corFundo As Color, corFooter As Color, cnnImagem As String, cnnIdent As String, user As String)
        key = GeraChave(anoLetivo, programa)
        s = New FicheirosDB(cnnImagem)
        username = user
        CorGeral = corFundo
        CorBarra = corFooter
        Dim r = New NewModelPersistence_(cnnIdent).DeSerializeModel(Of Destaques.SeccaoDeDestaquesDaAplicacao)(key)
        ' When nothing is stored under the key, a fresh section object for the year and program is
        ' used, so GetDestaques never returns Nothing.
        objGlobal = If(r Is Nothing,
            New Destaques.SeccaoDeDestaquesDaAplicacao(anoLetivo, programa), r)
    End Sub

    Public Function VerificaSeTemImagemEscola() As Boolean
        Return s.VerificaSeTemImagem(key)
    End Function

    Public Sub ApagarImagem()
        s.ApagarImagem(key)
    End Sub
    Public Function GetDestaques() As Destaques.SeccaoDeDestaquesDaAplicacao
        Return objGlobal
    End Function
    Public Function CorGeralPreVisualizar() As Color
        Return CorGeral
    End Function
    Public Function CorBarraPreVisualizar() As Color
        Return CorBarra
    End Function

    ''' <summary>
    ''' Example: programa "ABC" and anoLetivo 5 give "ABC#Destaques#5"; this string keys both the
    ''' serialized sections and the logo image.
    ''' </summary>
    Public Shared Function GeraChave(anoLetivo As Integer, programa As String) As String
        Return programa & "#Destaques#" & anoLetivo
    End Function

    Public Sub SetNomeSeccao1(nome As String)
        objGlobal.seccao1 = nome
    End Sub

    Public Sub SetNomeSeccao2(nome As String)
        objGlobal.seccao2 = nome
    End Sub
    Public Function DaNomeSeccao1() As String
        Return objGlobal.seccao1
    End Function
    Public Function DanomeSeccao2() As String
        Return objGlobal.seccao2
    End Function

    Public Function DaListaDestaquesSeccao1() As List(Of Destaques.Destaque)
        Return objGlobal.LDestaques1
    End Function
    Public Function DaListaDestaquesSeccao2() As List(Of Destaques.Destaque)
        Return objGlobal.LDestaques2
    End Function

    ''' <summary>
    ''' Clears the active flag on every highlight in section 1, leaving none active, so
    ''' DaDestaqueAtivo1 then returns the blank placeholder.
    ''' </summary>
    Public Sub DesativaDestaque1()
        For Each ies In objGlobal.LDestaques1
            ies.Ativo = False
        Next
    End Sub

    Public Sub DesativaDestaque2()
        For Each ies In objGlobal.LDestaques2
            ies.Ativo = False
        Next
    End Sub

    ''' <summary>
    ''' List.Remove uses the type's default equality and removes only the first match; nothing
    ''' happens if no item matches.
    ''' </summary>
    Public Sub ApagaDestaque1(destaque As Destaques.Destaque)
        objGlobal.LDestaques1.Remove(destaque)
    End Sub

    Public Sub ApagaDestaque2(destaque As Destaques.Destaque)
        objGlobal.LDestaques2.Remove(destaque)
    End Sub
    ''' <summary>
    ''' Uses the key passed in, not this instance's key.
    ''' </summary>
    Public Sub SendFileToSaveToDB(strFilePath As String, key As String)
        s.SendFileToSaveToDB(strFilePath, key)
    End Sub
    Public Function DaDestaqueAtivo1() As Destaques.Destaque
        ' Only the first active highlight counts, and a deep copy is returned, so edits to the
        ' result leave the list unchanged. With none active, it returns a blank, inactive
        ' highlight instead of Nothing.
        Dim ativo = objGlobal.LDestaques1.FirstOrDefault(Function(x) x.Ativo)
        Return If(ativo IsNot Nothing, ativo.DeepClone(), New Destaques.Destaque("", "", "", False))
    End Function
    Public Function DaDestaqueAtivo2() As Destaques.Destaque
        Dim ativo = objGlobal.LDestaques2.FirstOrDefault(Function(x) x.Ativo)
        Return If(ativo IsNot Nothing, ativo.DeepClone(), New Destaques.Destaque("", "", "", False))
    End Function

    ''' <summary>
    ''' Any Seccao other than 1 goes to section 2. The new highlight starts inactive, and the same
    ''' instance that was added is returned, so changes to it show in the list.
    ''' </summary>
    Public Function CriarDestaque(NomeSeccao As String, Titulo As String, Mensagem As String, Seccao As Integer) As Destaques.Destaque
        Dim y As New Destaques.Destaque(NomeSeccao, Titulo, Mensagem, False)
        If Seccao = 1 Then
            objGlobal.LDestaques1.Add(y)
        Else
            objGlobal.LDestaques2.Add(y)
        End If
        Return y
    End Function

    Public Function DaKeyDestaques() As String
        Return key
    End Function

    Public Function GetLogoInDb() As Image
        Return ByteToImage(s.Get(key))
    End Function
    Private Function ByteToImage(b As Byte()) As Image
        ' Null or empty bytes mean there is no logo and give Nothing. The stream is not closed
        ' because a Bitmap built from a stream needs that stream for as long as the Bitmap lives.
        If b Is Nothing OrElse b.Length = 0 Then Return Nothing
        Dim stream = New MemoryStream(b)
        Return New Bitmap(stream)
    End Function

    Public Class LoginFooter
        Public Property Key As String
        Public Property destaque1 As Destaques.Destaque
        Public Property destaque2 As Destaques.Destaque
        Public Property corFundo As Color
        Public Property corFooter As Color
    End Class
    ''' <summary>
    ''' The instance is built with an empty user name; the colours in the result are the ones passed
    ''' in, read back from the instance fields.
    ''' </summary>
    Public Shared Function MostraMensagemLogin(anoLetivo As Integer, programa As String, corFundo As Color, corFooter As Color, connImagens As String, cnnIdent As String) As LoginFooter
        Dim lf As New LoginFooter
        Dim mDestaques As New MenuDestaquesVM(anoLetivo, programa, corFundo, corFooter, connImagens, cnnIdent, "")
        lf.destaque1 = mDestaques.DaDestaqueAtivo1()
        lf.destaque2 = mDestaques.DaDestaqueAtivo2()
        lf.corFundo = mDestaques.CorGeral
        lf.corFooter = mDestaques.CorBarra
        lf.Key = mDestaques.DaKeyDestaques
        Return lf
    End Function

End Class
