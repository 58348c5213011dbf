' Holds one student's results for a vocational-course habilitation: yearly and final averages, the
' PAF grade and the subject or module records, and it computes a component's average for a given
' year from those records. GetMediaAno sends the "Tecnológica" component to
' GetMediaAnoDisciplinasComNota and averages every other component itself. Both read, for each
' record of the component, the grade string stored under the requested year in
' DicAnosInfoHabilitacoes.
Namespace DALDTOs
''' <summary>
''' Informações para as disciplinas de profissional
''' </summary>
''' <remarks></remarks>
Public Class DTOHabilitacaoProfij

    ''' <summary>
    ''' Algumas componentes so podem ter uma nota!! ainda assim
    ''' </summary>
    ''' <remarks></remarks>
    Const CompTec As String = "Tecnológica"

    ''' <summary>
    ''' No constructor here sets ComponetesMedias, so it stays Nothing unless a caller assigns it.
    ''' </summary>
    Public Property ComponetesMedias As Dictionary(Of Integer, DTOMediasAnoComponete)
    Public Property NotaPAF As Double
    Public Property MediaAno1 As Double
    Public Property MediaAno2 As Double
    Public Property MediaAno3 As Double
    Public Property MediaFinal As Double

    Public Property IDCurso As Integer
    Public Property IDHabilitacao As Integer
    Public Property IDAluno As Integer
    Public Property Habilitacoes As List(Of DTOHabilitacoesDisciplinaProfij)

    Public Function GetMediaAno(ByVal compomente As String, ByVal ano As Integer) As Double

        ' Only an exact match on "Tecnológica" averages over graded entries alone; every other
        ' component goes through the hours-based division below.
        If compomente = CompTec Then
            Return GetMediaAnoDisciplinasComNota(compomente, ano)
        Else

            Dim modulosDaComponent = From x In _Habilitacoes _
                                     Where x.Componente = compomente

            ' The divisor counts the modules with hours in that year, even when their grade is
            ' "--" or empty; a record with no entry for ano makes the dictionary lookup throw
            ' KeyNotFoundException.
            Dim notas = modulosDaComponent.Where(Function(y) y.DicAnosInfoHabilitacoes(ano).CargaHoraria > 0).Count
            If notas = 0 Then Return 0

            Dim media As Double = 0
            ' Sums each grade that is neither "--" nor empty, and any other non-numeric text makes
            ' CDbl throw; for example, grades "12", "14" and "--", all with hours, give 26 / 3 ≈
            ' 8.67.
            For Each item As DTOHabilitacoesDisciplinaProfij In modulosDaComponent.Where(Function(x) x.DicAnosInfoHabilitacoes(ano).Nota <> "--")
                If item.DicAnosInfoHabilitacoes(ano).Nota = "" Then Continue For

                media = media + CDbl(item.DicAnosInfoHabilitacoes(ano).Nota)
            Next

            Return (media / notas)
        End If

    End Function


    Public Function GetMediaAnoDisciplinasComNota(ByVal compomente As String, ByVal ano As Integer) As Double

        Dim modulosDaComponent = From x In _Habilitacoes Where x.Componente = compomente

        ' IsNumeric is checked before CDbl runs, so text grades are dropped instead of throwing;
        ' "15", "0", "abc" and "13" leave only 15 and 13 for Mean.
        Dim notas = modulosDaComponent.Where(Function(x) x.DicAnosInfoHabilitacoes(ano).Nota <> "--" AndAlso IsNumeric(x.DicAnosInfoHabilitacoes(ano).Nota) AndAlso x.DicAnosInfoHabilitacoes(ano).Nota <> "0")

        Return MilaLia.Core.Extensions.Statistical.Average.Mean(notas.Select(Function(X) CDbl(X.DicAnosInfoHabilitacoes(ano).Nota)))

    End Function

    ''' <summary>
    ''' The three overloads differ only in how many yearly averages they take; the years not passed
    ''' keep the Double default of 0.
    ''' </summary>
    Sub New(ByVal idHablitacao As Integer, ByVal idAluno As Integer, ByVal habilitacoes As List(Of DTOHabilitacoesDisciplinaProfij), ByVal idCurso As Integer, ByVal mediaFinal As Double, ByVal media1 As Double, ByVal media2 As Double, ByVal media3 As Double, ByVal notaPaf As Double)
        Me.IDHabilitacao = idHablitacao
        Me.IDAluno = idAluno
        Me.Habilitacoes = habilitacoes
        Me.IDCurso = idCurso
        Me.MediaFinal = mediaFinal

        MediaAno1 = media1
        MediaAno2 = media2
        MediaAno3 = media3
        Me.NotaPAF = notaPaf
    End Sub

    Sub New(ByVal idHablitacao As Integer, ByVal idAluno As Integer, ByVal habilitacoes As List(Of DTOHabilitacoesDisciplinaProfij), ByVal idCurso As Integer, ByVal mediaFinal As Double, ByVal media1 As Double, ByVal media2 As Double, ByVal notaPaf As Double)
        Me.IDHabilitacao = idHablitacao
        Me.IDAluno = idAluno
        Me.Habilitacoes = habilitacoes
        Me.IDCurso = idCurso
        Me.MediaFinal = mediaFinal

        MediaAno1 = media1
        MediaAno2 = media2
        Me.NotaPAF = notaPaf
    End Sub


    Sub New(ByVal idHablitacao As Integer, ByVal idAluno As Integer, ByVal habilitacoes As List(Of DTOHabilitacoesDisciplinaProfij), ByVal idCurso As Integer, ByVal mediaFinal As Double, ByVal media1 As Double, ByVal notaPaf As Double)
        Me.IDHabilitacao = idHablitacao
        Me.IDAluno = idAluno
        Me.Habilitacoes = habilitacoes
        Me.IDCurso = idCurso
        Me.MediaFinal = mediaFinal

        MediaAno1 = media1

        Me.NotaPAF = notaPaf
    End Sub
End Class
End Namespace
