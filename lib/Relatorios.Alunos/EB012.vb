Namespace EB012
    ''' <summary>
    ''' A pupil's record of assessments: one entry per group of grades of a level, the first one
    ''' also with the separate first-cycle assessments.
    ''' </summary>
    Public Class Formula
        Public Property Aluno As DadosAluno
        Public Property GrupoAvaliacoes As String
        Public Property Avaliacoes As List(Of Avaliacao)
        Public Property AvaliacoesAnuais As List(Of AvaliacaoAnual)
        Public Property ResultadoFinal1 As String
        Public Property ResultadoFinal2 As String
        Public Property ResultadoFinal3 As String
        Public Property ResultadoFinal4 As String
        ''' <summary>The absences are the day totals of each enrolment (TotalFaltas, Injustificadas).</summary>
        Public Property TemFaltasDias As Boolean
        Public Property TotalFaltas1 As String
        Public Property TotalFaltas2 As String
        Public Property TotalFaltas3 As String
        Public Property TotalFaltas4 As String
        Public Property Injustificadas1 As String
        Public Property Injustificadas2 As String
        Public Property Injustificadas3 As String
        Public Property Injustificadas4 As String

        Public Class DadosAluno
            Public Property FotografiaAluno As System.Drawing.Image
            Public Property NomeAluno As String
            Public Property NumProcesso As String
            Public Property TipoDocID As String
            Public Property NumDocID As String
            Public Property DataNascimento As String
            Public Property NomePai As String
            Public Property NomeMae As String
            Public Property Naturalidade As String
            Public Property Concelho As String
            Public Property Freguesia As String
            Public Property Legenda As String
            Public Property Transferencia As String
            Public Property Observacoes As String
        End Class

        ''' <summary>
        ''' A first-cycle assessment, filled from the columns of its listing by name.
        ''' </summary>
        Public Class Avaliacao
        End Class

        ''' <summary>
        ''' A year's grades of a level, filled from the columns of its listing by name.
        ''' </summary>
        Public Class AvaliacaoAnual
        End Class
    End Class

    ''' <summary>
    ''' The record of assessments of pupils, one after the other.
    ''' </summary>
    Partial Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <param name="tipoChefeServicosAdministrativos">The title of who signs for the administrative services.</param>
        ''' <param name="textoCoordenadorEscola">The text of the school coordinator's signature.</param>
        Public Sub New(tipoChefeServicosAdministrativos As String, landscape As Boolean, idRelatorio As String, textoCoordenadorEscola As String)
            InitializeComponent()
            PageSettings.Landscape = landscape
            txtTipoChefeServicosAdministrativos.Value = tipoChefeServicosAdministrativos
            txtIDRelatorio.Value = idRelatorio
            txtTextoCoordenadorEscola.Value = textoCoordenadorEscola
        End Sub

        Public Sub SetToReport(formulas As List(Of Formula))
            DataSource = formulas
        End Sub
    End Class
End Namespace
