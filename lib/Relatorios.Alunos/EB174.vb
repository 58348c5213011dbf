''' <summary>
''' The replacement of the teachers absent on a day: one line per lesson, with who covers it.
''' </summary>
Partial Public Class EB174
    Inherits Telerik.Reporting.Report

    Public Class Construtor
        Public Property IDRelatorio As String
        Public Property Dia As String
    End Class

    Public Class Source
        Public Property Hora As String
        Public Property Escola As String
        Public Property Ano As String
        Public Property Turma As String
        Public Property Disciplina As String
        Public Property Docente As String
        Public Property PavSala As String
        Public Property Funcionario As String
    End Class

    Private ReadOnly sources As New List(Of Source)

    Public Sub New(construtor As Construtor)
        InitializeComponent()
        txtIDRelatorio.Value = construtor.IDRelatorio
        txtDia.Value = construtor.Dia
    End Sub

    Public Sub AddSource(source As Source)
        sources.Add(source)
    End Sub

    ''' <summary>
    ''' Binds the report to the lessons added so far.
    ''' </summary>
    Public Sub Generate()
        DataSource = sources
    End Sub
End Class
