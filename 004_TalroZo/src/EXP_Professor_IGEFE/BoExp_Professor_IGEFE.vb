' Models a teacher export as a nested tree of plain data: PEsc lists PPrf entries, each PPrf lists
' PTl entries, and each PTl lists its PTrmSl entries. Constructors only assign arguments to
' auto-properties and do no validation, so Nothing lists and empty strings are stored as given.
Imports SubSonic
Imports InovarDb
Imports InovarDal

Namespace EXP_Professor_IGEFE
Public Class PTrmSl
    ''' <summary>
    ''' trm_ae is an Integer, like PAln.ae in the student export and unlike the String PAe.ae of the
    ''' curriculum export.
    ''' </summary>
    Public Sub New(ByVal ctrmsl As String, ByVal trmccl As String, ByVal trmmdl As String, ByVal trmcodcrs As String, ByVal trmae As Integer)
        Me.c_trm_sl = ctrmsl
        Me.trm_ccl = trmccl
        Me.trm_mdl = trmmdl
        Me.trm_cod_crs = trmcodcrs
        Me.trm_ae = trmae
    End Sub
    Public Property c_trm_sl As String
    Public Property trm_ccl As String
    Public Property trm_mdl As String
    Public Property trm_cod_crs As String
    Public Property trm_ae As Integer
End Class
Public Class PTl
    ''' <summary>
    ''' Let is a reserved word, hence the brackets on [let]. dt_inicio and dt_fim are kept as
    ''' unparsed strings, so nothing ensures the start comes before the end.
    ''' </summary>
    Public Sub New(ByVal ntl As Integer, ByVal [let] As String, ByVal coddscpl As String, ByVal dtinicio As String, ByVal dtfim As String, ByVal ptrmsl As List(Of PTrmSl))
        Me.n_tl = ntl
        Me.[let] = [let]
        Me.cod_dscpl = coddscpl
        Me.dt_inicio = dtinicio
        Me.dt_fim = dtfim
        Me.p_trm_sl = ptrmsl
    End Sub
    Public Property n_tl As Integer
    Public Property [let] As String
    Public Property cod_dscpl As String
    Public Property dt_inicio As String
    Public Property dt_fim As String
    Public Property p_trm_sl As List(Of PTrmSl)
End Class
Public Class PPrf
    Public Sub New(ByVal nif As String, ByVal ptls As List(Of PTl))
        Me.nif = nif
        Me.p_tls = ptls
    End Sub
    Public Property nif As String
    Public Property p_tls As List(Of PTl)
End Class
Public Class PEsc
    Public Sub New(ByVal esc As String, ByVal pprfs As List(Of PPrf))
        Me.esc = esc
        Me.p_prfs = pprfs
    End Sub
    Public Property esc As String
    Public Property p_prfs As List(Of PPrf)
End Class

End Namespace
