' Top-level container for a teacher export. It holds extraction date, software version, unit,
' school year and a list of per-school entries.
Namespace EXP_Professor_IGEFE
Public Class JS_Professor

    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    Public Property ano_let As String
    ''' <summary>
    ''' Reuses the per-school type declared with the class/room export.
    ''' </summary>
    Public Property p_esc As List(Of PEsc)

    Public Sub New(ByVal dtext As String, ByVal swver As String, ByVal uo As String, ByVal anolet As String, ByVal pesc As List(Of PEsc))
        Me.dt_ext = dtext
        Me.sw_ver = swver
        Me.uo = uo
        Me.ano_let = anolet
        Me.p_esc = pesc
    End Sub



End Class

End Namespace
