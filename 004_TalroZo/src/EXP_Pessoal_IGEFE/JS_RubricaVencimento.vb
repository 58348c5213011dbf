' Holds a set of header values and a list of PReq entries, filled either property by property
' after the empty constructor or all at once by the full constructor.
Namespace EXP_Pessoal_IGEFE
Public Class JS_RubricaVencimento
    Public Property dt_ext As String
    Public Property sw_ver As String
    Public Property uo As String
    Public Property ano As Int32
    Public Property periodo As Int32
    Public Property p_req As List(Of PReq)

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Keeps the caller's list object rather than a copy, so later changes to preq also appear in
    ''' p_req.
    ''' </summary>
    Public Sub New(dtext As String, swver As String, uo As String, ano As Int32, periodo As Int32, preq As List(Of PReq))
        Me.dt_ext = dtext
        Me.sw_ver = swver
        Me.uo = uo
        Me.ano = ano
        Me.periodo = periodo
        Me.p_req = preq
    End Sub
End Class
End Namespace
