' Holds plain data: JS_Sepa carries export header text, a year, a month, a base64 text and a list
' of PReq, and each PReq holds a year, month, type and number. Both constructors copy their
' arguments straight into properties without checks.
Namespace EXP_SEPA_IGEFE

Public Class PReq
    Public Property ano_req As Integer
    Public Property mes_req As Integer
    Public Property tp_req As String
    Public Property n_req As String

    Public Sub New(anoreq As Integer, mesreq As Integer, tpreq As String, nreq As String)
        ano_req = anoreq
        mes_req = mesreq
        tp_req = tpreq
        n_req = nreq
    End Sub
End Class

Public Class JS_Sepa
    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    Public Property ano As Integer
    Public Property mes As Integer
    Public Property sepa_base64 As String
    Public Property p_req As List(Of PReq)

    ''' <summary>
    ''' Me. is needed where a parameter has the same name as a property; without it, uo, ano and mes
    ''' would just assign to themselves.
    ''' </summary>
    Public Sub New(dtext As String, swver As String, uo As String, ano As Integer, mes As Integer, sepabase64 As String, listaPreq As List(Of PReq))
        dt_ext = dtext
        sw_ver = swver
        Me.uo = uo
        Me.ano = ano
        Me.mes = mes
        Me.sepa_base64 = sepabase64
        Me.p_req = listaPreq
    End Sub
End Class

End Namespace
