' Carries one row's exam marks for editing: a key, four phase marks, four matching points values
' and three final grades, all set by the constructor and open to later change through public
' properties, with no validation or logic.
Namespace DALDTOs
Public Class DTOExamesParaEdicaoInovar

    ''' <summary>
    ''' Parameter order differs from property order: the four marks, then four points values, then
    ''' cf, cif and cfd, so positional callers must follow it.
    ''' </summary>
    Sub New(ByVal idLMNota As Integer, ByVal n1Interno As Integer, ByVal n2Interno As Integer, ByVal n1Externo As Integer, ByVal n2Externo As Integer, ByVal n1InternoPontos As Integer, ByVal n2InternoPontos As Integer, ByVal n1ExternoPontos As Integer, ByVal n2ExternoPontos As Integer, ByVal cf As String, ByVal cif As Integer, ByVal cfd As String)
        Me.Pk_LinhaMatriculaNota = idLMNota
        Me.NotaCF = cf
        Me.NotaCIF = cif
        Me.NotaCFD = cfd
        Me.NotaInterno1Fase = n1Interno
        Me.NotaInterno2Fase = n2Interno
        Me.NotaExterno1Fase = n1Externo
        Me.NotaExterno2Fase = n2Externo
        Me.NotaInterno1FasePontos = n1InternoPontos
        Me.NotaInterno2FasePontos = n2InternoPontos
        Me.NotaExterno1FasePontos = n1ExternoPontos
        Me.NotaExterno2FasePontos = n2ExternoPontos

    End Sub
    Public Property Pk_LinhaMatriculaNota As Integer

    Public Property NotaInterno1Fase As Integer
    Public Property NotaInterno2Fase As Integer
    Public Property NotaExterno1Fase As Integer
    Public Property NotaExterno2Fase As Integer

    ''' <summary>
    ''' Nothing here links these to the marks above; each is stored independently.
    ''' </summary>
    Public Property NotaInterno1FasePontos As Integer
    Public Property NotaInterno2FasePontos As Integer
    Public Property NotaExterno1FasePontos As Integer
    Public Property NotaExterno2FasePontos As Integer

    ''' <summary>
    ''' NotaCF and NotaCFD are strings while NotaCIF is an integer, so only those two may be Nothing
    ''' or non-numeric.
    ''' </summary>
    Public Property NotaCF As String
    Public Property NotaCIF As Integer
    Public Property NotaCFD As String
End Class
End Namespace
