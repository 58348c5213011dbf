''' <summary>
''' The hours of the modules of each subject of a class: for each subject a line with the module
''' numbers, one with the planned hours, one per shift with the hours taught and one with the
''' deviation, each module in its column and the total at the end.
''' </summary>
Partial Public Class EB175
    Inherits Telerik.Reporting.Report

    Public Class Construtor
        Public Property IDRelatorio As String
        Public Property AnoLetivo As String
        Public Property NomeTurma As String
    End Class

    ''' <summary>
    ''' One line: what it counts, the subject and a column per module (the callers fill Modulo1,
    ''' Modulo2, ... by name, up to the last column there is).
    ''' </summary>
    Public Class Formula
        Public Property Disciplina As String
        Public Property Descricao As String
        Public Property Modulo1 As String
        Public Property Modulo2 As String
        Public Property Modulo3 As String
        Public Property Modulo4 As String
        Public Property Modulo5 As String
        Public Property Modulo6 As String
        Public Property Modulo7 As String
        Public Property Modulo8 As String
        Public Property Modulo9 As String
        Public Property Modulo10 As String
        Public Property Modulo11 As String
        Public Property Modulo12 As String
        Public Property TotalHoras As String
    End Class

    Public Sub New(construtor As Construtor)
        InitializeComponent()
        txtIDRelatorio.Value = construtor.IDRelatorio
        txtAnoLetivo.Value = construtor.AnoLetivo
        txtNomeTurma.Value = construtor.NomeTurma
    End Sub

    Public Sub AddSource(formulas As List(Of Formula))
        DataSource = formulas
    End Sub
End Class
