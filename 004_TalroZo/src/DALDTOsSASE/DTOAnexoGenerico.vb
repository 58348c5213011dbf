' Holds one attachment in memory: its own key, the key of the record it belongs to, a file name, a
' description and the file content as raw bytes. The constructor assigns every value through the
' public properties, so no argument is checked or changed on the way in.
Namespace DALDTOsSASE
Public Class DTOAnexoGenerico

#Region "Variable Declarations"
    Private __PKAnexo As Integer
    Private __FKRegistoOrigem As Integer
    Private __NomeFicheiro As String
    Private __Descricao As String
    ''' <summary>
    ''' Keeps the array reference it is given, so later writes to that array by the caller show
    ''' through _Documento as well.
    ''' </summary>
    Private __Documento As Byte()
#End Region

#Region "Public Properties"
    Public Property _PKAnexo() As Integer
        Get
            Return __PKAnexo
        End Get
        Set(ByVal value As Integer)
            __PKAnexo = value
        End Set
    End Property

    Public Property _FKRegistoOrigem() As Integer
        Get
            Return __FKRegistoOrigem
        End Get
        Set(ByVal value As Integer)
            __FKRegistoOrigem = value
        End Set
    End Property

    Public Property _NomeFicheiro() As String
        Get
            Return __NomeFicheiro
        End Get
        Set(ByVal value As String)
            __NomeFicheiro = value
        End Set
    End Property

    Public Property _Descricao() As String
        Get
            Return __Descricao
        End Get
        Set(ByVal value As String)
            __Descricao = value
        End Set
    End Property

    Public Property _Documento() As Byte()
        Get
            Return __Documento
        End Get
        Set(ByVal value As Byte())
            __Documento = value
        End Set
    End Property
#End Region


#Region "Constructors"
    ''' <summary>
    ''' Arguments map one to one onto the properties of the same name, in declaration order.
    ''' </summary>
    Public Sub New(ByVal PKAnexo As Integer, ByVal FKRegistoOrigem As Integer, ByVal NomeFicheiro As String, ByVal Descricao As String, ByVal Documento As Byte())
        _PKAnexo = PKAnexo
        _FKRegistoOrigem = FKRegistoOrigem
        _NomeFicheiro = NomeFicheiro
        _Descricao = Descricao
        _Documento = Documento
    End Sub
#End Region

End Class
End Namespace
