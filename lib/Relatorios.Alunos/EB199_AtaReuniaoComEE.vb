Namespace EB199_AtaReuniaoComEE
    ''' <summary>
    ''' The minutes of a meeting of a class with the guardians: the agenda, the matters decided,
    ''' the attachments and the pupils (with their guardians).
    ''' </summary>
    Public Class Formula
        Public Property NAta As String
        Public Property SemNumeracao As Boolean
        Public Property AnoLetivo As String
        Public Property Periodo As String
        Public Property Turma As String
        Public Property NomeCurso As String
        Public Property OrdemTrabalhos As List(Of OrdemT)
        Public Property AssuntosDeliberadosTratados As String
        Public Property Anexos As String
        Public Property TabelaAlunos As List(Of Aluno)

        ''' <summary>An item of the agenda and its number.</summary>
        Public Class OrdemT
            Public Property Numeracao As String
            Public Property Ordens As String
        End Class

        ''' <summary>A pupil of the class, by number, and the guardian present.</summary>
        Public Class Aluno
            Public Property Numeracao As String
            Public Property NomeAluno As String
            Public Property NomeEE As String
        End Class
    End Class

    ''' <summary>
    ''' When and where the meeting took place, in words, and who signs.
    ''' </summary>
    Public Class Info
        Public Property DiaDoMes As String
        Public Property Mes As String
        Public Property Ano As String
        Public Property HoraActa As String
        Public Property DiretorTurma As String
        Public Property CargoDireccao As String
        Public Property ImagemRodape As System.Drawing.Image
    End Class

    ''' <summary>
    ''' The minutes of a meeting with the guardians.
    ''' </summary>
    Partial Public Class Relatorio
        Inherits Telerik.Reporting.Report

        ''' <param name="comPaginaAntesAssuntosDeliberados">The matters decided start on a new page.</param>
        ''' <param name="mostraRodape">Shows the footer image.</param>
        ''' <param name="comDataImpressao">Shows the date of printing.</param>
        Public Sub New(dados As Formula, info As Info, comPaginaAntesAssuntosDeliberados As Boolean, mostraRodape As Boolean, comDataImpressao As Boolean)
            InitializeComponent()
            txtDiaDoMes.Value = info.DiaDoMes
            txtMes.Value = info.Mes
            txtAno.Value = info.Ano
            txtHoraActa.Value = info.HoraActa
            txtDiretorTurma.Value = info.DiretorTurma
            txtCargoDireccao.Value = info.CargoDireccao
            picImagemRodape.Value = info.ImagemRodape
            picImagemRodape.Visible = mostraRodape
            txtDataImpressao.Visible = comDataImpressao
            ComPaginaAntesAssuntosDeliberados = comPaginaAntesAssuntosDeliberados
            DataSource = dados
        End Sub

        Public ReadOnly Property ComPaginaAntesAssuntosDeliberados As Boolean
    End Class
End Namespace
