''' <summary>
''' A vocational student's record book (registo biográfico) as RegistoBiograficoService.LoadRegistoBiograficoHab
''' fills it: the identification (sections 1 and 2), the course averages, and one line per discipline (3.1) and
''' per module (3.2).
''' </summary>
Public Class RegistoBiografico

    Public Property Nome As String
    Public Property NomePai As String
    Public Property NomeMae As String
    Public Property FregesiaNaturalidade As String
    Public Property ConselhoNaturalidade As String
    Public Property NumeroIdentificacao As String
    Public Property Residencia As String
    Public Property ArquivoIdentificacao As String
    Public Property DataNascimento As String
    Public Property Curso As String
    Public Property Nivel As String
    Public Property Telefone As String
    Public Property MediaCurso As String
    Public Property PAV As String
    Public Property Medias As New List(Of MediasAnos)
    Public Property Disciplinas As New List(Of LinhasDisciplinas)
    Public Property Modulos As New List(Of LinhasModulos)

    ''' <summary>The average of one course year (1 to 3).</summary>
    Public Class MediasAnos
        Public Property Ano As Integer
        Public Property Media As Decimal
    End Class

    ''' <summary>A discipline's line: its two term grades, the final grade and the absences of types 1 and 4.</summary>
    Public Class LinhasDisciplinas
        Public Property Nome As String
        Public Property Categoria As String
        Public Property Nota1 As String
        Public Property Nota2 As String
        Public Property Nota3 As String
        Public Property FaltasTipo1 As String
        Public Property FaltasTipo4 As String
        Public Property Ano As Integer
        Public Property AnoLetivo As Integer

        Public Sub New(nome As String, categoria As String, nota1 As String, nota2 As String, nota3 As String, faltasTipo1 As String, faltasTipo4 As String, ano As Integer, anoLetivo As Integer)
            Me.Nome = nome
            Me.Categoria = categoria
            Me.Nota1 = nota1
            Me.Nota2 = nota2
            Me.Nota3 = nota3
            Me.FaltasTipo1 = faltasTipo1
            Me.FaltasTipo4 = faltasTipo4
            Me.Ano = ano
            Me.AnoLetivo = anoLetivo
        End Sub
    End Class

    ''' <summary>A module's line: its UFCD code, grade, workload and the lessons attended (given minus absences).</summary>
    Public Class LinhasModulos
        Public Property Nome As String
        Public Property Categoria As String
        Public Property Nota As String
        Public Property CargaHoraria As String
        Public Property HorasFrequentadas As String
        Public Property Ano As Integer
        Public Property AnoLetivo As Integer

        Public Sub New(nome As String, categoria As String, nota As String, cargaHoraria As String, horasFrequentadas As String, ano As Integer, anoLetivo As Integer)
            Me.Nome = nome
            Me.Categoria = categoria
            Me.Nota = nota
            Me.CargaHoraria = cargaHoraria
            Me.HorasFrequentadas = horasFrequentadas
            Me.Ano = ano
            Me.AnoLetivo = anoLetivo
        End Sub
    End Class

End Class
