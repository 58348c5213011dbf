''' <summary>
''' The work placement (FCT) of the students of a class: one line per student with its hours, the
''' internal and external classifications, the final one in figures and words, and the host entity.
''' </summary>
Partial Public Class FCT03
    Inherits Telerik.Reporting.Report

    Public Class Formula
        Public Class Linha
            Public Property NumAluno As String
            Public Property Nome As String
            Public Property Valores As String
            Public Property Extenso As String
            Public Property Entidade As String
            Public Property NH As String
            Public Property CI As String
            Public Property CE As String
        End Class
    End Class

    Private ReadOnly linhas As New List(Of Formula.Linha)

    ''' <param name="financiado">A class funded by the European social fund shows the fund's logo.</param>
    Public Sub New(idRelatorio As String, anoLetivo As String, escola As String, curso As String, anoEscolar As String, turma As String,
                   cargoOrgaoGestao As String, cargoDiretorTurma As String, nomeOrgaoGestao As String, nomeDiretorTurma As String,
                   observacoes As String, financiado As Boolean)
        InitializeComponent()
        txtIDRelatorio.Value = idRelatorio
        txtAnoLetivo.Value = anoLetivo
        txtEscola.Value = escola
        txtCurso.Value = curso
        txtAnoEscolar.Value = anoEscolar
        txtTurma.Value = turma
        txtCargoOrgaoGestao.Value = cargoOrgaoGestao
        txtCargoDiretorTurma.Value = cargoDiretorTurma
        txtNomeOrgaoGestao.Value = nomeOrgaoGestao
        txtNomeDiretorTurma.Value = nomeDiretorTurma
        txtObservacoes.Value = observacoes
        picLogotipoFinanciamento.Visible = financiado
    End Sub

    Public Sub AddRows(rows As List(Of Formula.Linha))
        linhas.AddRange(rows)
    End Sub

    ''' <summary>
    ''' Binds the report to the lines added so far.
    ''' </summary>
    Public Sub SetToReport()
        DataSource = linhas
    End Sub
End Class
