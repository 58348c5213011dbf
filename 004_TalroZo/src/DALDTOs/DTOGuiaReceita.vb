' Defines DTOGuiaReceita, a flat record whose Tipologia property holds a DTOGuiaReceitaModulo. It
' also defines that module type, which builds a text key from three of its own fields.
Imports SubSonic

Namespace DALDTOs
Public Class DTOGuiaReceitaModulo
    Public Property Codigo As String
    Public Property Descricao As String
    Public Property FF As String
    Public Property Modulo As Integer
    Public Property PKGuiaReceitaModulo As Integer
    Public Property Valor As Double

    Public Sub New(ByVal pkGuiaReceitaModulo As Integer, ByVal codigo As String, ByVal descricao As String, ByVal valor As Double, ByVal modulo As Integer, ByVal ff As String)
        ' Each parameter differs from its property only in case, which VB ignores, so Me. is what
        ' reaches the property.
        Me.PKGuiaReceitaModulo = pkGuiaReceitaModulo
        Me.Codigo = codigo
        Me.Descricao = descricao
        Me.Valor = valor
        Me.Modulo = modulo
        Me.FF = ff
    End Sub

    ''' <summary>
    ''' Joins Codigo, Modulo and FF with '#'; for example, Codigo "A1", Modulo 3 and FF "X" give
    ''' "A1#3#X". Valor, Descricao and the PK play no part, so modules that differ only in those
    ''' share a key. A Nothing text field becomes an empty segment.
    ''' </summary>
    Public Function BuildChaveUnica() As String
        Return String.Format("{0}#{1}#{2}", Codigo, Modulo, FF)
    End Function

End Class

Public Class DTOGuiaReceita
    Public Property _DataGuia As DateTime
    Public Property _FF As String
    Public Property _GuiaExportadaNoMes As Integer
    Public Property _GuiaMaterial As Boolean
    Public Property _NReqFundos As Integer
    Public Property _NumeroGuia As String
    Public Property _PKGuia As Integer
    Public Property _Valor As Double
    ''' <summary>
    ''' Nothing when no deletion time is set.
    ''' </summary>
    Public Property DeletedOn As Nullable(Of DateTime)

    ''' <summary>
    ''' Leaves every property at its default: Tipologia and DeletedOn are Nothing, and the numeric
    ''' fields are 0.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(ByVal PKGuia As Integer, ByVal DataGuia As DateTime, ByVal NumeroGuia As String, ByVal FF As String, ByVal GuiaMaterial As Boolean, ByVal Valor As Double, ByVal NReqFundos As Integer, ByVal GuiaExportadaNoMes As Integer, ByVal deletedOn As Nullable(Of DateTime), ByVal tipologia As DTOGuiaReceitaModulo)
        MyBase.New()
        ' The underscore-prefixed properties have names distinct from the parameters, so they need
        ' no Me. prefix. DeletedOn and Tipologia below do need it, because their parameters differ
        ' only in case.
        _PKGuia = PKGuia
        _DataGuia = DataGuia
        _NumeroGuia = NumeroGuia
        _FF = FF
        _GuiaMaterial = GuiaMaterial
        _Valor = Valor
        _NReqFundos = NReqFundos
        _GuiaExportadaNoMes = GuiaExportadaNoMes
        Me.DeletedOn = deletedOn
        Me.Tipologia = tipologia
    End Sub


    Public Property Tipologia As DTOGuiaReceitaModulo

End Class
End Namespace
