' Holds an export as an in-memory tree of plain data with no logic of its own. A JS_Aluno root
' carries header strings and a list of PEsc, each PEsc carries one esc string and its list of PAln
' records, and each PAln carries its own lists of PDi and TrmPAlu. Every constructor only assigns
' its arguments to same-named auto-properties, so callers build the tree bottom-up and pass
' finished lists into each parent.
Imports SubSonic
Imports InovarDb
Imports InovarDal

Namespace EXP_Aluno_IGEFE
Public Class PAln
    ''' <summary>
    ''' All fields are taken positionally and none is checked, so Nothing or empty values are stored
    ''' as given, and dtnasc stays an unparsed string. ae (Integer) sits between codcrs and trmpalu,
    ''' so swapping two adjacent String arguments still compiles.
    ''' </summary>
    Public Sub New(ByVal nome As String, ByVal dtnasc As String, ByVal gen As String, ByVal nac As String, ByVal cp4 As String, ByVal cp3 As String, ByVal ite As String, _
                   ByVal nee As String, ByVal ase As String, ByVal nproc As String, ByVal nmtrc As String, ByVal pdis As List(Of PDi), ByVal ccl As String, ByVal mdl As String, ByVal codcrs As String, _
                   ByVal ae As Integer, ByVal trmpalu As List(Of TrmPAlu))
        Me.nome = nome
        Me.dt_nasc = dtnasc
        Me.gen = gen
        Me.nac = nac
        Me.cp4 = cp4
        Me.cp3 = cp3
        Me.ite = ite
        Me.nee = nee
        Me.ase = ase
        Me.n_proc = nproc
        Me.n_mtrc = nmtrc
        ' Keeps the caller's list reference rather than a copy, so later changes to that list show
        ' up here.
        Me.p_dis = pdis
        Me.ccl = ccl
        Me.mdl = mdl
        Me.cod_crs = codcrs
        Me.ae = ae
        Me.trm_p_alu = trmpalu
    End Sub
    Public Property nome As String
    Public Property dt_nasc As String
    Public Property gen As String
    Public Property nac As String
    Public Property cp4 As String
    Public Property cp3 As String
    Public Property ite As String
    Public Property nee As String
    Public Property ase As String
    Public Property n_proc As String
    Public Property n_mtrc As String
    Public Property p_dis As List(Of PDi)
    Public Property ccl As String
    Public Property mdl As String
    Public Property cod_crs As String
    ''' <summary>
    ''' The only Integer among the scalar fields; all the others are String.
    ''' </summary>
    Public Property ae As Integer
    Public Property trm_p_alu As List(Of TrmPAlu)
End Class
Public Class PEsc
    Public Sub New(ByVal esc As String, ByVal palns As List(Of PAln))
        Me.esc = esc
        Me.p_alns = palns
    End Sub
    Public Property esc As String
    Public Property p_alns As List(Of PAln)
End Class
Public Class JS_Aluno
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
