Partial Class AE017AR
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtAnoAnterior = New Telerik.Reporting.TextBox()
        Me.txtAnoLectivo = New Telerik.Reporting.TextBox()
        Me.txtAnoLectivoSeguinte = New Telerik.Reporting.TextBox()
        Me.txtAnoRegular = New Telerik.Reporting.TextBox()
        Me.txtCodigoPostal3 = New Telerik.Reporting.TextBox()
        Me.txtCodigoPostal4 = New Telerik.Reporting.TextBox()
        Me.txtComentario = New Telerik.Reporting.TextBox()
        Me.txtDataNascimento = New Telerik.Reporting.TextBox()
        Me.txtDataValidade = New Telerik.Reporting.TextBox()
        Me.txtEmail = New Telerik.Reporting.TextBox()
        Me.picFoto = New Telerik.Reporting.PictureBox()
        Me.txtId = New Telerik.Reporting.TextBox()
        Me.txtInstrumento = New Telerik.Reporting.TextBox()
        Me.txtLocalidadeAluno = New Telerik.Reporting.TextBox()
        Me.txtNIF = New Telerik.Reporting.TextBox()
        Me.txtNISS = New Telerik.Reporting.TextBox()
        Me.txtNaturalidade = New Telerik.Reporting.TextBox()
        Me.txtNomeAluno = New Telerik.Reporting.TextBox()
        Me.txtNomeEE = New Telerik.Reporting.TextBox()
        Me.txtNomeMae = New Telerik.Reporting.TextBox()
        Me.txtNomePai = New Telerik.Reporting.TextBox()
        Me.txtNumBI = New Telerik.Reporting.TextBox()
        Me.txtNumProcesso = New Telerik.Reporting.TextBox()
        Me.txtObservacoes = New Telerik.Reporting.TextBox()
        Me.txtParentesco = New Telerik.Reporting.TextBox()
        Me.txtResidenciaAluno = New Telerik.Reporting.TextBox()
        Me.txtTelefoneAluno = New Telerik.Reporting.TextBox()
        Me.txtTelefoneEE = New Telerik.Reporting.TextBox()
        Me.txtTituloObservacoes = New Telerik.Reporting.TextBox()
        Me.txtTurmaAnterior = New Telerik.Reporting.TextBox()
        Me.txtTurmaRegular = New Telerik.Reporting.TextBox()
        Me.txtescolaRegular = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtAnoAnterior
        '
        Me.txtAnoAnterior.Name = "txtAnoAnterior"
        Me.txtAnoAnterior.Value = "= Fields.AnoAnterior"
        '
        'txtAnoLectivo
        '
        Me.txtAnoLectivo.Name = "txtAnoLectivo"
        Me.txtAnoLectivo.Value = "= Fields.AnoLectivo"
        '
        'txtAnoLectivoSeguinte
        '
        Me.txtAnoLectivoSeguinte.Name = "txtAnoLectivoSeguinte"
        Me.txtAnoLectivoSeguinte.Value = "= Fields.AnoLectivoSeguinte"
        '
        'txtAnoRegular
        '
        Me.txtAnoRegular.Name = "txtAnoRegular"
        Me.txtAnoRegular.Value = "= Fields.AnoRegular"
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
        'txtInstrumento
        '
        Me.txtInstrumento.Name = "txtInstrumento"
        Me.txtInstrumento.Value = "= Fields.Instrumento"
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
        'txtNomeEE
        '
        Me.txtNomeEE.Name = "txtNomeEE"
        Me.txtNomeEE.Value = "= Fields.NomeEE"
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
        'txtObservacoes
        '
        Me.txtObservacoes.Name = "txtObservacoes"
        Me.txtObservacoes.Value = "= Fields.Observacoes"
        '
        'txtParentesco
        '
        Me.txtParentesco.Name = "txtParentesco"
        Me.txtParentesco.Value = "= Fields.Parentesco"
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
        'txtTelefoneEE
        '
        Me.txtTelefoneEE.Name = "txtTelefoneEE"
        Me.txtTelefoneEE.Value = "= Fields.TelefoneEE"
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
        'txtTurmaRegular
        '
        Me.txtTurmaRegular.Name = "txtTurmaRegular"
        Me.txtTurmaRegular.Value = "= Fields.TurmaRegular"
        '
        'txtescolaRegular
        '
        Me.txtescolaRegular.Name = "txtescolaRegular"
        Me.txtescolaRegular.Value = "= Fields.escolaRegular"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtAnoAnterior, Me.txtAnoLectivo, Me.txtAnoLectivoSeguinte, Me.txtAnoRegular, Me.txtCodigoPostal3, Me.txtCodigoPostal4, Me.txtComentario, Me.txtDataNascimento, Me.txtDataValidade, Me.txtEmail, Me.picFoto, Me.txtId, Me.txtInstrumento, Me.txtLocalidadeAluno, Me.txtNIF, Me.txtNISS, Me.txtNaturalidade, Me.txtNomeAluno, Me.txtNomeEE, Me.txtNomeMae, Me.txtNomePai, Me.txtNumBI, Me.txtNumProcesso, Me.txtObservacoes, Me.txtParentesco, Me.txtResidenciaAluno, Me.txtTelefoneAluno, Me.txtTelefoneEE, Me.txtTituloObservacoes, Me.txtTurmaAnterior, Me.txtTurmaRegular, Me.txtescolaRegular})
        Me.detail.Name = "detail"
        '
        'AE017AR
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.detail})
        Me.Name = "AE017AR"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtAnoAnterior As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLectivo As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLectivoSeguinte As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoRegular As Telerik.Reporting.TextBox
    Friend WithEvents txtCodigoPostal3 As Telerik.Reporting.TextBox
    Friend WithEvents txtCodigoPostal4 As Telerik.Reporting.TextBox
    Friend WithEvents txtComentario As Telerik.Reporting.TextBox
    Friend WithEvents txtDataNascimento As Telerik.Reporting.TextBox
    Friend WithEvents txtDataValidade As Telerik.Reporting.TextBox
    Friend WithEvents txtEmail As Telerik.Reporting.TextBox
    Friend WithEvents picFoto As Telerik.Reporting.PictureBox
    Friend WithEvents txtId As Telerik.Reporting.TextBox
    Friend WithEvents txtInstrumento As Telerik.Reporting.TextBox
    Friend WithEvents txtLocalidadeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtNIF As Telerik.Reporting.TextBox
    Friend WithEvents txtNISS As Telerik.Reporting.TextBox
    Friend WithEvents txtNaturalidade As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEE As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeMae As Telerik.Reporting.TextBox
    Friend WithEvents txtNomePai As Telerik.Reporting.TextBox
    Friend WithEvents txtNumBI As Telerik.Reporting.TextBox
    Friend WithEvents txtNumProcesso As Telerik.Reporting.TextBox
    Friend WithEvents txtObservacoes As Telerik.Reporting.TextBox
    Friend WithEvents txtParentesco As Telerik.Reporting.TextBox
    Friend WithEvents txtResidenciaAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTelefoneAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTelefoneEE As Telerik.Reporting.TextBox
    Friend WithEvents txtTituloObservacoes As Telerik.Reporting.TextBox
    Friend WithEvents txtTurmaAnterior As Telerik.Reporting.TextBox
    Friend WithEvents txtTurmaRegular As Telerik.Reporting.TextBox
    Friend WithEvents txtescolaRegular As Telerik.Reporting.TextBox
End Class
