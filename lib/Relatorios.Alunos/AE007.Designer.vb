Partial Class AE007
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtAnoAnterior = New Telerik.Reporting.TextBox()
        Me.txtAnoLectivoCorrente = New Telerik.Reporting.TextBox()
        Me.txtAnoLectivoSeguinte = New Telerik.Reporting.TextBox()
        Me.txtComentario = New Telerik.Reporting.TextBox()
        Me.txtConcelhoNaturalidade = New Telerik.Reporting.TextBox()
        Me.txtDistritoNaturalidade = New Telerik.Reporting.TextBox()
        Me.txtEmailAluno = New Telerik.Reporting.TextBox()
        Me.txtEmailEE = New Telerik.Reporting.TextBox()
        Me.picFoto = New Telerik.Reporting.PictureBox()
        Me.txtFreguesiaNaturalidade = New Telerik.Reporting.TextBox()
        Me.txtId = New Telerik.Reporting.TextBox()
        Me.txtLocalidadeAluno = New Telerik.Reporting.TextBox()
        Me.txtLocalidadeEE = New Telerik.Reporting.TextBox()
        Me.txtNIFEE = New Telerik.Reporting.TextBox()
        Me.txtNomeAluno = New Telerik.Reporting.TextBox()
        Me.txtNomeEE = New Telerik.Reporting.TextBox()
        Me.txtNumProcesso = New Telerik.Reporting.TextBox()
        Me.txtResidenciaAluno = New Telerik.Reporting.TextBox()
        Me.txtResidenciaEE = New Telerik.Reporting.TextBox()
        Me.txtTelefoneAluno = New Telerik.Reporting.TextBox()
        Me.txtTelefoneEE = New Telerik.Reporting.TextBox()
        Me.txtTelemovelAluno = New Telerik.Reporting.TextBox()
        Me.txtTelemovelEE = New Telerik.Reporting.TextBox()
        Me.txtTextoRodape = New Telerik.Reporting.TextBox()
        Me.txtTituloObservacoes = New Telerik.Reporting.TextBox()
        Me.txtTurmaAnterior = New Telerik.Reporting.TextBox()
        Me.txtinstrumento = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtAnoAnterior
        '
        Me.txtAnoAnterior.Name = "txtAnoAnterior"
        Me.txtAnoAnterior.Value = "= Fields.AnoAnterior"
        '
        'txtAnoLectivoCorrente
        '
        Me.txtAnoLectivoCorrente.Name = "txtAnoLectivoCorrente"
        Me.txtAnoLectivoCorrente.Value = "= Fields.AnoLectivoCorrente"
        '
        'txtAnoLectivoSeguinte
        '
        Me.txtAnoLectivoSeguinte.Name = "txtAnoLectivoSeguinte"
        Me.txtAnoLectivoSeguinte.Value = "= Fields.AnoLectivoSeguinte"
        '
        'txtComentario
        '
        Me.txtComentario.Name = "txtComentario"
        Me.txtComentario.Value = "= Fields.Comentario"
        '
        'txtConcelhoNaturalidade
        '
        Me.txtConcelhoNaturalidade.Name = "txtConcelhoNaturalidade"
        Me.txtConcelhoNaturalidade.Value = "= Fields.ConcelhoNaturalidade"
        '
        'txtDistritoNaturalidade
        '
        Me.txtDistritoNaturalidade.Name = "txtDistritoNaturalidade"
        Me.txtDistritoNaturalidade.Value = "= Fields.DistritoNaturalidade"
        '
        'txtEmailAluno
        '
        Me.txtEmailAluno.Name = "txtEmailAluno"
        Me.txtEmailAluno.Value = "= Fields.EmailAluno"
        '
        'txtEmailEE
        '
        Me.txtEmailEE.Name = "txtEmailEE"
        Me.txtEmailEE.Value = "= Fields.EmailEE"
        '
        'picFoto
        '
        Me.picFoto.Name = "picFoto"
        Me.picFoto.Value = "= Fields.Foto"
        '
        'txtFreguesiaNaturalidade
        '
        Me.txtFreguesiaNaturalidade.Name = "txtFreguesiaNaturalidade"
        Me.txtFreguesiaNaturalidade.Value = "= Fields.FreguesiaNaturalidade"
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
        'txtLocalidadeEE
        '
        Me.txtLocalidadeEE.Name = "txtLocalidadeEE"
        Me.txtLocalidadeEE.Value = "= Fields.LocalidadeEE"
        '
        'txtNIFEE
        '
        Me.txtNIFEE.Name = "txtNIFEE"
        Me.txtNIFEE.Value = "= Fields.NIFEE"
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
        'txtResidenciaEE
        '
        Me.txtResidenciaEE.Name = "txtResidenciaEE"
        Me.txtResidenciaEE.Value = "= Fields.ResidenciaEE"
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
        'txtTelemovelAluno
        '
        Me.txtTelemovelAluno.Name = "txtTelemovelAluno"
        Me.txtTelemovelAluno.Value = "= Fields.TelemovelAluno"
        '
        'txtTelemovelEE
        '
        Me.txtTelemovelEE.Name = "txtTelemovelEE"
        Me.txtTelemovelEE.Value = "= Fields.TelemovelEE"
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
        'txtinstrumento
        '
        Me.txtinstrumento.Name = "txtinstrumento"
        Me.txtinstrumento.Value = "= Fields.instrumento"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtAnoAnterior, Me.txtAnoLectivoCorrente, Me.txtAnoLectivoSeguinte, Me.txtComentario, Me.txtConcelhoNaturalidade, Me.txtDistritoNaturalidade, Me.txtEmailAluno, Me.txtEmailEE, Me.picFoto, Me.txtFreguesiaNaturalidade, Me.txtId, Me.txtLocalidadeAluno, Me.txtLocalidadeEE, Me.txtNIFEE, Me.txtNomeAluno, Me.txtNomeEE, Me.txtNumProcesso, Me.txtResidenciaAluno, Me.txtResidenciaEE, Me.txtTelefoneAluno, Me.txtTelefoneEE, Me.txtTelemovelAluno, Me.txtTelemovelEE, Me.txtTextoRodape, Me.txtTituloObservacoes, Me.txtTurmaAnterior, Me.txtinstrumento})
        Me.detail.Name = "detail"
        '
        'AE007
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.detail})
        Me.Name = "AE007"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtAnoAnterior As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLectivoCorrente As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLectivoSeguinte As Telerik.Reporting.TextBox
    Friend WithEvents txtComentario As Telerik.Reporting.TextBox
    Friend WithEvents txtConcelhoNaturalidade As Telerik.Reporting.TextBox
    Friend WithEvents txtDistritoNaturalidade As Telerik.Reporting.TextBox
    Friend WithEvents txtEmailAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtEmailEE As Telerik.Reporting.TextBox
    Friend WithEvents picFoto As Telerik.Reporting.PictureBox
    Friend WithEvents txtFreguesiaNaturalidade As Telerik.Reporting.TextBox
    Friend WithEvents txtId As Telerik.Reporting.TextBox
    Friend WithEvents txtLocalidadeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtLocalidadeEE As Telerik.Reporting.TextBox
    Friend WithEvents txtNIFEE As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEE As Telerik.Reporting.TextBox
    Friend WithEvents txtNumProcesso As Telerik.Reporting.TextBox
    Friend WithEvents txtResidenciaAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtResidenciaEE As Telerik.Reporting.TextBox
    Friend WithEvents txtTelefoneAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTelefoneEE As Telerik.Reporting.TextBox
    Friend WithEvents txtTelemovelAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTelemovelEE As Telerik.Reporting.TextBox
    Friend WithEvents txtTextoRodape As Telerik.Reporting.TextBox
    Friend WithEvents txtTituloObservacoes As Telerik.Reporting.TextBox
    Friend WithEvents txtTurmaAnterior As Telerik.Reporting.TextBox
    Friend WithEvents txtinstrumento As Telerik.Reporting.TextBox
End Class
