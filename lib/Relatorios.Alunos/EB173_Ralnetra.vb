Namespace EB173_Ralnetra
    ''' <summary>
    ''' A subject of a student's assessment record: classifications, attitudes, lessons and
    ''' absences.
    ''' </summary>
    Public Class Formula
        Public Property Disciplina As String
        Public Property CompConhecimento As String
        Public Property MeTrabalhos As String
        Public Property AutResponsabilidade As String
        Public Property Empenho As String
        Public Property Comportamento As String
        Public Property Classificacao As String
        Public Property ClassificacaoInternaFinal As String
        Public Property ClassificacaoFinalDisciplina As String
        Public Property A_Previstas As String
        Public Property A_Dadas As String
        Public Property A_Assistidas As String
        Public Property F_Injustificadas As String
        Public Property F_Material As String
        Public Property F_TPC As String
        Public Property Limite_FI As String
    End Class

    ''' <summary>
    ''' A student's assessment record in a period: one line per subject, the legend of the
    ''' parameters and the global appraisal, with its closing text for the final assessment.
    ''' </summary>
    Partial Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Private ReadOnly formulas As New List(Of Formula)

        ''' <param name="apresentarTextoApreciacaoGlobalNegativa">Shows the closing text of a negative appraisal.</param>
        ''' <param name="apresentarTextoApreciacaoGlobalPositiva">Shows the closing text of a positive appraisal.</param>
        ''' <param name="masculino">The student is male (the texts agree in gender).</param>
        Public Sub New(idRelatorio As String, nome As String, processo As String, turma As String, anoTurma As String, periodo As String,
                       anoLetivo As String, legenda As String, apreciacaoGlobal As String,
                       apresentarTextoApreciacaoGlobalNegativa As Boolean, apresentarTextoApreciacaoGlobalPositiva As Boolean, masculino As Boolean)
            InitializeComponent()
            txtIDRelatorio.Value = idRelatorio
            txtNome.Value = nome
            txtProcesso.Value = processo
            txtTurma.Value = turma
            txtAnoTurma.Value = anoTurma
            txtPeriodo.Value = periodo
            txtAnoLetivo.Value = anoLetivo
            txtLegenda.Value = legenda
            txtApreciacaoGlobal.Value = apreciacaoGlobal
            txtTextoApreciacaoGlobalNegativa.Visible = apresentarTextoApreciacaoGlobalNegativa
            txtTextoApreciacaoGlobalPositiva.Visible = apresentarTextoApreciacaoGlobalPositiva
            Me.Masculino = masculino
        End Sub

        Public ReadOnly Property Masculino As Boolean

        Public Sub AddSource(linhas As List(Of Formula))
            formulas.AddRange(linhas)
        End Sub

        ''' <summary>
        ''' Binds the report to the subjects added so far.
        ''' </summary>
        Public Sub SetToReport()
            DataSource = formulas
        End Sub
    End Class
End Namespace
