Partial Class EA12AR
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtAnoAnterior = New Telerik.Reporting.TextBox()
        Me.txtAnoLetivoSeguinte = New Telerik.Reporting.TextBox()
        Me.txtAnoSeguinte = New Telerik.Reporting.TextBox()
        Me.txtAnoletivo = New Telerik.Reporting.TextBox()
        Me.txtCodigoPostal3 = New Telerik.Reporting.TextBox()
        Me.txtCodigoPostal4 = New Telerik.Reporting.TextBox()
        Me.txtComentario = New Telerik.Reporting.TextBox()
        Me.txtDataNascimento = New Telerik.Reporting.TextBox()
        Me.txtDataValidade = New Telerik.Reporting.TextBox()
        Me.txtEmail = New Telerik.Reporting.TextBox()
        Me.picFoto = New Telerik.Reporting.PictureBox()
        Me.txtId = New Telerik.Reporting.TextBox()
        Me.txtLocalidadeAluno = New Telerik.Reporting.TextBox()
        Me.txtNIF = New Telerik.Reporting.TextBox()
        Me.txtNISS = New Telerik.Reporting.TextBox()
        Me.txtNaturalidade = New Telerik.Reporting.TextBox()
        Me.txtNomeAluno = New Telerik.Reporting.TextBox()
        Me.txtNomeCurso = New Telerik.Reporting.TextBox()
        Me.txtNomeMae = New Telerik.Reporting.TextBox()
        Me.txtNomePai = New Telerik.Reporting.TextBox()
        Me.txtNumBI = New Telerik.Reporting.TextBox()
        Me.txtNumProcesso = New Telerik.Reporting.TextBox()
        Me.txtResidenciaAluno = New Telerik.Reporting.TextBox()
        Me.txtTelefoneAluno = New Telerik.Reporting.TextBox()
        Me.txtTextoRodape = New Telerik.Reporting.TextBox()
        Me.txtTituloObservacoes = New Telerik.Reporting.TextBox()
        Me.txtTurmaAnterior = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtAnoAnterior
        '
        Me.txtAnoAnterior.Name = "txtAnoAnterior"
        Me.txtAnoAnterior.Value = "= Fields.AnoAnterior"
        '
        'txtAnoLetivoSeguinte
        '
        Me.txtAnoLetivoSeguinte.Name = "txtAnoLetivoSeguinte"
        Me.txtAnoLetivoSeguinte.Value = "= Fields.AnoLetivoSeguinte"
        '
        'txtAnoSeguinte
        '
        Me.txtAnoSeguinte.Name = "txtAnoSeguinte"
        Me.txtAnoSeguinte.Value = "= Fields.AnoSeguinte"
        '
        'txtAnoletivo
        '
        Me.txtAnoletivo.Name = "txtAnoletivo"
        Me.txtAnoletivo.Value = "= Fields.Anoletivo"
        '
        'txtCodigoPostal3
        '
        Me.txtCodigoPostal3.Name = "txtCodigoPostal3"
        Me.txtCodigoPostal3.Value = "= Fields.CodigoPostal3"
        '
        'txtCodigoPostal4
        '
        Me.txtCodigoPostal4.Name = "txtCodigoPostal4"
        Me.txtCodigoPostal4.Value = "= Fields.CodigoPostal4"
        '
        'txtComentario
        '
        Me.txtComentario.Name = "txtComentario"
        Me.txtComentario.Value = "= Fields.Comentario"
        '
        'txtDataNascimento
        '
        Me.txtDataNascimento.Name = "txtDataNascimento"
        Me.txtDataNascimento.Value = "= Fields.DataNascimento"
        '
        'txtDataValidade
        '
        Me.txtDataValidade.Name = "txtDataValidade"
        Me.txtDataValidade.Value = "= Fields.DataValidade"
        '
        'txtEmail
        '
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Value = "= Fields.Email"
        '
        'picFoto
        '
        Me.picFoto.Name = "picFoto"
        Me.picFoto.Value = "= Fields.Foto"
        '
        'txtId
        '
        Me.txtId.Name = "txtId"
        Me.txtId.Value = "= Fields.Id"
        '
        'txtLocalidadeAluno
        '
        Me.txtLocalidadeAluno.Name = "txtLocalidadeAluno"
        Me.txtLocalidadeAluno.Value = "= Fields.LocalidadeAluno"
        '
        'txtNIF
        '
        Me.txtNIF.Name = "txtNIF"
        Me.txtNIF.Value = "= Fields.NIF"
        '
        'txtNISS
        '
        Me.txtNISS.Name = "txtNISS"
        Me.txtNISS.Value = "= Fields.NISS"
        '
        'txtNaturalidade
        '
        Me.txtNaturalidade.Name = "txtNaturalidade"
        Me.txtNaturalidade.Value = "= Fields.Naturalidade"
        '
        'txtNomeAluno
        '
        Me.txtNomeAluno.Name = "txtNomeAluno"
        Me.txtNomeAluno.Value = "= Fields.NomeAluno"
        '
        'txtNomeCurso
        '
        Me.txtNomeCurso.Name = "txtNomeCurso"
        Me.txtNomeCurso.Value = "= Fields.NomeCurso"
        '
        'txtNomeMae
        '
        Me.txtNomeMae.Name = "txtNomeMae"
        Me.txtNomeMae.Value = "= Fields.NomeMae"
        '
        'txtNomePai
        '
        Me.txtNomePai.Name = "txtNomePai"
        Me.txtNomePai.Value = "= Fields.NomePai"
        '
        'txtNumBI
        '
        Me.txtNumBI.Name = "txtNumBI"
        Me.txtNumBI.Value = "= Fields.NumBI"
        '
        'txtNumProcesso
        '
        Me.txtNumProcesso.Name = "txtNumProcesso"
        Me.txtNumProcesso.Value = "= Fields.NumProcesso"
        '
        'txtResidenciaAluno
        '
        Me.txtResidenciaAluno.Name = "txtResidenciaAluno"
        Me.txtResidenciaAluno.Value = "= Fields.ResidenciaAluno"
        '
        'txtTelefoneAluno
        '
        Me.txtTelefoneAluno.Name = "txtTelefoneAluno"
        Me.txtTelefoneAluno.Value = "= Fields.TelefoneAluno"
        '
        'txtTextoRodape
        '
        Me.txtTextoRodape.Name = "txtTextoRodape"
        Me.txtTextoRodape.Value = "= Fields.TextoRodape"
        '
        'txtTituloObservacoes
        '
        Me.txtTituloObservacoes.Name = "txtTituloObservacoes"
        Me.txtTituloObservacoes.Value = "= Fields.TituloObservacoes"
        '
        'txtTurmaAnterior
        '
        Me.txtTurmaAnterior.Name = "txtTurmaAnterior"
        Me.txtTurmaAnterior.Value = "= Fields.TurmaAnterior"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtAnoAnterior, Me.txtAnoLetivoSeguinte, Me.txtAnoSeguinte, Me.txtAnoletivo, Me.txtCodigoPostal3, Me.txtCodigoPostal4, Me.txtComentario, Me.txtDataNascimento, Me.txtDataValidade, Me.txtEmail, Me.picFoto, Me.txtId, Me.txtLocalidadeAluno, Me.txtNIF, Me.txtNISS, Me.txtNaturalidade, Me.txtNomeAluno, Me.txtNomeCurso, Me.txtNomeMae, Me.txtNomePai, Me.txtNumBI, Me.txtNumProcesso, Me.txtResidenciaAluno, Me.txtTelefoneAluno, Me.txtTextoRodape, Me.txtTituloObservacoes, Me.txtTurmaAnterior})
        Me.detail.Name = "detail"
        '
        'EA12AR
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.detail})
        Me.Name = "EA12AR"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtAnoAnterior As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLetivoSeguinte As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoSeguinte As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoletivo As Telerik.Reporting.TextBox
    Friend WithEvents txtCodigoPostal3 As Telerik.Reporting.TextBox
    Friend WithEvents txtCodigoPostal4 As Telerik.Reporting.TextBox
    Friend WithEvents txtComentario As Telerik.Reporting.TextBox
    Friend WithEvents txtDataNascimento As Telerik.Reporting.TextBox
    Friend WithEvents txtDataValidade As Telerik.Reporting.TextBox
    Friend WithEvents txtEmail As Telerik.Reporting.TextBox
    Friend WithEvents picFoto As Telerik.Reporting.PictureBox
    Friend WithEvents txtId As Telerik.Reporting.TextBox
    Friend WithEvents txtLocalidadeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtNIF As Telerik.Reporting.TextBox
    Friend WithEvents txtNISS As Telerik.Reporting.TextBox
    Friend WithEvents txtNaturalidade As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeCurso As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeMae As Telerik.Reporting.TextBox
    Friend WithEvents txtNomePai As Telerik.Reporting.TextBox
    Friend WithEvents txtNumBI As Telerik.Reporting.TextBox
    Friend WithEvents txtNumProcesso As Telerik.Reporting.TextBox
    Friend WithEvents txtResidenciaAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTelefoneAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTextoRodape As Telerik.Reporting.TextBox
    Friend WithEvents txtTituloObservacoes As Telerik.Reporting.TextBox
    Friend WithEvents txtTurmaAnterior As Telerik.Reporting.TextBox
End Class
