Namespace DALDTOs
''' <summary>
''' A secondary subject's exam grades as they are edited: internal and external exams of the 1st and 2nd
''' phases (grade and points), the final grade (CF), the internal grade (CIF) and the subject's final
''' grade (CFD), keyed by the enrolment line's grade row.
''' </summary>
Public Class DTOExamesParaEdicaoGalmelio
    Public Property Pk_LinhaMatriculaNota As Integer
    Public Property NotaInterno1Fase As Integer
    Public Property NotaInterno2Fase As Integer
    Public Property NotaExterno1Fase As Integer
    Public Property NotaExterno2Fase As Integer
    Public Property NotaInterno1FasePontos As Integer
    Public Property NotaInterno2FasePontos As Integer
    Public Property NotaExterno1FasePontos As Integer
    Public Property NotaExterno2FasePontos As Integer
    Public Property NotaCF As String
    Public Property NotaCIF As Integer
    Public Property NotaCFD As String

    Public Sub New(pkLinhaMatriculaNota As Integer, notaInterno1Fase As Integer, notaInterno2Fase As Integer,
                   notaExterno1Fase As Integer, notaExterno2Fase As Integer,
                   notaInterno1FasePontos As Integer, notaInterno2FasePontos As Integer,
                   notaExterno1FasePontos As Integer, notaExterno2FasePontos As Integer,
                   notaCF As String, notaCIF As Integer, notaCFD As String)
        Me.Pk_LinhaMatriculaNota = pkLinhaMatriculaNota
        Me.NotaInterno1Fase = notaInterno1Fase
        Me.NotaInterno2Fase = notaInterno2Fase
        Me.NotaExterno1Fase = notaExterno1Fase
        Me.NotaExterno2Fase = notaExterno2Fase
        Me.NotaInterno1FasePontos = notaInterno1FasePontos
        Me.NotaInterno2FasePontos = notaInterno2FasePontos
        Me.NotaExterno1FasePontos = notaExterno1FasePontos
        Me.NotaExterno2FasePontos = notaExterno2FasePontos
        Me.NotaCF = notaCF
        Me.NotaCIF = notaCIF
        Me.NotaCFD = notaCFD
    End Sub
End Class
End Namespace
