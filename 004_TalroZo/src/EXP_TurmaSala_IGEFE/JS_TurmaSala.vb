' Defines nested containers for a class/room export. The root holds extraction metadata and a list
' of schools. Each school holds a list of classes or rooms, and each class holds the codes of its
' subjects. Property names are kept short and lowercase, so any serialiser that maps names
' directly emits them unchanged.
Namespace EXP_TurmaSala_IGEFE
''' <summary>
''' One subject entry, identified only by its code.
''' </summary>
Public Class PDscpl
    Public Property cod_dscpl As String
    Public Sub New(ByVal coddscpl As String)
        cod_dscpl = coddscpl
    End Sub

End Class

Public Class PTrmSl
    Public Property c_trm_sl As String
    Public Property des As String
    Public Property ccl As String
    ''' <summary>
    ''' Brackets escape the reserved word Mod, so the property is named "mod".
    ''' </summary>
    Public Property [mod] As String
    Public Property cod_crs As String
    ''' <summary>
    ''' Unlike the text fields, the school year and drc_tl are integers.
    ''' </summary>
    Public Property ano_esc As Integer
    Public Property rgm As String
    Public Property drc_tl As Integer
    Public Property p_dscpls As List(Of PDscpl)

    Public Sub New(ByVal ctrmsl As String, ByVal des As String, ByVal ccl As String, ByVal [mod] As String, ByVal codcrs As String, ByVal anoesc As Integer, ByVal rgm As String, ByVal drctl As Integer, ByVal pdscpls As List(Of PDscpl))
        c_trm_sl = ctrmsl
        Me.des = des
        Me.ccl = ccl
        Me.mod = [mod]
        cod_crs = codcrs
        ano_esc = anoesc
        Me.rgm = rgm
        drc_tl = drctl
        p_dscpls = pdscpls
    End Sub
End Class

''' <summary>
''' Groups a school identifier with its classes or rooms. The teacher export reuses it as well.
''' </summary>
Public Class PEsc
    Public Property esc As String
    Public Property p_trm_sl As List(Of PTrmSl)

    Public Sub New(ByVal esc As String, ByVal ptrmsl As List(Of PTrmSl))
        Me.esc = esc
        p_trm_sl = ptrmsl
    End Sub
End Class

''' <summary>
''' Has the same shape as the teacher export root, with the school list typed by PEsc.
''' </summary>
Public Class JS_TurmaSala
    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    Public Property ano_let As String
    Public Property p_esc As List(Of PEsc)

    Public Sub New(ByVal dtext As String, ByVal swver As String, ByVal uo As String, ByVal anolet As String, ByVal pesc As List(Of PEsc))
        dt_ext = dtext
        sw_ver = swver
        Me.uo = uo
        ano_let = anolet
        p_esc = pesc
    End Sub
End Class
End Namespace
