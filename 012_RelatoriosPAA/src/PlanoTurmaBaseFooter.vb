Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing

''' <summary>
''' The page footer of the reports printed in a class plan: the class and school year on the left,
''' the page number on the right. Utils.setFooterPlanoTurma moves its items into a report's footer.
''' </summary>
Public Class PlanoTurmaBaseFooter
    Inherits Report

    Public Class Dados
        Public Property AnoLetivo As String
        Public Property NomeDaTurma As String
    End Class

    Friend WithEvents pageFooterSection1 As PageFooterSection

    Public Sub New(dados As Dados)
        Dim txtPlanoTurma As New TextBox With {
            .Name = "txtPlanoTurma",
            .Location = New PointU(Unit.Cm(0), Unit.Cm(0)),
            .Size = New SizeU(Unit.Cm(15), Unit.Cm(0.5)),
            .Value = "Plano de Turma - " & dados.NomeDaTurma & " - " & dados.AnoLetivo}
        txtPlanoTurma.Style.Font.Size = Unit.Point(7)
        txtPlanoTurma.Style.VerticalAlign = VerticalAlign.Middle

        Dim txtPagina As New TextBox With {
            .Name = "txtPagina",
            .Location = New PointU(Unit.Cm(15.5), Unit.Cm(0)),
            .Size = New SizeU(Unit.Cm(3), Unit.Cm(0.5)),
            .Value = "Página {PageNumber} de {PageCount}"}
        txtPagina.Style.Font.Size = Unit.Point(7)
        txtPagina.Style.TextAlign = HorizontalAlign.Right
        txtPagina.Style.VerticalAlign = VerticalAlign.Middle

        pageFooterSection1 = New PageFooterSection With {.Name = "pageFooterSection1", .Height = Unit.Cm(1)}
        pageFooterSection1.Items.AddRange(New ReportItemBase() {txtPlanoTurma, txtPagina})
        Items.Add(pageFooterSection1)
    End Sub
End Class
