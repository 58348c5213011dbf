Partial Class EBBM00
    Inherits Telerik.Reporting.Report

    'NOTE: The following procedure is required by the telerik Reporting Designer
    'It can be modified using the telerik Reporting Designer.
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtAcompanhado = New Telerik.Reporting.TextBox()
        Me.txtAnoAnterior = New Telerik.Reporting.TextBox()
        Me.txtAnoEscolaridadeIrmao = New Telerik.Reporting.TextBox()
        Me.txtAnoLectivo = New Telerik.Reporting.TextBox()
        Me.txtAnoLectivoSeguinte = New Telerik.Reporting.TextBox()
        Me.txtAnoSeguinte = New Telerik.Reporting.TextBox()
        Me.txtCodigoPostal = New Telerik.Reporting.TextBox()
        Me.txtComentario = New Telerik.Reporting.TextBox()
        Me.txtCurso10Ano1 = New Telerik.Reporting.TextBox()
        Me.txtDataNascimento = New Telerik.Reporting.TextBox()
        Me.txtDataNascimentoEE = New Telerik.Reporting.TextBox()
        Me.txtDataValidade = New Telerik.Reporting.TextBox()
        Me.txtDataValidadeAct = New Telerik.Reporting.TextBox()
        Me.txtDisciplina1 = New Telerik.Reporting.TextBox()
        Me.txtDisciplina2 = New Telerik.Reporting.TextBox()
        Me.txtDisciplina3 = New Telerik.Reporting.TextBox()
        Me.txtEmail = New Telerik.Reporting.TextBox()
        Me.txtEmailAlunoAct = New Telerik.Reporting.TextBox()
        Me.txtEmailEE = New Telerik.Reporting.TextBox()
        Me.txtEnquadramentoEE = New Telerik.Reporting.TextBox()
        Me.txtEscolaIrmao = New Telerik.Reporting.TextBox()
        Me.picFoto = New Telerik.Reporting.PictureBox()
        Me.txtFuros = New Telerik.Reporting.TextBox()
        Me.txtHoraAlmoco = New Telerik.Reporting.TextBox()
        Me.txtHoraAlmocoQuarta = New Telerik.Reporting.TextBox()
        Me.txtHoraAlmocoQuinta = New Telerik.Reporting.TextBox()
        Me.txtHoraAlmocoSabado = New Telerik.Reporting.TextBox()
        Me.txtHoraAlmocoSegunda = New Telerik.Reporting.TextBox()
        Me.txtHoraAlmocoSexta = New Telerik.Reporting.TextBox()
        Me.txtHoraAlmocoTerca = New Telerik.Reporting.TextBox()
        Me.txtId = New Telerik.Reporting.TextBox()
        Me.txtIdadeIrmao = New Telerik.Reporting.TextBox()
        Me.txtIntervalos = New Telerik.Reporting.TextBox()
        Me.txtLEI = New Telerik.Reporting.TextBox()
        Me.txtLEII = New Telerik.Reporting.TextBox()
        Me.txtLinguaEstrangeira10Ano = New Telerik.Reporting.TextBox()
        Me.txtLivre = New Telerik.Reporting.TextBox()
        Me.txtMoradaEE = New Telerik.Reporting.TextBox()
        Me.txtNIF = New Telerik.Reporting.TextBox()
        Me.txtNISS = New Telerik.Reporting.TextBox()
        Me.txtNISSEE = New Telerik.Reporting.TextBox()
        Me.txtNRSigo = New Telerik.Reporting.TextBox()
        Me.txtNaturalidade = New Telerik.Reporting.TextBox()
        Me.txtNifEE = New Telerik.Reporting.TextBox()
        Me.txtNomeAluno = New Telerik.Reporting.TextBox()
        Me.txtNomeEE = New Telerik.Reporting.TextBox()
        Me.txtNomeEscola1 = New Telerik.Reporting.TextBox()
        Me.txtNomeEscola2 = New Telerik.Reporting.TextBox()
        Me.txtNomeEscola3 = New Telerik.Reporting.TextBox()
        Me.txtNomeEscola4 = New Telerik.Reporting.TextBox()
        Me.txtNomeEscola5 = New Telerik.Reporting.TextBox()
        Me.txtNomeIrmao = New Telerik.Reporting.TextBox()
        Me.txtNomeMae = New Telerik.Reporting.TextBox()
        Me.txtNomeOutraConfissao = New Telerik.Reporting.TextBox()
        Me.txtNomePai = New Telerik.Reporting.TextBox()
        Me.txtNumBI = New Telerik.Reporting.TextBox()
        Me.txtNumBIAct = New Telerik.Reporting.TextBox()
        Me.txtNumProcesso = New Telerik.Reporting.TextBox()
        Me.txtNumeroDocumentoIdentificacaoEE = New Telerik.Reporting.TextBox()
        Me.txtObservacoes = New Telerik.Reporting.TextBox()
        Me.txtObservacoesDisSec = New Telerik.Reporting.TextBox()
        Me.txtOfertaEscola1 = New Telerik.Reporting.TextBox()
        Me.txtParentesco = New Telerik.Reporting.TextBox()
        Me.txtResidenciaAluno = New Telerik.Reporting.TextBox()
        Me.txtResidenciaAlunoAct = New Telerik.Reporting.TextBox()
        Me.txtSNSEE = New Telerik.Reporting.TextBox()
        Me.txtTelefoneAluno = New Telerik.Reporting.TextBox()
        Me.txtTelefoneAtualizacaoDadosAluno = New Telerik.Reporting.TextBox()
        Me.txtTelefoneEE = New Telerik.Reporting.TextBox()
        Me.txtTelemovelAluno = New Telerik.Reporting.TextBox()
        Me.txtTelemovelAtualizacaoDadosAluno = New Telerik.Reporting.TextBox()
        Me.txtTextoRodape = New Telerik.Reporting.TextBox()
        Me.txtTipoDocumentoIdentificacaoEE = New Telerik.Reporting.TextBox()
        Me.txtTituloDT = New Telerik.Reporting.TextBox()
        Me.txtTituloExtra = New Telerik.Reporting.TextBox()
        Me.txtTituloObservacoes = New Telerik.Reporting.TextBox()
        Me.txtTituloTextoRodape = New Telerik.Reporting.TextBox()
        Me.txtTurmaAnterior = New Telerik.Reporting.TextBox()
        Me.txtUltimoTempo = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'txtAcompanhado
        '
        Me.txtAcompanhado.Name = "txtAcompanhado"
        Me.txtAcompanhado.Value = "= Fields.Acompanhado"
        '
        'txtAnoAnterior
        '
        Me.txtAnoAnterior.Name = "txtAnoAnterior"
        Me.txtAnoAnterior.Value = "= Fields.AnoAnterior"
        '
        'txtAnoEscolaridadeIrmao
        '
        Me.txtAnoEscolaridadeIrmao.Name = "txtAnoEscolaridadeIrmao"
        Me.txtAnoEscolaridadeIrmao.Value = "= Fields.AnoEscolaridadeIrmao"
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
        'txtAnoSeguinte
        '
        Me.txtAnoSeguinte.Name = "txtAnoSeguinte"
        Me.txtAnoSeguinte.Value = "= Fields.AnoSeguinte"
        '
        'txtCodigoPostal
        '
        Me.txtCodigoPostal.Name = "txtCodigoPostal"
        Me.txtCodigoPostal.Value = "= Fields.CodigoPostal"
        '
        'txtComentario
        '
        Me.txtComentario.Name = "txtComentario"
        Me.txtComentario.Value = "= Fields.Comentario"
        '
        'txtCurso10Ano1
        '
        Me.txtCurso10Ano1.Name = "txtCurso10Ano1"
        Me.txtCurso10Ano1.Value = "= Fields.Curso10Ano1"
        '
        'txtDataNascimento
        '
        Me.txtDataNascimento.Name = "txtDataNascimento"
        Me.txtDataNascimento.Value = "= Fields.DataNascimento"
        '
        'txtDataNascimentoEE
        '
        Me.txtDataNascimentoEE.Name = "txtDataNascimentoEE"
        Me.txtDataNascimentoEE.Value = "= Fields.DataNascimentoEE"
        '
        'txtDataValidade
        '
        Me.txtDataValidade.Name = "txtDataValidade"
        Me.txtDataValidade.Value = "= Fields.DataValidade"
        '
        'txtDataValidadeAct
        '
        Me.txtDataValidadeAct.Name = "txtDataValidadeAct"
        Me.txtDataValidadeAct.Value = "= Fields.DataValidadeAct"
        '
        'txtDisciplina1
        '
        Me.txtDisciplina1.Name = "txtDisciplina1"
        Me.txtDisciplina1.Value = "= Fields.Disciplina1"
        '
        'txtDisciplina2
        '
        Me.txtDisciplina2.Name = "txtDisciplina2"
        Me.txtDisciplina2.Value = "= Fields.Disciplina2"
        '
        'txtDisciplina3
        '
        Me.txtDisciplina3.Name = "txtDisciplina3"
        Me.txtDisciplina3.Value = "= Fields.Disciplina3"
        '
        'txtEmail
        '
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Value = "= Fields.Email"
        '
        'txtEmailAlunoAct
        '
        Me.txtEmailAlunoAct.Name = "txtEmailAlunoAct"
        Me.txtEmailAlunoAct.Value = "= Fields.EmailAlunoAct"
        '
        'txtEmailEE
        '
        Me.txtEmailEE.Name = "txtEmailEE"
        Me.txtEmailEE.Value = "= Fields.EmailEE"
        '
        'txtEnquadramentoEE
        '
        Me.txtEnquadramentoEE.Name = "txtEnquadramentoEE"
        Me.txtEnquadramentoEE.Value = "= Fields.EnquadramentoEE"
        '
        'txtEscolaIrmao
        '
        Me.txtEscolaIrmao.Name = "txtEscolaIrmao"
        Me.txtEscolaIrmao.Value = "= Fields.EscolaIrmao"
        '
        'picFoto
        '
        Me.picFoto.Name = "picFoto"
        Me.picFoto.Value = "= Fields.Foto"
        '
        'txtFuros
        '
        Me.txtFuros.Name = "txtFuros"
        Me.txtFuros.Value = "= Fields.Furos"
        '
        'txtHoraAlmoco
        '
        Me.txtHoraAlmoco.Name = "txtHoraAlmoco"
        Me.txtHoraAlmoco.Value = "= Fields.HoraAlmoco"
        '
        'txtHoraAlmocoQuarta
        '
        Me.txtHoraAlmocoQuarta.Name = "txtHoraAlmocoQuarta"
        Me.txtHoraAlmocoQuarta.Value = "= Fields.HoraAlmocoQuarta"
        '
        'txtHoraAlmocoQuinta
        '
        Me.txtHoraAlmocoQuinta.Name = "txtHoraAlmocoQuinta"
        Me.txtHoraAlmocoQuinta.Value = "= Fields.HoraAlmocoQuinta"
        '
        'txtHoraAlmocoSabado
        '
        Me.txtHoraAlmocoSabado.Name = "txtHoraAlmocoSabado"
        Me.txtHoraAlmocoSabado.Value = "= Fields.HoraAlmocoSabado"
        '
        'txtHoraAlmocoSegunda
        '
        Me.txtHoraAlmocoSegunda.Name = "txtHoraAlmocoSegunda"
        Me.txtHoraAlmocoSegunda.Value = "= Fields.HoraAlmocoSegunda"
        '
        'txtHoraAlmocoSexta
        '
        Me.txtHoraAlmocoSexta.Name = "txtHoraAlmocoSexta"
        Me.txtHoraAlmocoSexta.Value = "= Fields.HoraAlmocoSexta"
        '
        'txtHoraAlmocoTerca
        '
        Me.txtHoraAlmocoTerca.Name = "txtHoraAlmocoTerca"
        Me.txtHoraAlmocoTerca.Value = "= Fields.HoraAlmocoTerca"
        '
        'txtId
        '
        Me.txtId.Name = "txtId"
        Me.txtId.Value = "= Fields.Id"
        '
        'txtIdadeIrmao
        '
        Me.txtIdadeIrmao.Name = "txtIdadeIrmao"
        Me.txtIdadeIrmao.Value = "= Fields.IdadeIrmao"
        '
        'txtIntervalos
        '
        Me.txtIntervalos.Name = "txtIntervalos"
        Me.txtIntervalos.Value = "= Fields.Intervalos"
        '
        'txtLEI
        '
        Me.txtLEI.Name = "txtLEI"
        Me.txtLEI.Value = "= Fields.LEI"
        '
        'txtLEII
        '
        Me.txtLEII.Name = "txtLEII"
        Me.txtLEII.Value = "= Fields.LEII"
        '
        'txtLinguaEstrangeira10Ano
        '
        Me.txtLinguaEstrangeira10Ano.Name = "txtLinguaEstrangeira10Ano"
        Me.txtLinguaEstrangeira10Ano.Value = "= Fields.LinguaEstrangeira10Ano"
        '
        'txtLivre
        '
        Me.txtLivre.Name = "txtLivre"
        Me.txtLivre.Value = "= Fields.Livre"
        '
        'txtMoradaEE
        '
        Me.txtMoradaEE.Name = "txtMoradaEE"
        Me.txtMoradaEE.Value = "= Fields.MoradaEE"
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
        'txtNISSEE
        '
        Me.txtNISSEE.Name = "txtNISSEE"
        Me.txtNISSEE.Value = "= Fields.NISSEE"
        '
        'txtNRSigo
        '
        Me.txtNRSigo.Name = "txtNRSigo"
        Me.txtNRSigo.Value = "= Fields.NRSigo"
        '
        'txtNaturalidade
        '
        Me.txtNaturalidade.Name = "txtNaturalidade"
        Me.txtNaturalidade.Value = "= Fields.Naturalidade"
        '
        'txtNifEE
        '
        Me.txtNifEE.Name = "txtNifEE"
        Me.txtNifEE.Value = "= Fields.NifEE"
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
        'txtNomeEscola1
        '
        Me.txtNomeEscola1.Name = "txtNomeEscola1"
        Me.txtNomeEscola1.Value = "= Fields.NomeEscola1"
        '
        'txtNomeEscola2
        '
        Me.txtNomeEscola2.Name = "txtNomeEscola2"
        Me.txtNomeEscola2.Value = "= Fields.NomeEscola2"
        '
        'txtNomeEscola3
        '
        Me.txtNomeEscola3.Name = "txtNomeEscola3"
        Me.txtNomeEscola3.Value = "= Fields.NomeEscola3"
        '
        'txtNomeEscola4
        '
        Me.txtNomeEscola4.Name = "txtNomeEscola4"
        Me.txtNomeEscola4.Value = "= Fields.NomeEscola4"
        '
        'txtNomeEscola5
        '
        Me.txtNomeEscola5.Name = "txtNomeEscola5"
        Me.txtNomeEscola5.Value = "= Fields.NomeEscola5"
        '
        'txtNomeIrmao
        '
        Me.txtNomeIrmao.Name = "txtNomeIrmao"
        Me.txtNomeIrmao.Value = "= Fields.NomeIrmao"
        '
        'txtNomeMae
        '
        Me.txtNomeMae.Name = "txtNomeMae"
        Me.txtNomeMae.Value = "= Fields.NomeMae"
        '
        'txtNomeOutraConfissao
        '
        Me.txtNomeOutraConfissao.Name = "txtNomeOutraConfissao"
        Me.txtNomeOutraConfissao.Value = "= Fields.NomeOutraConfissao"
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
        'txtNumBIAct
        '
        Me.txtNumBIAct.Name = "txtNumBIAct"
        Me.txtNumBIAct.Value = "= Fields.NumBIAct"
        '
        'txtNumProcesso
        '
        Me.txtNumProcesso.Name = "txtNumProcesso"
        Me.txtNumProcesso.Value = "= Fields.NumProcesso"
        '
        'txtNumeroDocumentoIdentificacaoEE
        '
        Me.txtNumeroDocumentoIdentificacaoEE.Name = "txtNumeroDocumentoIdentificacaoEE"
        Me.txtNumeroDocumentoIdentificacaoEE.Value = "= Fields.NumeroDocumentoIdentificacaoEE"
        '
        'txtObservacoes
        '
        Me.txtObservacoes.Name = "txtObservacoes"
        Me.txtObservacoes.Value = "= Fields.Observacoes"
        '
        'txtObservacoesDisSec
        '
        Me.txtObservacoesDisSec.Name = "txtObservacoesDisSec"
        Me.txtObservacoesDisSec.Value = "= Fields.ObservacoesDisSec"
        '
        'txtOfertaEscola1
        '
        Me.txtOfertaEscola1.Name = "txtOfertaEscola1"
        Me.txtOfertaEscola1.Value = "= Fields.OfertaEscola1"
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
        'txtResidenciaAlunoAct
        '
        Me.txtResidenciaAlunoAct.Name = "txtResidenciaAlunoAct"
        Me.txtResidenciaAlunoAct.Value = "= Fields.ResidenciaAlunoAct"
        '
        'txtSNSEE
        '
        Me.txtSNSEE.Name = "txtSNSEE"
        Me.txtSNSEE.Value = "= Fields.SNSEE"
        '
        'txtTelefoneAluno
        '
        Me.txtTelefoneAluno.Name = "txtTelefoneAluno"
        Me.txtTelefoneAluno.Value = "= Fields.TelefoneAluno"
        '
        'txtTelefoneAtualizacaoDadosAluno
        '
        Me.txtTelefoneAtualizacaoDadosAluno.Name = "txtTelefoneAtualizacaoDadosAluno"
        Me.txtTelefoneAtualizacaoDadosAluno.Value = "= Fields.TelefoneAtualizacaoDadosAluno"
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
        'txtTelemovelAtualizacaoDadosAluno
        '
        Me.txtTelemovelAtualizacaoDadosAluno.Name = "txtTelemovelAtualizacaoDadosAluno"
        Me.txtTelemovelAtualizacaoDadosAluno.Value = "= Fields.TelemovelAtualizacaoDadosAluno"
        '
        'txtTextoRodape
        '
        Me.txtTextoRodape.Name = "txtTextoRodape"
        Me.txtTextoRodape.Value = "= Fields.TextoRodape"
        '
        'txtTipoDocumentoIdentificacaoEE
        '
        Me.txtTipoDocumentoIdentificacaoEE.Name = "txtTipoDocumentoIdentificacaoEE"
        Me.txtTipoDocumentoIdentificacaoEE.Value = "= Fields.TipoDocumentoIdentificacaoEE"
        '
        'txtTituloDT
        '
        Me.txtTituloDT.Name = "txtTituloDT"
        Me.txtTituloDT.Value = "= Fields.TituloDT"
        '
        'txtTituloExtra
        '
        Me.txtTituloExtra.Name = "txtTituloExtra"
        Me.txtTituloExtra.Value = "= Fields.TituloExtra"
        '
        'txtTituloObservacoes
        '
        Me.txtTituloObservacoes.Name = "txtTituloObservacoes"
        Me.txtTituloObservacoes.Value = "= Fields.TituloObservacoes"
        '
        'txtTituloTextoRodape
        '
        Me.txtTituloTextoRodape.Name = "txtTituloTextoRodape"
        Me.txtTituloTextoRodape.Value = "= Fields.TituloTextoRodape"
        '
        'txtTurmaAnterior
        '
        Me.txtTurmaAnterior.Name = "txtTurmaAnterior"
        Me.txtTurmaAnterior.Value = "= Fields.TurmaAnterior"
        '
        'txtUltimoTempo
        '
        Me.txtUltimoTempo.Name = "txtUltimoTempo"
        Me.txtUltimoTempo.Value = "= Fields.UltimoTempo"
        '
        'detail
        '
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtAcompanhado, Me.txtAnoAnterior, Me.txtAnoEscolaridadeIrmao, Me.txtAnoLectivo, Me.txtAnoLectivoSeguinte, Me.txtAnoSeguinte, Me.txtCodigoPostal, Me.txtComentario, Me.txtCurso10Ano1, Me.txtDataNascimento, Me.txtDataNascimentoEE, Me.txtDataValidade, Me.txtDataValidadeAct, Me.txtDisciplina1, Me.txtDisciplina2, Me.txtDisciplina3, Me.txtEmail, Me.txtEmailAlunoAct, Me.txtEmailEE, Me.txtEnquadramentoEE, Me.txtEscolaIrmao, Me.picFoto, Me.txtFuros, Me.txtHoraAlmoco, Me.txtHoraAlmocoQuarta, Me.txtHoraAlmocoQuinta, Me.txtHoraAlmocoSabado, Me.txtHoraAlmocoSegunda, Me.txtHoraAlmocoSexta, Me.txtHoraAlmocoTerca, Me.txtId, Me.txtIdadeIrmao, Me.txtIntervalos, Me.txtLEI, Me.txtLEII, Me.txtLinguaEstrangeira10Ano, Me.txtLivre, Me.txtMoradaEE, Me.txtNIF, Me.txtNISS, Me.txtNISSEE, Me.txtNRSigo, Me.txtNaturalidade, Me.txtNifEE, Me.txtNomeAluno, Me.txtNomeEE, Me.txtNomeEscola1, Me.txtNomeEscola2, Me.txtNomeEscola3, Me.txtNomeEscola4, Me.txtNomeEscola5, Me.txtNomeIrmao, Me.txtNomeMae, Me.txtNomeOutraConfissao, Me.txtNomePai, Me.txtNumBI, Me.txtNumBIAct, Me.txtNumProcesso, Me.txtNumeroDocumentoIdentificacaoEE, Me.txtObservacoes, Me.txtObservacoesDisSec, Me.txtOfertaEscola1, Me.txtParentesco, Me.txtResidenciaAluno, Me.txtResidenciaAlunoAct, Me.txtSNSEE, Me.txtTelefoneAluno, Me.txtTelefoneAtualizacaoDadosAluno, Me.txtTelefoneEE, Me.txtTelemovelAluno, Me.txtTelemovelAtualizacaoDadosAluno, Me.txtTextoRodape, Me.txtTipoDocumentoIdentificacaoEE, Me.txtTituloDT, Me.txtTituloExtra, Me.txtTituloObservacoes, Me.txtTituloTextoRodape, Me.txtTurmaAnterior, Me.txtUltimoTempo})
        Me.detail.Name = "detail"
        '
        'EBBM00
        '
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.detail})
        Me.Name = "EBBM00"
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtAcompanhado As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoAnterior As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoEscolaridadeIrmao As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLectivo As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoLectivoSeguinte As Telerik.Reporting.TextBox
    Friend WithEvents txtAnoSeguinte As Telerik.Reporting.TextBox
    Friend WithEvents txtCodigoPostal As Telerik.Reporting.TextBox
    Friend WithEvents txtComentario As Telerik.Reporting.TextBox
    Friend WithEvents txtCurso10Ano1 As Telerik.Reporting.TextBox
    Friend WithEvents txtDataNascimento As Telerik.Reporting.TextBox
    Friend WithEvents txtDataNascimentoEE As Telerik.Reporting.TextBox
    Friend WithEvents txtDataValidade As Telerik.Reporting.TextBox
    Friend WithEvents txtDataValidadeAct As Telerik.Reporting.TextBox
    Friend WithEvents txtDisciplina1 As Telerik.Reporting.TextBox
    Friend WithEvents txtDisciplina2 As Telerik.Reporting.TextBox
    Friend WithEvents txtDisciplina3 As Telerik.Reporting.TextBox
    Friend WithEvents txtEmail As Telerik.Reporting.TextBox
    Friend WithEvents txtEmailAlunoAct As Telerik.Reporting.TextBox
    Friend WithEvents txtEmailEE As Telerik.Reporting.TextBox
    Friend WithEvents txtEnquadramentoEE As Telerik.Reporting.TextBox
    Friend WithEvents txtEscolaIrmao As Telerik.Reporting.TextBox
    Friend WithEvents picFoto As Telerik.Reporting.PictureBox
    Friend WithEvents txtFuros As Telerik.Reporting.TextBox
    Friend WithEvents txtHoraAlmoco As Telerik.Reporting.TextBox
    Friend WithEvents txtHoraAlmocoQuarta As Telerik.Reporting.TextBox
    Friend WithEvents txtHoraAlmocoQuinta As Telerik.Reporting.TextBox
    Friend WithEvents txtHoraAlmocoSabado As Telerik.Reporting.TextBox
    Friend WithEvents txtHoraAlmocoSegunda As Telerik.Reporting.TextBox
    Friend WithEvents txtHoraAlmocoSexta As Telerik.Reporting.TextBox
    Friend WithEvents txtHoraAlmocoTerca As Telerik.Reporting.TextBox
    Friend WithEvents txtId As Telerik.Reporting.TextBox
    Friend WithEvents txtIdadeIrmao As Telerik.Reporting.TextBox
    Friend WithEvents txtIntervalos As Telerik.Reporting.TextBox
    Friend WithEvents txtLEI As Telerik.Reporting.TextBox
    Friend WithEvents txtLEII As Telerik.Reporting.TextBox
    Friend WithEvents txtLinguaEstrangeira10Ano As Telerik.Reporting.TextBox
    Friend WithEvents txtLivre As Telerik.Reporting.TextBox
    Friend WithEvents txtMoradaEE As Telerik.Reporting.TextBox
    Friend WithEvents txtNIF As Telerik.Reporting.TextBox
    Friend WithEvents txtNISS As Telerik.Reporting.TextBox
    Friend WithEvents txtNISSEE As Telerik.Reporting.TextBox
    Friend WithEvents txtNRSigo As Telerik.Reporting.TextBox
    Friend WithEvents txtNaturalidade As Telerik.Reporting.TextBox
    Friend WithEvents txtNifEE As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEE As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEscola1 As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEscola2 As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEscola3 As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEscola4 As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeEscola5 As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeIrmao As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeMae As Telerik.Reporting.TextBox
    Friend WithEvents txtNomeOutraConfissao As Telerik.Reporting.TextBox
    Friend WithEvents txtNomePai As Telerik.Reporting.TextBox
    Friend WithEvents txtNumBI As Telerik.Reporting.TextBox
    Friend WithEvents txtNumBIAct As Telerik.Reporting.TextBox
    Friend WithEvents txtNumProcesso As Telerik.Reporting.TextBox
    Friend WithEvents txtNumeroDocumentoIdentificacaoEE As Telerik.Reporting.TextBox
    Friend WithEvents txtObservacoes As Telerik.Reporting.TextBox
    Friend WithEvents txtObservacoesDisSec As Telerik.Reporting.TextBox
    Friend WithEvents txtOfertaEscola1 As Telerik.Reporting.TextBox
    Friend WithEvents txtParentesco As Telerik.Reporting.TextBox
    Friend WithEvents txtResidenciaAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtResidenciaAlunoAct As Telerik.Reporting.TextBox
    Friend WithEvents txtSNSEE As Telerik.Reporting.TextBox
    Friend WithEvents txtTelefoneAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTelefoneAtualizacaoDadosAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTelefoneEE As Telerik.Reporting.TextBox
    Friend WithEvents txtTelemovelAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTelemovelAtualizacaoDadosAluno As Telerik.Reporting.TextBox
    Friend WithEvents txtTextoRodape As Telerik.Reporting.TextBox
    Friend WithEvents txtTipoDocumentoIdentificacaoEE As Telerik.Reporting.TextBox
    Friend WithEvents txtTituloDT As Telerik.Reporting.TextBox
    Friend WithEvents txtTituloExtra As Telerik.Reporting.TextBox
    Friend WithEvents txtTituloObservacoes As Telerik.Reporting.TextBox
    Friend WithEvents txtTituloTextoRodape As Telerik.Reporting.TextBox
    Friend WithEvents txtTurmaAnterior As Telerik.Reporting.TextBox
    Friend WithEvents txtUltimoTempo As Telerik.Reporting.TextBox
End Class
