' Models a curriculum export as a tree of plain data holders. JS_PlanoCurricular carries header
' strings and a list of PEsc, and each PEsc groups three separate lists: PCcl entries with their
' PCr lists, PDscpl entries, and CrsDscpl entries whose PAe lists hold DscplsPCr items. Code
' strings such as cod_crs and cod_dscpl recur across several classes, but nothing here links or
' checks them, so keeping them consistent is up to whoever fills or reads the tree. Constructors
' only copy arguments into auto-properties.
Namespace EXP_PlanoCurr_IGEFE
Public Class PCr
    Public Sub New(ByVal codcrs As String, ByVal descrs As String)
        Me.cod_crs = codcrs
        Me.des_crs = descrs
    End Sub
    Public Property cod_crs As String
    Public Property des_crs As String
End Class
Public Class PCcl
    ''' <summary>
    ''' Mod is a Visual Basic keyword, so [mod] needs brackets both as the parameter and at each
    ''' member access.
    ''' </summary>
    Public Sub New(ByVal ccl As String, ByVal [mod] As String, pcrs As List(Of PCr))
        Me.ccl = ccl
        Me.[mod] = [mod]
        Me.p_crs = pcrs
    End Sub
    Public Property ccl As String
    Public Property [mod] As String
    ''' <summary>
    ''' Declared without an access modifier, this property still defaults to Public inside a class.
    ''' </summary>
    Property p_crs As List(Of PCr)
End Class
Public Class PDscpl
    Public Sub New(ByVal coddscpl As String, ByVal desdscpl As String)
        Me.cod_dscpl = coddscpl
        Me.des_dscpl = desdscpl
    End Sub
    Public Property cod_dscpl As String
    Public Property des_dscpl As String
End Class
Public Class DscplsPCr
    Public Sub New(ByVal coddscpl As String, ByVal tpdscpl As Integer)
        Me.cod_dscpl = coddscpl
        Me.tp_dscpl = tpdscpl
    End Sub
    Public Property cod_dscpl As String
    ''' <summary>
    ''' tp_dscpl is an Integer while the codes are strings, and no range is enforced.
    ''' </summary>
    Public Property tp_dscpl As Integer
End Class
Public Class PAe
    Public Sub New(ByVal ae As String, ByVal dscplspcrs As List(Of DscplsPCr))
        Me.ae = ae
        Me.dscpls_p_crs = dscplspcrs
    End Sub
    ''' <summary>
    ''' Unlike PAln.ae in the student export, ae is a String here.
    ''' </summary>
    Public Property ae As String
    Public Property dscpls_p_crs As List(Of DscplsPCr)
End Class
Public Class CrsDscpl
    Public Sub New(ByVal ccl As String, ByVal [mod] As String, ByVal codcrs As String, ByVal pae As List(Of PAe))
        Me.ccl = ccl
        Me.[mod] = [mod]
        Me.cod_crs = codcrs
        Me.p_ae = pae
    End Sub
    Public Property ccl As String
    Public Property [mod] As String
    Public Property cod_crs As String
    Public Property p_ae As List(Of PAe)
End Class
''' <summary>
''' This PEsc is a different class from the PEsc types in the other export namespaces, and the
''' namespace decides which one a file binds to.
''' </summary>
Public Class PEsc
    Public Sub New(ByVal esc As String, ByVal pccl As List(Of PCcl), ByVal pdscpls As List(Of PDscpl), ByVal crsdscpls As List(Of CrsDscpl))
        Me.esc = esc
        Me.p_ccl = pccl
        Me.p_dscpls = pdscpls
        Me.crs_dscpls = crsdscpls
    End Sub
    Public Property esc As String
    Property p_ccl As List(Of PCcl)
    Property p_dscpls As List(Of PDscpl)
    Property crs_dscpls As List(Of CrsDscpl)
End Class
Public Class JS_PlanoCurricular
    Public Sub New(ByVal dtext As String, ByVal swver As String, ByVal uo As String, ByVal anolet As String, ByVal pesc As List(Of PEsc))
        Me.dt_ext = dtext
        Me.sw_ver = swver
        Me.uo = uo
        Me.ano_let = anolet
        Me.p_esc = pesc
    End Sub
    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    Public Property ano_let As String
    Public Property p_esc As List(Of PEsc)
End Class
End Namespace
