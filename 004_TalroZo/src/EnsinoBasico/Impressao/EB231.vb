' Builds the data source for the EB231 Telerik student report, either blank or filled for one
' student and school year. GetReport finds the enrolment from the student's year/class entries and
' loads the enrolment extras once. It passes the extras, the student record and the enrolment to
' five private builders, each filling one section: identity, guardian, father, mother and other
' data. The builders turn stored ids and codes into display text by loading lookup rows and
' reading them only when the row is not new. Absent or unmatched keys leave empty strings in the
' section.
Imports InovarDal.DALIDENT
Imports InovarDal.IdentOrmModel
Imports InovarDal.DALMISI
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Images
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Dates
Imports InovarDal

Namespace EnsinoBasico.Impressao
    Public Class EB231

        ''' <summary>
        ''' Gives the report a default-constructed Dados, so the layout renders with no student data
        ''' and no database access happens here.
        ''' </summary>
        Public Shared Function GetReportEmpty() As Telerik.Reporting.IReportDocument
            Dim dataSourceEmpty As New Relatorios.Alunos.EB231.Dados()
            Return New Relatorios.Alunos.EB231(dataSourceEmpty)
        End Function

        ''' <summary>
        ''' Collects every report section for one student. The sections are filled in initializer
        ''' order, and each builder opens its own service instances.
        ''' </summary>
        Public Shared Function GetReport(idAluno As Integer, anoLetivo As Integer) As Telerik.Reporting.IReportDocument

            Dim _matriculaService As New MatriculaService()
            Dim _alunoService As New AlunoService()

            ' Aluno
            Dim aluno As New DALIDENT.IdentAluno(idAluno)

            ' Matricula
            Dim listAnoTurmaAluno = _alunoService.DaAnoTurmaAluno(idAluno, anoLetivo)
            ' Stays 0 when the student has no year/class entry, and 0 is then the year passed to
            ' the enrolment lookup.
            Dim anoAluno As Integer = 0
            ' Each entry is a "#"-separated string whose third field holds the year. The loop
            ' keeps the value from the last entry, so with several entries only the final one
            ' decides the enrolment.
            For Each anoTurma As String In listAnoTurmaAluno
                Dim ano() = anoTurma.Split("#")
                ' Example: "A#B#7" splits into three parts and anoAluno becomes 7. The
                ' string-to-Integer conversion throws if the field is not numeric, and an entry
                ' with fewer than three fields throws IndexOutOfRangeException.
                anoAluno = ano(2)
            Next
            ' The enrolment id comes from the year parsed above, not from anoLetivo. anoLetivo is
            ' used only to query the entries and to label the report.
            Dim idMatricula As Integer = _matriculaService.DaIDMatriculaAluno(idAluno, anoAluno)
            Dim matricula As New Matricula(idMatricula)

            ' The same extras object is shared by the identity section (ViveComPais) and the
            ' other-data section, so it is loaded once here.
            Dim _matriculaDadosExtra = MatriculaDadosExtraService.GetMatriculaDadosExtraOrNew_Regular(idMatricula)

            Dim dataSource As Relatorios.Alunos.EB231.Dados = New Relatorios.Alunos.EB231.Dados() With {
                .AnoLetivo = anoLetivo.ToStringAnoLectivo(),
                .Aluno = GetIdentificacaoAluno(aluno, matricula.Pk_Matricula, matricula.Fk_Turma, _matriculaDadosExtra),
                .EE = GetEncarregadoEducacao(matricula),
                .Filiacao1 = GetFiliacaoPai(aluno),
                .Filiacao2 = GetFiliacaoMae(aluno),
                .OutrosDados = GetOutrosDados(aluno, _matriculaDadosExtra, matricula.Pk_Matricula)
            }

            Return New Relatorios.Alunos.EB231(dataSource)

        End Function

        ''' <summary>
        ''' Builds the student identity section. The document, nationality, residence and birthplace
        ''' fields each default to an empty string and are filled only when their source value
        ''' resolves.
        ''' </summary>
        Private Shared Function GetIdentificacaoAluno(aluno As IdentAluno, idMatricula As Integer, idTurma As Integer, matriculaDadosExtra As MatriculaDadosExtra) As Relatorios.Alunos.EB231.Dados.IdentificacaoAluno

            Dim _utilService As New UtilService
            Dim _turmaService As New TurmaService

            ' Any value other than "M", including an empty or missing one, prints as "Feminino".
            Dim sexo = If(aluno.Sexo = "M", "Masculino", "Feminino")
            Dim nacionalidade As String = ""
            Dim paisNaturalidade As String = ""
            Dim NumeroBeneficiario = _utilService.TryGetValue(aluno.N_Benef, "")
            Dim NIF = _utilService.TryGetValue(aluno.NFiscal, "")
            Dim fieldDocIdent = ""
            Dim fieldDocIdentDe = ""
            Dim fieldValidade = ""
            ' The validity date is read independently of which document number is chosen below, so
            ' it may be shown beside either document.
            If aluno.ValidadeDocIdentHasValue Then
                fieldValidade = aluno.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
            End If
            ' Another identity document takes precedence over the Bi number. Its type name comes
            ' from Id_TipoDocIdent, while a Bi number always uses identification type 1.
            If _utilService.TryGetValue(aluno.OutroDocIdent, "") <> "" Then
                fieldDocIdent = aluno.OutroDocIdent
                fieldDocIdentDe = _utilService.DaTipoIdentificacao(aluno.Id_TipoDocIdent)
            ElseIf aluno.BiHasValue Then
                fieldDocIdent = aluno.Bi
                fieldDocIdentDe = _utilService.DaTipoIdentificacao(1)
            End If

            ' Lookup rows are loaded only when the id is set. A row that comes back new leaves the
            ' text empty.
            If aluno.Id_NacionalidadeHasValue Then
                Dim naciona As New Nacionalidade_Misi(aluno.Id_Nacionalidade)
                If Not naciona.IsNew Then
                    nacionalidade = naciona.Nacionalidade
                End If
            End If

            If aluno.Id_NaturalidadePaisHasValue Then
                Dim naciona1 As New Nacionalidade_Misi(aluno.Id_NaturalidadePais)
                If Not naciona1.IsNew Then
                    paisNaturalidade = naciona1.Nacionalidade
                End If
            End If

            ' Residência
            Dim residencia = aluno.Residencia
            ' Postal data is fetched by code, with "" passed when the student has none. The line
            ' is formatted as CP4-CP3 Localidade, e.g. "1000", "001", "Lisboa" gives "1000-001
            ' Lisboa".
            Dim dadosCP = _utilService.DaDadosCodigoPostal(_utilService.TryGetValue(aluno.Id_Codigo_Postal, ""))
            Dim codigoPostalLocalidade = String.Format("{0}-{1} {2}", dadosCP.CP4, dadosCP.CP3, dadosCP.Localidade)

            Dim freguesia = ""
            Dim distrito = ""
            Dim concelho = ""

            ' The residence parish id, or 0 when missing, is turned into a parish code. That code
            ' drives the parish, municipality and district lookups below.
            Dim _codigo As String = _utilService.DaCodFreguesia(_utilService.TryGetValue(aluno.Id_Freguesia_Residencia, 0))
            ' The prefixes of the parish code select the other levels. For code "123456", the
            ' first four characters "1234" go to the municipality lookup, the first two "12" go to
            ' the district lookup, and the full code goes to the parish lookup.
            Dim cod As String = Mid(_codigo, 1, 4)
            Dim codDist As String = Mid(_codigo, 1, 2)

            ' Each level is loaded independently, so one unmatched prefix blanks only that field
            ' and leaves the others intact.
            Dim municipioRes As New Concelhos_Misi(_utilService.DaIDConcelho(cod))
            Dim freguesiaRes As New Freguesias_Misi(_utilService.DaIDFreguesia(_codigo))
            Dim distritoRes As New Distritos_Misi(_utilService.DaIDDistrito(codDist))

            If Not municipioRes.IsNew Then
                concelho = municipioRes.Concelho
            End If
            If Not freguesiaRes.IsNew Then
                freguesia = freguesiaRes.Freguesia
            End If
            If Not distritoRes.IsNew Then
                distrito = distritoRes.Distrito
            End If

            'Identificação da Naturalidade
            Dim naturalFreguesia = ""
            Dim naturalMunicipio = ""
            Dim naturalDistrito = ""

            ' Birthplace follows the same prefix scheme as the residence: one parish code gives
            ' the parish, its first four characters the municipality and its first two the
            ' district.
            Dim codNat As String = _utilService.DaCodFreguesia(_utilService.TryGetValue(aluno.Id_Naturalidade, 0))
            Dim codcod As String = Mid(codNat, 1, 4)
            Dim codcodDist As String = Mid(codNat, 1, 2)

            Dim municipio As New Concelhos_Misi(_utilService.DaIDConcelho(codcod))
            Dim freguesia1 As New Freguesias_Misi(_utilService.DaIDFreguesia(codNat))
            Dim distrito1 As New Distritos_Misi(_utilService.DaIDDistrito(codcodDist))

            If Not municipio.IsNew Then
                naturalMunicipio = municipio.Concelho
            End If
            If Not freguesia1.IsNew Then
                naturalFreguesia = freguesia1.Freguesia
            End If
            If Not distrito1.IsNew Then
                naturalDistrito = distrito1.Distrito
            End If

            ' Numero and NumeroProcesso are both filled with the process number. Both phone values
            ' are always joined with ", ", so an empty one still leaves the separator in the text.
            Dim dadosAluno As New Relatorios.Alunos.EB231.Dados.IdentificacaoAluno() With {
                .Nome = aluno.Nome,
                .Numero = aluno.NumeroProcesso,
                .NumeroProcesso = aluno.NumeroProcesso,
                .Sexo = sexo,
                .DataNascimento = aluno.Nascimento,
                .Nacionalidade = nacionalidade,
                .PaisNaturalidade = paisNaturalidade,
                .Residencia = residencia,
                .CodigoPostalLocalidade = codigoPostalLocalidade,
                .Freguesia = freguesia,
                .Concelho = concelho,
                .Distrito = distrito,
                .NumeroBeneficiario = NumeroBeneficiario,
                .NIF = NIF,
                .NISS = _utilService.TryGetValue(aluno.SubsidioNumero, ""),
                .NumeroDocumentoIdentificacao = fieldDocIdent,
                .NumeroDocumentoIdentificacaoDe = fieldDocIdentDe,
                .ValidadeDocumentoIdentificacao = fieldValidade,
                .Email = aluno.Email,
                .Telefones = String.Join(", ", {aluno.Telemovel, aluno.TELEFONE1}),
                .Foto = New DALIMAGENS.Imagem(DALIMAGENS.Imagem.Columns.Fk_Aluno, aluno.Pk_IdentAluno).ImagemX.ToImage(),
                .AnoTurma = _turmaService.DaNomeTurmaParaImpressao(idTurma, idMatricula),
                .ViveComPais = matriculaDadosExtra.ViveComPais,
                .NaturalConcelho = naturalMunicipio,
                .NaturalDistrito = naturalDistrito,
                .NaturalFreguesia = naturalFreguesia
            }

            Return dadosAluno
        End Function

        ''' <summary>
        ''' Builds the guardian section from the guardian linked to the enrolment. When the
        ''' enrolment is new or has no guardian, every field keeps its initial empty string.
        ''' </summary>
        Private Shared Function GetEncarregadoEducacao(matricula As Matricula) As Relatorios.Alunos.EB231.Dados.EncarregadoEducacao
            Dim _utilService As New UtilService

            Dim nome As String = ""
            Dim grauParentesco As String = ""
            Dim paisNaturalidade As String = ""
            Dim nacionalidade As String = ""
            Dim formacaoAcademica As String = ""
            Dim profissao As String = ""
            Dim situacaoEmprego As String = ""
            Dim NIF As String = ""
            Dim residencia As String = ""
            Dim codigoPostalLocalidade As String = ""
            Dim concelho As String = ""
            Dim freguesia As String = ""
            Dim distrito As String = ""
            Dim numeroDocumentoIdentificacao As String = ""
            Dim numeroDocumentoIdentificacaoDe As String = ""
            Dim telemovel As String = ""
            Dim telefone As String = ""
            Dim email As String = ""
            Dim entidadeEmpregadora As String = ""
            Dim fieldValidade As String = ""

            ' Both conditions are required: a new enrolment record has no guardian to read, and
            ' without Fk_EncarregadoEducacao there is no id to pass to the service.
            If Not matricula.IsNew AndAlso matricula.Fk_EncarregadoEducacaoHasValue Then
                ' Name, contact and address fields come straight from the DTO. The postal line
                ' further down is also formatted from the DTO's own CP4, CP3 and Localidade, with
                ' no postal-code lookup.
                Dim enc As DTOEncEducacao = (New MatriculaService()).DaDadosEncarregadoEducacao(matricula.Fk_EncarregadoEducacao)

                nome = enc.Nome
                email = enc.Email
                residencia = enc.Residencia
                telemovel = enc.Telemovel
                telefone = enc.Telefone

                ' A NIF of 0 or less is treated as absent and leaves the field empty.
                If enc.Nif > 0 Then
                    NIF = enc.Nif.ToString()
                End If

                ' The document type name is looked up only when a document number exists, so a
                ' type id with no number prints nothing.
                If _utilService.TryGetValue(enc.DocIdent, "") <> "" Then
                    numeroDocumentoIdentificacao = enc.DocIdent
                    numeroDocumentoIdentificacaoDe = _utilService.DaTipoIdentificacao(enc.IdTipoDoc)
                End If

                ' Unlike the other lookups, the relationship row is loaded without a positive-id
                ' check. Only its IsNew state decides whether the text is used.
                Dim parentesco As New Parentesco_Misi(enc.Tipo)
                If Not parentesco.IsNew Then
                    grauParentesco = parentesco.Parentesco
                End If

                ' The naturalidade key is resolved through the nationality table, so this field
                ' shows a country name.
                If enc.Fk_Naturalidade > 0 Then
                    Dim pai As New Nacionalidade_Misi(enc.Fk_Naturalidade)
                    If Not pai.IsNew Then
                        paisNaturalidade = pai.Nacionalidade
                    End If
                End If

                If enc.Fk_Nacionalidade > 0 Then
                    Dim naciona As New Nacionalidade_Misi(enc.Fk_Nacionalidade)
                    If Not naciona.IsNew Then
                        nacionalidade = naciona.Nacionalidade
                    End If
                End If

                ' The guardian's professional-training key is resolved against the
                ' academic-training table.
                If enc.Fk_FormacaoProfissional > 0 Then
                    Dim formaAcademic As New FormacaoAcademica_Misi(enc.Fk_FormacaoProfissional)
                    If Not formaAcademic.IsNew Then
                        formacaoAcademica = formaAcademic.FormacaoAcademica
                    End If
                End If

                If enc.Fk_Profissao > 0 Then
                    Dim profiss As New Profissao_Misi(enc.Fk_Profissao)
                    If Not profiss.IsNew Then
                        profissao = profiss.Profissao
                    End If
                End If

                If enc.Fk_SituacaoEmprego > 0 Then
                    Dim situacao As New SituacaoEmprego_Misi(enc.Fk_SituacaoEmprego)
                    If Not situacao.IsNew Then
                        situacaoEmprego = situacao.SituacaoEmp
                    End If
                End If

                ' The concelho and distrito codes pass through the DaID* lookups; the freguesia id
                ' loads its row directly. A value of 0 or less skips the lookup.
                If enc.Fk_Concelho > 0 Then
                    Dim municipio As New Concelhos_Misi(_utilService.DaIDConcelho(enc.Fk_Concelho))
                    If Not municipio.IsNew Then
                        concelho = municipio.Concelho
                    End If
                End If

                If enc.Fk_Freguesia > 0 Then
                    Dim freguesia1 As New Freguesias_Misi(enc.Fk_Freguesia)
                    If Not freguesia1.IsNew Then
                        freguesia = freguesia1.Freguesia
                    End If
                End If

                If enc.Fk_Distrito > 0 Then
                    Dim distrito1 As New Distritos_Misi(_utilService.DaIDDistrito(enc.Fk_Distrito))
                    If Not distrito1.IsNew Then
                        distrito = distrito1.Distrito
                    End If
                End If

                'Localidade
                codigoPostalLocalidade = String.Format("{0}-{1} {2}", enc.CP4, enc.CP3, enc.Localidade)
                ' The validity date is printed only when present, in zero-padded day-month-year
                ' form.
                If enc.ValidadeDocIdent.HasValue Then
                    fieldValidade = enc.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
                End If
                entidadeEmpregadora = enc.EntidadeEmpregadora
            End If

            Dim encEduc As New Relatorios.Alunos.EB231.Dados.EncarregadoEducacao() With {
                .Nome = nome,
                .GrauParentesco = grauParentesco,
                .PaisNaturalidade = paisNaturalidade,
                .Nacionalidade = nacionalidade,
                .FormacaoAcademica = formacaoAcademica,
                .Profissao = profissao,
                .SituacaoEmprego = situacaoEmprego,
                .NIF = NIF,
                .Residencia = residencia,
                .CodigoPostalLocalidade = codigoPostalLocalidade,
                .Concelho = concelho,
                .Freguesia = freguesia,
                .Distrito = distrito,
                .NumeroDocumentoIdentificacao = numeroDocumentoIdentificacao,
                .NumeroDocumentoIdentificacaoDe = numeroDocumentoIdentificacaoDe,
                .Telefones = String.Join(", ", {telemovel, telefone}),
                .Email = email,
                .Emprego = entidadeEmpregadora,
                .ValidadeDocumentoIdentificacao = fieldValidade
            }

            Return encEduc
        End Function

        ''' <summary>
        ''' Builds the father's section. Nationality, education, profession and employment come from
        ''' keys on the student record. Validity, job role and work phone come from the separate
        ''' father filiation record.
        ''' </summary>
        Private Shared Function GetFiliacaoPai(aluno As IdentAluno) As Relatorios.Alunos.EB231.Dados.Filiacao
            Dim _utilService As New UtilService

            Dim paisNaturalidade As String = ""
            Dim nacionalidade As String = ""
            Dim formacaoAcademica As String = ""
            Dim profissao As String = ""
            Dim situacaoEmprego As String = ""
            ' A missing father NIF becomes an empty string instead of a null value.
            Dim NIF = _utilService.TryGetValue(aluno.NFiscalPAI, "")
            Dim fieldValidade As String = ""
            ' Both the birth-country key and the nationality key resolve through the nationality
            ' table, each only when its key is set.
            If aluno.Id_Naturalidade_PaiHasValue Then
                Dim Pais As New Nacionalidade_Misi(aluno.Id_Naturalidade_Pai)
                If Not Pais.IsNew Then
                    paisNaturalidade = Pais.Nacionalidade
                End If
            End If
            If aluno.Id_Nacionalidade_PaiHasValue Then
                Dim Pais As New Nacionalidade_Misi(aluno.Id_Nacionalidade_Pai)
                If Not Pais.IsNew Then
                    nacionalidade = Pais.Nacionalidade
                End If
            End If
            If aluno.Codigo_Nivel_PaiHasValue Then
                Dim escola As New FormacaoAcademica_Misi(aluno.Codigo_Nivel_Pai)
                If Not escola.IsNew Then
                    formacaoAcademica = escola.FormacaoAcademica
                End If
            End If
            If aluno.Codigo_Socio_PaiHasValue Then
                Dim prof As New Profissao_Misi(aluno.Codigo_Socio_Pai)
                If Not prof.IsNew Then
                    profissao = prof.Profissao
                End If
            End If
            If aluno.Id_SituacaoEmp_PaiHasValue Then
                Dim situaEmp As New SituacaoEmprego_Misi(aluno.Id_SituacaoEmp_Pai)
                If Not situaEmp.IsNew Then
                    situacaoEmprego = situaEmp.SituacaoEmp
                End If
            End If

            ' The OrNew call is assumed to yield an object even when no filiation row exists, and
            ' its fields are read below without a null check.
            Dim filiacaoPai = FiliacaoService.GetFiliacaoPaiOrNew(aluno.Pk_IdentAluno)
            If filiacaoPai.ValidadeDocIdent.HasValue Then
                fieldValidade = filiacaoPai.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
            End If

            ' The document number is taken as stored, but its type name is always looked up from
            ' IdTipoDocPai, with no check that a number exists. The father's phones pair
            ' Telemovel_Pai with TELEFONE2.
            Dim dadosPai As New Relatorios.Alunos.EB231.Dados.Filiacao() With {
                .Nome = aluno.Pai,
                .Email = aluno.Email_Pai,
                .NIF = NIF,
                .PaisNaturalidade = paisNaturalidade,
                .Nacionalidade = nacionalidade,
                .FormacaoAcademica = formacaoAcademica,
                .Profissao = profissao,
                .SituacaoEmprego = situacaoEmprego,
                .NumeroDocumentoIdentificacao = aluno.DocIdent_Pai,
                .NumeroDocumentoIdentificacaoDe = _utilService.DaTipoIdentificacao(aluno.IdTipoDocPai),
                .TelefonesPessoais = String.Join(", ", {aluno.Telemovel_Pai, aluno.TELEFONE2}),
                .Funcao = filiacaoPai.Funcao,
                .LocalTrabalho = aluno.EntidadeEmpregadoraPai,
                .TelefoneLocalTrabalho = filiacaoPai.TelefoneLocalTrabalho,
                .ValidadeDocumentoIdentificacao = fieldValidade
            }

            Return dadosPai
        End Function

        ''' <summary>
        ''' Mirrors GetFiliacaoPai using the mother's fields. Her landline is TELEFONE3 and her
        ''' filiation record comes from GetFiliacaoMaeOrNew.
        ''' </summary>
        Private Shared Function GetFiliacaoMae(aluno As IdentAluno) As Relatorios.Alunos.EB231.Dados.Filiacao
            Dim _utilService As New UtilService

            Dim paisNaturalidade As String = ""
            Dim nacionalidade As String = ""
            Dim formacaoAcademica As String = ""
            Dim profissao As String = ""
            Dim situacaoEmprego As String = ""
            ' A missing mother NIF becomes an empty string.
            Dim NIF = _utilService.TryGetValue(aluno.NFiscalMAE, "")
            Dim fieldValidade As String = ""

            If aluno.Id_Naturalidade_MaeHasValue Then
                Dim Pais As New Nacionalidade_Misi(aluno.Id_Naturalidade_Mae)
                If Not Pais.IsNew Then
                    paisNaturalidade = Pais.Nacionalidade
                End If
            End If
            If aluno.Id_Nacionalidade_MaeHasValue Then
                Dim Pais As New Nacionalidade_Misi(aluno.Id_Nacionalidade_Mae)
                If Not Pais.IsNew Then
                    nacionalidade = Pais.Nacionalidade
                End If
            End If
            If aluno.Codigo_Nivel_MaeHasValue Then
                Dim escola As New FormacaoAcademica_Misi(aluno.Codigo_Nivel_Mae)
                If Not escola.IsNew Then
                    formacaoAcademica = escola.FormacaoAcademica
                End If
            End If
            If aluno.Codigo_Socio_MaeHasValue Then
                Dim prof As New Profissao_Misi(aluno.Codigo_Socio_Mae)
                If Not prof.IsNew Then
                    profissao = prof.Profissao
                End If
            End If
            If aluno.Id_SituacaoEmp_MaeHasValue Then
                Dim situaEmp As New SituacaoEmprego_Misi(aluno.Id_SituacaoEmp_Mae)
                If Not situaEmp.IsNew Then
                    situacaoEmprego = situaEmp.SituacaoEmp
                End If
            End If

            ' Supplies the mother's document validity, job role and work phone. All other fields
            ' come from the student record.
            Dim filiacaoMae = FiliacaoService.GetFiliacaoMaeOrNew(aluno.Pk_IdentAluno)

            If filiacaoMae.ValidadeDocIdent.HasValue Then
                fieldValidade = filiacaoMae.ValidadeDocIdent.To_ddmmyyyy_ZeroPadded
            End If

            ' As in the father's section, the type name is looked up from IdTipoDocMae whether or
            ' not DocIdent_Mae holds a value.
            Dim dadosMae As New Relatorios.Alunos.EB231.Dados.Filiacao() With {
                .Nome = aluno.Mae,
                .Email = aluno.Email_Mae,
                .NIF = NIF,
                .PaisNaturalidade = paisNaturalidade,
                .Nacionalidade = nacionalidade,
                .FormacaoAcademica = formacaoAcademica,
                .Profissao = profissao,
                .SituacaoEmprego = situacaoEmprego,
                .NumeroDocumentoIdentificacao = aluno.DocIdent_Mae,
                .NumeroDocumentoIdentificacaoDe = _utilService.DaTipoIdentificacao(aluno.IdTipoDocMae),
                .TelefonesPessoais = String.Join(", ", {aluno.Telemovel_Mae, aluno.TELEFONE3}),
                .Funcao = filiacaoMae.Funcao,
                .LocalTrabalho = aluno.EntidadeEmpregadoraMae,
                .TelefoneLocalTrabalho = filiacaoMae.TelefoneLocalTrabalho,
                .ValidadeDocumentoIdentificacao = fieldValidade
            }
            Return dadosMae
        End Function

        ''' <summary>
        ''' Builds the miscellaneous section, mostly as paired check-box flags. Each coded value
        ''' from the enrolment extras sets at most one flag of its group.
        ''' </summary>
        Private Shared Function GetOutrosDados(aluno As IdentAluno, matriculaDadosExtra As MatriculaDadosExtra, idMatricula As Integer) As Relatorios.Alunos.EB231.Dados.OutrosDadosAluno

            ' These four values are copied as stored. The check-box flags are set afterwards.
            Dim dados As Relatorios.Alunos.EB231.Dados.OutrosDadosAluno = New Relatorios.Alunos.EB231.Dados.OutrosDadosAluno() With {
                .EscolaFrequentouAnoAnterior = matriculaDadosExtra.EscolaFrequentouAnoAnterior,
                .InicioViagem = matriculaDadosExtra.InicioViagem,
                .Motorista = matriculaDadosExtra.Motorista,
                .NivelAnterior = matriculaDadosExtra.NivelAnterior
            }

            ' Value 1 sets the first option, 2 the second and 0 the "no" option. Any other value,
            ' or no value, sets none of them.
            If matriculaDadosExtra.TransportePrivado.HasValue Then
                Select Case matriculaDadosExtra.TransportePrivado
                    Case 1
                        dados.TransportePrivado_1 = True
                    Case 2
                        dados.TransportePrivado_2 = True
                    Case 0
                        dados.TransportePrivado_Nao = True
                End Select
            End If

            ' Only codes 1 (semi-internal) and 2 (external) are mapped. Any other code leaves both
            ' flags unset.
            If matriculaDadosExtra.TipoInscricaoAluno.HasValue Then
                Select Case matriculaDadosExtra.TipoInscricaoAluno
                    Case 1
                        dados.InscritoComoAluno_SemiInterno = True
                    Case 2
                        dados.InscritoComoAluno_Externo = True
                End Select
            End If

            ' Codes 1, 2 and 3 set monthly, quarterly and yearly payment. Other codes set nothing.
            If matriculaDadosExtra.OpcaoPagamento.HasValue Then
                Select Case matriculaDadosExtra.OpcaoPagamento
                    Case 1
                        dados.OpcaoPagamento_Mensal = True
                    Case 2
                        dados.OpcaoPagamento_Trimestral = True
                    Case 3
                        dados.OpcaoPagamento_Anual = True
                End Select
            End If

            ' When the value is known, exactly one of the two flags is True. When it is unknown,
            ' neither flag is assigned.
            If aluno.FilhoAntigoAlunoHasValue Then
                dados.FilhoAntigoAluno_Sim = aluno.FilhoAntigoAluno
                dados.FilhoAntigoAluno_Nao = Not aluno.FilhoAntigoAluno
            End If

            ' The sibling count comes from a shared AlunoService method keyed by the student id,
            ' not by the enrolment.
            dados.TemIrmaosColegio_Numeros = AlunoService.GetTotalIrmaos(aluno.Pk_IdentAluno)

            ' This is checked per enrolment and always sets both flags, one True and one False,
            ' since the check returns a plain Boolean.
            Dim temReligiaoMoral As Boolean = (New MatriculaService()).VerificarMatriculaTemMoral(idMatricula)
            dados.ReligiaoMoral_Sim = temReligiaoMoral
            dados.ReligiaoMoral_Nao = Not temReligiaoMoral

            Return dados
        End Function


    End Class
End Namespace
