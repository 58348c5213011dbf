' Writes an audit trail of edits to an employee record. It loads the stored record for the given
' key, compares each field with the matching value in the incoming DTOs, and for every difference
' calls SaveAlteracaoIdentificacao with a field label, the old value, the new value and the user
' name. Stored nulls are first turned into a default (0, False, an empty string or a formatted
' date) so they can be compared with the DTO values, and differing foreign keys are resolved to
' their display text before logging. Discount and dependant lists are walked row by row here,
' while service-time recovery and the remaining collections are handed to their own Check methods
' at the end. Because the old values come from the database, this has to run before the edited
' data is saved.
Imports InovarDal.DALPESSOAL
Imports MilaLia.Core.Extensions
Imports TalroZo.DALDTOs

Namespace Pessoal
Partial Public Class PessoalServiceNew

#Region "Update functions AuditLog"

#Region "Modificação/Checks"

    ''' <summary>
    ''' Compares the stored employee with the edited values and writes one audit entry per changed
    ''' field. It saves no employee data itself and returns nothing, so callers pass the same DTOs
    ''' they are about to persist.
    ''' </summary>
    Sub checkRegistarAlteracoesIdentificacao(ByVal FKPessoal As Integer,
                                             ByVal DTOIdentificacao As DTODadosFuncIdentificacao,
                                             ByVal DTOSituacao As DTODadosFuncSitProfissional,
                                             ByVal DTOFiscaisBancarios As DTODadosFuncFiscaisBancarios,
                                             ByVal DTODEscontos As List(Of DTOPessoalDescontos),
                                             ByVal DTODependestes As List(Of DTOPessoalDescendentes),
                                             ByVal DTOCessacao As DTODadosFuncCessacaoFuncoes,
                                             ByVal DTOHabilitacoes As List(Of DTOHabilitacoesPessoal),
                                             ByVal DTOEstagios As List(Of DTOEstagiosPessoal),
                                             ByVal DTOEscaloes As List(Of DTOEscaloesPessoal),
                                             ByVal DTOAcaoFormacao As List(Of DTOPessoalAccaoFormacao),
                                             ByVal DTOCargo As List(Of DTOPessoalCargos),
                                             ByVal DTOTSRecup As DTOPessoalTempoServRecuperacao,
                                             ByVal DTOAvalDesemp As List(Of DTOPessoalAvalDesempenho),
                                             ByVal DTOAulasOBS As List(Of DTOPessoalAvalDesempAulasObs),
                                             ByVal DTOProfissional As DTODadosFuncActivProfissional,
                                             ByVal UtilizadorLOG As String)
        ' A key of 0 has no stored record to compare against, so nothing is logged at all; a
        ' brand-new employee therefore produces no entries from this method.
        If FKPessoal = 0 Then Return

        ' Snapshot of the values currently stored. Every old value below is read from this object,
        ' so if the save ran before this call, old and new would match and nothing would be
        ' logged.
        Dim funcionario As New GalmelioDal.DALPESSOAL.Pessoal(FKPessoal)
        ' When loading by the key gives an unsaved (IsNew) record there is no baseline, and the
        ' whole check is skipped, including the list walks and Check calls at the end.
        If funcionario.IsNew Then
            Exit Sub
        End If

        'CheckAlteracoesIdentificacao
        If Not funcionario.Nome = DTOIdentificacao.Nome Then
            SaveAlteracaoIdentificacao(FKPessoal, "NOME", funcionario.Nome, DTOIdentificacao.Nome, UtilizadorLOG)
        End If
        If Not funcionario.Morada = DTOIdentificacao.Morada Then
            SaveAlteracaoIdentificacao(FKPessoal, "MORADA", funcionario.Morada, DTOIdentificacao.Morada, UtilizadorLOG)
        End If
        ' Nullable ids default to 0 when empty, so a stored null and a DTO value of 0 count as
        ' equal. Here the raw ids are logged rather than descriptions, e.g. null → 2 logs 0 → 2.
        Dim estadoCivil As Integer = 0
        If funcionario.Id_EstadoCivilHasValue Then
            estadoCivil = funcionario.Id_EstadoCivil
        End If
        If Not estadoCivil = DTOIdentificacao.FK_EstadoCivil Then
            SaveAlteracaoIdentificacao(FKPessoal, "ESTADO_CIVIL", estadoCivil, DTOIdentificacao.FK_EstadoCivil, UtilizadorLOG)
        End If
        If Not funcionario.NumeroIdentificacao = DTOIdentificacao.NumeroIdentificacao Then
            SaveAlteracaoIdentificacao(FKPessoal, "DOCUMENTO_IDENTIFICACAO", funcionario.NumeroIdentificacao, DTOIdentificacao.NumeroIdentificacao, UtilizadorLOG)
        End If
        Dim filiacao1 As String = ""
        Dim filiacao2 As String = ""
        ' Both DBNull and Nothing become an empty string, so a missing parent name is not logged
        ' as a change against an empty DTO field.
        If Not funcionario.Filiacao1 Is DBNull.Value AndAlso Not funcionario.Filiacao1 Is Nothing Then
            filiacao1 = funcionario.Filiacao1
        End If
        If Not funcionario.Filiacao2 Is DBNull.Value AndAlso Not funcionario.Filiacao2 Is Nothing Then
            filiacao2 = funcionario.Filiacao2
        End If
        If Not filiacao1 = DTOIdentificacao._Filiacao1 Then
            SaveAlteracaoIdentificacao(FKPessoal, "FILIACAO 1", filiacao1, DTOIdentificacao._Filiacao1, UtilizadorLOG)
        End If
        If Not filiacao2 = DTOIdentificacao._Filiacao2 Then
            SaveAlteracaoIdentificacao(FKPessoal, "FILIACAO 2", filiacao2, DTOIdentificacao._Filiacao2, UtilizadorLOG)
        End If
        If Not funcionario.NumeroBeneficiarioSistSaude = DTOIdentificacao._NumUtenteSistemaSaude Then
            SaveAlteracaoIdentificacao(FKPessoal, "UTENTE_SAUDE", funcionario.NumeroBeneficiarioSistSaude, DTOIdentificacao._NumUtenteSistemaSaude, UtilizadorLOG)
        End If
        If Not funcionario.Email = DTOIdentificacao.E_Mail Then
            SaveAlteracaoIdentificacao(FKPessoal, "EMAIL", funcionario.Email, DTOIdentificacao.E_Mail, UtilizadorLOG)
        End If
        If Not funcionario.EmailInstitucional = DTOIdentificacao._EmailInstitucional Then
            SaveAlteracaoIdentificacao(FKPessoal, "EMAIL_INSTIT", funcionario.EmailInstitucional, DTOIdentificacao._EmailInstitucional, UtilizadorLOG)
        End If

        'CheckAlteracoesFiscaisBancarios
        Dim tipoVenc As String = ""
        ' Only DBNull is mapped to an empty string here, unlike the parent-name fields above,
        ' which also test for Nothing.
        If Not funcionario.TipoVencimentoMultimoeda Is DBNull.Value Then
            tipoVenc = funcionario.TipoVencimentoMultimoeda
        End If
        If Not tipoVenc = DTOFiscaisBancarios._TipoVencimentoMultimoeda Then
            SaveAlteracaoIdentificacao(FKPessoal, "TIPO VENCIMENTO MULTI", tipoVenc, DTOFiscaisBancarios._TipoVencimentoMultimoeda, UtilizadorLOG)
        End If

        ' Double values are compared exactly: 1200.5 against 1200.50 is equal, but 1200.5 against
        ' 1200.4999 is logged as a change.
        Dim baseVencExtra As Double = 0
        If funcionario.VencimentoBaseParaVencExtraHasValue Then
            baseVencExtra = funcionario.VencimentoBaseParaVencExtra
        End If
        If Not baseVencExtra = DTOFiscaisBancarios._VencimentoBaseParaVencExtra Then
            SaveAlteracaoIdentificacao(FKPessoal, "VENCIMENTO BASE P/ VENC. EXTRA", baseVencExtra, DTOFiscaisBancarios._VencimentoBaseParaVencExtra, UtilizadorLOG)
        End If

        'CheckAlteracoesSituacaoProfissional
        Dim indice As Integer = 0
        ' Numeric and boolean situation fields follow the same pattern: take the stored value when
        ' HasValue is set, otherwise keep the default, then compare.
        If funcionario.IndiceHasValue Then
            indice = funcionario.Indice
        End If
        If Not indice = DTOSituacao.Indice Then
            SaveAlteracaoIdentificacao(FKPessoal, "INDICE", indice, DTOSituacao.Indice, UtilizadorLOG)
        End If

        Dim vinculo As Integer = 0
        If funcionario.VinculoHasValue Then
            vinculo = funcionario.Vinculo
        End If
        ' When the bond ids differ, both are resolved through Me_Acesso and the VinculoContinente
        ' text is logged instead of the numbers. An id that doesn't load leaves an empty string,
        ' so a change from null to a valid id logs "" → that id's text.
        If Not vinculo = DTOSituacao.FK_Vinculo Then
            Dim vinculoOld As String = ""
            Dim vinculoNew As String = ""
            Dim vinculoOBJ As New GalmelioDal.DALPESSOAL.Me_Acesso(funcionario.Vinculo)
            If Not vinculoOBJ.IsNew Then
                vinculoOld = vinculoOBJ.VinculoContinente
            End If
            ' The same variable is reused for the DTO's id. The lookups run only inside the
            ' changed branch, so an unchanged field costs no extra loads.
            vinculoOBJ = New GalmelioDal.DALPESSOAL.Me_Acesso(DTOSituacao.FK_Vinculo)
            If Not vinculoOBJ.IsNew Then
                vinculoNew = vinculoOBJ.VinculoContinente
            End If
            SaveAlteracaoIdentificacao(FKPessoal, "VINCULO", vinculoOld, vinculoNew, UtilizadorLOG)
        End If

        Dim catProfis As Integer = 0
        If funcionario.Id_CategoriaHasValue Then
            catProfis = funcionario.Id_Categoria
        End If
        ' The category uses the same pattern as the bond: ids are compared, and the Categoria text
        ' of each side is logged.
        If Not catProfis = DTOSituacao.FK_CategoriaProfissional Then
            Dim catProfisOLD As String = ""
            Dim catProfisNew As String = ""
            Dim catProfisOBJ As New GalmelioDal.DALPESSOAL.CategoriaProfissional(funcionario.Id_Categoria)
            If Not catProfisOBJ.IsNew Then
                catProfisOLD = catProfisOBJ.Categoria
            End If
            catProfisOBJ = New GalmelioDal.DALPESSOAL.CategoriaProfissional(DTOSituacao.FK_CategoriaProfissional)
            If Not catProfisOBJ.IsNew Then
                catProfisNew = catProfisOBJ.Categoria
            End If
            SaveAlteracaoIdentificacao(FKPessoal, "CATEGORIA PROFISSIONAL", catProfisOLD, catProfisNew, UtilizadorLOG)
        End If

        Dim fk_qzpnovo As Integer = 0
        If funcionario.Fk_QZPNovoHasValue Then
            fk_qzpnovo = funcionario.Fk_QZPNovo
        End If
        ' Me_QZP2024 lookups supply the QZPNovo text for both sides. As above, an id that doesn't
        ' resolve is logged as an empty string.
        If Not fk_qzpnovo = DTOSituacao._FKQZPNovo Then
            Dim qzpNovoOLD As String = ""
            Dim qzpNovoNEW As String = ""
            Dim qzpOBJ As New GalmelioDal.DALPESSOAL.Me_QZP2024(funcionario.Fk_QZPNovo)
            If Not qzpOBJ.IsNew Then
                qzpNovoOLD = qzpOBJ.QZPNovo
            End If
            qzpOBJ = New GalmelioDal.DALPESSOAL.Me_QZP2024(DTOSituacao._FKQZPNovo)
            If Not qzpOBJ.IsNew Then
                qzpNovoNEW = qzpOBJ.QZPNovo
            End If
            SaveAlteracaoIdentificacao(FKPessoal, "QZP", qzpNovoOLD, qzpNovoNEW, UtilizadorLOG)
        End If

        Dim situacao As Integer = 0
        If funcionario.SituacaoHasValue Then
            situacao = funcionario.Situacao
        End If
        ' The professional situation is compared by id and logged as the Me_Situacao_Pd Situacao
        ' text of the old and new ids.
        If Not situacao = DTOSituacao.FK_Situacao Then
            Dim situacaoOLD As String = ""
            Dim situacaoNEW As String = ""
            Dim situacaoOBJ As New GalmelioDal.DALPESSOAL.Me_Situacao_Pd(funcionario.Situacao)
            If Not situacaoOBJ.IsNew Then
                situacaoOLD = situacaoOBJ.Situacao
            End If
            situacaoOBJ = New GalmelioDal.DALPESSOAL.Me_Situacao_Pd(DTOSituacao.FK_Situacao)
            If Not situacaoOBJ.IsNew Then
                situacaoNEW = situacaoOBJ.Situacao
            End If
            SaveAlteracaoIdentificacao(FKPessoal, "SITUAÇÃO PROFISSIONAL", situacaoOLD, situacaoNEW, UtilizadorLOG)
        End If


        'DTOProfissional

        Dim CrimDescricao, CrimEmissao, CrimValidade As String
        CrimDescricao = ""
        CrimEmissao = ""
        CrimValidade = ""
        ' The criminal record description treats DBNull and Nothing alike, matching the
        ' parent-name handling.
        If Not funcionario.RegCrim_Descricao Is DBNull.Value AndAlso Not funcionario.RegCrim_Descricao Is Nothing Then
            CrimDescricao = funcionario.RegCrim_Descricao
        End If
        If Not CrimDescricao = DTOProfissional._RegCriminalDescricao Then
            SaveAlteracaoIdentificacao(FKPessoal, "REG_CRIMINAL_DESCR", CrimDescricao, DTOProfissional._RegCriminalDescricao, UtilizadorLOG)
        End If
        ' The emission date is formatted with time (To_ddmmyyyyhhmmss), while the validity date
        ' below uses only To_ddmmyyyy_ZeroPadded. The DTO strings must arrive in those same
        ' formats, or every save logs a change.
        If funcionario.RegCrim_EmissaoHasValue Then
            CrimEmissao = funcionario.RegCrim_Emissao.To_ddmmyyyyhhmmss()
        End If
        If Not CrimEmissao = DTOProfissional._RegCriminalDataEmissao Then
            SaveAlteracaoIdentificacao(FKPessoal, "REG_CRIMINAL_EMISSAO", CrimEmissao, DTOProfissional._RegCriminalDataEmissao, UtilizadorLOG)
        End If
        If funcionario.RegCrim_ValidadeHasValue Then
            CrimValidade = funcionario.RegCrim_Validade.To_ddmmyyyy_ZeroPadded
        End If
        If Not CrimValidade = DTOProfissional._RegCriminalDataValidade Then
            SaveAlteracaoIdentificacao(FKPessoal, "REG_CRIMINAL_VALIDADE", CrimValidade, DTOProfissional._RegCriminalDataValidade, UtilizadorLOG)
        End If

        'CheckAlteracoesInfoFiscais

        Dim taxairs As Double = 0
        ' The IRS rate and the tax flags after it default to 0 or False when the stored column is
        ' null, so a null stored value and an unset DTO value compare equal.
        If funcionario.TaxairsHasValue Then
            taxairs = funcionario.Taxairs
        End If
        If Not taxairs = DTOFiscaisBancarios.TaxaIRS Then
            SaveAlteracaoIdentificacao(FKPessoal, "TAXA_IRS_SOLICITADA", taxairs, DTOFiscaisBancarios.TaxaIRS, UtilizadorLOG)
        End If

        Dim isento_irs As Boolean = False
        If funcionario.IsentoIRSHasValue Then
            isento_irs = funcionario.IsentoIRS
        End If
        If Not isento_irs = DTOFiscaisBancarios.Isento_IRS Then
            SaveAlteracaoIdentificacao(FKPessoal, "ISENTO_IRS", isento_irs, DTOFiscaisBancarios.Isento_IRS, UtilizadorLOG)
        End If

        Dim irsArt12A As Boolean = False
        If funcionario.IRSArt12AHasValue Then
            irsArt12A = funcionario.IRSArt12A
        End If
        If Not irsArt12A = DTOFiscaisBancarios._IRSArt12A Then
            SaveAlteracaoIdentificacao(FKPessoal, "IRS_Art_12A", irsArt12A, DTOFiscaisBancarios._IRSArt12A, UtilizadorLOG)
        End If

        Dim reducao_credHab As Boolean = False
        If funcionario.ReduzTaxaCreditoHabitHasValue Then
            reducao_credHab = funcionario.ReduzTaxaCreditoHabit
        End If
        If Not reducao_credHab = DTOFiscaisBancarios._IRSReduzTaxaCreditoHabit Then
            SaveAlteracaoIdentificacao(FKPessoal, "IRS_CREDITO_HABITACAO", reducao_credHab, DTOFiscaisBancarios._IRSReduzTaxaCreditoHabit, UtilizadorLOG)
        End If

        Dim irsJovem As Boolean = False
        If funcionario.IRSJovemHasValue Then
            irsJovem = funcionario.IRSJovem
        End If
        If Not irsJovem = DTOFiscaisBancarios._IRSReducaoJovem Then
            SaveAlteracaoIdentificacao(FKPessoal, "IRS_JOVEM", irsJovem, DTOFiscaisBancarios._IRSReducaoJovem, UtilizadorLOG)
        End If

        Dim irsJovemReducao As Double = 0
        If funcionario.IRSJovemReducaoHasValue Then
            irsJovemReducao = funcionario.IRSJovemReducao
        End If
        If Not irsJovemReducao = DTOFiscaisBancarios._IRSReducaoJovemValor Then
            SaveAlteracaoIdentificacao(FKPessoal, "IRS_JOVEM_REDUCAO", irsJovemReducao, DTOFiscaisBancarios._IRSReducaoJovemValor, UtilizadorLOG)
        End If

        Dim irsAdicionalParcAbater As Double = 0
        If funcionario.IRSAdicionalParcAbaterHasValue Then
            irsAdicionalParcAbater = funcionario.IRSAdicionalParcAbater
        End If
        If Not irsAdicionalParcAbater = DTOFiscaisBancarios._IRSAdicionalParcAbater Then
            SaveAlteracaoIdentificacao(FKPessoal, "IRS_ADICIONAL_PARCELA_ABATER", irsAdicionalParcAbater, DTOFiscaisBancarios._IRSAdicionalParcAbater, UtilizadorLOG)
        End If

        Dim declarante_DEF As Boolean = False
        If Not funcionario.Decdef Is DBNull.Value Then
            ' Decdef is a text flag. Exactly "N" maps to False, and any other non-null text maps
            ' to True (the If yields 0 or 1, converted to Boolean). E.g. stored "S" with DTO True
            ' logs nothing, while stored "N" with DTO True logs False → True.
            declarante_DEF = If(funcionario.Decdef = "N", 0, 1)
        End If
        If Not declarante_DEF = DTOFiscaisBancarios.DeclaranteDeficiente Then
            SaveAlteracaoIdentificacao(FKPessoal, "DECLARANTE_DEF", declarante_DEF, DTOFiscaisBancarios.DeclaranteDeficiente, UtilizadorLOG)
        End If

        Dim conjug_DEF As Boolean = False
        If Not funcionario.ConjugueDeficiente Is DBNull.Value Then
            ' Same mapping as above, except that "0" also counts as False here, so a stored "0"
            ' and a DTO False are equal.
            conjug_DEF = If(funcionario.ConjugueDeficiente = "N" OrElse funcionario.ConjugueDeficiente = "0", 0, 1)
        End If
        If Not conjug_DEF = DTOFiscaisBancarios._ConjugueDeficiente Then
            SaveAlteracaoIdentificacao(FKPessoal, "CONJUGUE_DEF", conjug_DEF, DTOFiscaisBancarios._ConjugueDeficiente, UtilizadorLOG)
        End If

        ' The incapacity degree and the holder and dependant counts are compared as integers, with
        ' 0 standing for a null stored value.
        Dim descontoINC As Integer = 0
        If funcionario.GrauIncapacidadeHasValue Then
            descontoINC = funcionario.GrauIncapacidade
        End If
        If Not descontoINC = DTOFiscaisBancarios._GrauIncapacidade Then
            SaveAlteracaoIdentificacao(FKPessoal, "GRAU_INCAPACIDADE", descontoINC, DTOFiscaisBancarios._GrauIncapacidade, UtilizadorLOG)
        End If

        Dim num_IRS_tit As Integer = 0
        If funcionario.NumtitHasValue Then
            num_IRS_tit = funcionario.Numtit
        End If
        If Not num_IRS_tit = DTOFiscaisBancarios.TitularesIRS Then
            SaveAlteracaoIdentificacao(FKPessoal, "NUM_TITULARES_IRS", num_IRS_tit, DTOFiscaisBancarios.TitularesIRS, UtilizadorLOG)
        End If

        Dim num_IRS_dep As Integer = 0
        If funcionario.NumfilHasValue Then
            num_IRS_dep = funcionario.Numfil
        End If
        If Not num_IRS_dep = DTOFiscaisBancarios.TotalDependentes Then
            SaveAlteracaoIdentificacao(FKPessoal, "NUM_DEPEND_IRS", num_IRS_dep, DTOFiscaisBancarios.TotalDependentes, UtilizadorLOG)
        End If

        Dim num_IRS_dep_def As Integer = 0
        If funcionario.NfildefHasValue Then
            num_IRS_dep_def = funcionario.Nfildef
        End If
        If Not num_IRS_dep_def = DTOFiscaisBancarios.DependentesDeficientes Then
            SaveAlteracaoIdentificacao(FKPessoal, "NUM_DEPEND_DEF", num_IRS_dep_def, DTOFiscaisBancarios.DependentesDeficientes, UtilizadorLOG)
        End If


        Dim tabOrigemAplicIRS As Integer = 0
        If funcionario.TabelaOrigemIRSHasValue Then
            tabOrigemAplicIRS = funcionario.TabelaOrigemIRS
        End If
        ' A stored table value of 0 (or null) never logs, even when the DTO sets one. E.g. stored
        ' 0 and DTO 3 log nothing, stored 2 and DTO 3 log 2 → 3, and stored 2 and DTO 0 log 2 → 0.
        If Not tabOrigemAplicIRS = 0 AndAlso Not tabOrigemAplicIRS = DTOFiscaisBancarios._TabelaOrigemIRS Then
            SaveAlteracaoIdentificacao(FKPessoal, "TAB_APLICAVEL_IRS", tabOrigemAplicIRS, DTOFiscaisBancarios._TabelaOrigemIRS, UtilizadorLOG)
        End If


        ' Employer contribution values are Doubles compared exactly, with 0 for null.
        Dim desc_cga As Double = 0
        If funcionario.EntidadePatronalCGAHasValue Then
            desc_cga = funcionario.EntidadePatronalCGA
        End If
        If Not desc_cga = DTOFiscaisBancarios.DescontoEntidade_CGA Then
            SaveAlteracaoIdentificacao(FKPessoal, "ENT_PATRONAL_CGA", desc_cga, DTOFiscaisBancarios.DescontoEntidade_CGA, UtilizadorLOG)
        End If

        Dim desc_ss As Double = 0
        If funcionario.EntidadePatronalSSHasValue Then
            desc_ss = funcionario.EntidadePatronalSS
        End If
        If Not desc_ss = DTOFiscaisBancarios.DescontoEntidade_SS Then
            SaveAlteracaoIdentificacao(FKPessoal, "ENT_PATRONAL_SS", desc_ss, DTOFiscaisBancarios.DescontoEntidade_SS, UtilizadorLOG)
        End If

        ' Every discount row is passed to SaveAlteracaoTabelaDescontos with its key and current
        ' values; no comparison is made here. An empty list passes nothing, and a list of Nothing
        ' would make For Each throw.
        For Each nDED As DTOPessoalDescontos In DTODEscontos

            SaveAlteracaoTabelaDescontos(FKPessoal, nDED.PK_PessoalDesconto, nDED.FK_Desconto, nDED.AbreviaturaDesconto, nDED.Tipo_ValorPercentagem, nDED.Valor_Percentagem, nDED.NumBeneficiario, nDED.Data_Limite, UtilizadorLOG)

        Next

        ' Only rows present in the list are examined, so a dependant absent from it produces no
        ' entry. A key of 0 marks an added dependant, logged with "--" as old value and the name
        ' as new value.
        For Each dp As DTOPessoalDescendentes In DTODependestes
            '<><>EDITAR DESCENDENTES
            If dp.PK_PessoalDescendentes = 0 Then
                'ADD
                SaveAlteracaoIdentificacao(FKPessoal, "DEPENDENTES", "--", dp.Nome_Descendente, UtilizadorLOG)

            Else 'EDIT
                Dim descendenteOLD As New PessoalDescendente(dp.PK_PessoalDescendentes)
                ' A non-zero key that doesn't load is logged the same way as an added dependant.
                If descendenteOLD.IsNew Then
                    SaveAlteracaoIdentificacao(FKPessoal, "DEPENDENTES", "--", dp.Nome_Descendente, UtilizadorLOG)
                Else

                    Dim abono_desc_bool As Boolean = False
                    Dim aod_nd As Boolean = False
                    Dim aod_df As Boolean = False

                    If descendenteOLD.AbonoFamiliaHasValue Then
                        abono_desc_bool = descendenteOLD.AbonoFamilia
                    End If
                    ' Each changed detail is logged under the same "DEPENDENTES" label, with the
                    ' dependant's name in brackets to tell rows apart. E.g. a change to the family
                    ' allowance logs "(X) Abono: False" → "(X) Valor: True".
                    If Not abono_desc_bool = dp.Abono_Familia Then
                        SaveAlteracaoIdentificacao(FKPessoal, "DEPENDENTES", "(" & dp.Nome_Descendente & ") Abono: " & abono_desc_bool, "(" & dp.Nome_Descendente & ") Valor: " & dp.Abono_Familia, UtilizadorLOG)
                    End If

                    Dim descendente_data_ant As String = New Date(1900, 1, 1).To_ddmmyyyy_ZeroPadded
                    ' A missing birth date becomes an empty string, so the DTO must send "" for no
                    ' date. Present dates are compared as To_ddmmyyyy_ZeroPadded text.
                    If descendenteOLD.DataNascimentoHasValue Then
                        descendente_data_ant = descendenteOLD.DataNascimento.To_ddmmyyyy_ZeroPadded
                    Else
                        descendente_data_ant = ""
                    End If

                    If Not descendente_data_ant = dp.Data_Nascimento Then
                        SaveAlteracaoIdentificacao(FKPessoal, "DEPENDENTES", "(" & dp.Nome_Descendente & ") Nascimento: " & descendente_data_ant, "(" & dp.Nome_Descendente & ") Nascimento: " & dp.Data_Nascimento, UtilizadorLOG)
                    End If

                    Dim filho_deficiente As Boolean = False
                    If descendenteOLD.DeficienteHasValue Then
                        filho_deficiente = descendenteOLD.Deficiente
                    End If
                    ' The disability flag defaults to False when null, so it is logged only when
                    ' the DTO marks a stored-null dependant as True.
                    If Not filho_deficiente = dp.Filho_Deficiente Then
                        SaveAlteracaoIdentificacao(FKPessoal, "DEPENDENTES", "(" & dp.Nome_Descendente & ") Def: " & filho_deficiente, "(" & dp.Nome_Descendente & ") Def: " & dp.Filho_Deficiente, UtilizadorLOG)
                    End If

                End If

            End If
            'EDITAR DESCENDENTES

        Next

        ' The meal-allowance weekday flags come nested in the fiscal DTO. That nested DTO must not
        ' be Nothing, because its key is read straight away.
        Dim DTOSubRef As DTOPessoalDiasSemanaSubRef = DTOFiscaisBancarios.DTO_SubRefDiasSemana
        Dim Recebe_Seg As Boolean = False
        Dim Recebe_Ter As Boolean = False
        Dim Recebe_Qua As Boolean = False
        Dim Recebe_Qui As Boolean = False
        Dim Recebe_Sex As Boolean = False

        ' The record is loaded by the nested DTO's own key. When that key doesn't load, all five
        ' stored days stay False, so each day the DTO marks True is logged, e.g. "Segunda-Feira:
        ' False" → "Segunda-Feira: True".
        Dim oSUB_REF As New PessoalDiasSemanaSubRefeicao(DTOSubRef.PK_PessoalDiasSubRef)
        If Not oSUB_REF.IsNew Then
            If oSUB_REF.SegundaFeiraHasValue Then
                Recebe_Seg = oSUB_REF.SegundaFeira
            End If
            If oSUB_REF.TercaFeiraHasValue Then
                Recebe_Ter = oSUB_REF.TercaFeira
            End If
            If oSUB_REF.QuartaFeiraHasValue Then
                Recebe_Qua = oSUB_REF.QuartaFeira
            End If
            If oSUB_REF.QuintaFeiraHasValue Then
                Recebe_Qui = oSUB_REF.QuintaFeira
            End If
            If oSUB_REF.SextaFeiraHasValue Then
                Recebe_Sex = oSUB_REF.SextaFeira
            End If
        End If

        If Not Recebe_Seg = DTOSubRef.Recebe_Segunda Then
            SaveAlteracaoIdentificacao(FKPessoal, "SUB. REF.", "Segunda-Feira: " & Recebe_Seg, "Segunda-Feira: " & DTOSubRef.Recebe_Segunda, UtilizadorLOG)
        End If
        If Not Recebe_Ter = DTOSubRef.Recebe_Terca Then
            SaveAlteracaoIdentificacao(FKPessoal, "SUB. REF.", "Terça-Feira: " & Recebe_Ter, "Terça-Feira: " & DTOSubRef.Recebe_Terca, UtilizadorLOG)
        End If
        If Not Recebe_Qua = DTOSubRef.Recebe_Quarta Then
            SaveAlteracaoIdentificacao(FKPessoal, "SUB. REF.", "Quarta-Feira: " & Recebe_Qua, "Quarta-Feira: " & DTOSubRef.Recebe_Quarta, UtilizadorLOG)
        End If
        If Not Recebe_Qui = DTOSubRef.Recebe_Quinta Then
            SaveAlteracaoIdentificacao(FKPessoal, "SUB. REF.", "Quinta-Feira: " & Recebe_Qui, "Quinta-Feira: " & DTOSubRef.Recebe_Quinta, UtilizadorLOG)
        End If
        If Not Recebe_Sex = DTOSubRef.Recebe_Sexta Then
            SaveAlteracaoIdentificacao(FKPessoal, "SUB. REF.", "Sexta-Feira: " & Recebe_Sex, "Sexta-Feira: " & DTOSubRef.Recebe_Sexta, UtilizadorLOG)
        End If

        ' Flags from here on default to False when null, so only a DTO True against a null stored
        ' value produces an entry.
        Dim AbNestaEsc As Boolean = False
        If funcionario.AbonadoNestaEscolaHasValue Then
            AbNestaEsc = funcionario.AbonadoNestaEscola
        End If
        If Not AbNestaEsc = DTOFiscaisBancarios.AbonadoPorEstaEscola Then
            SaveAlteracaoIdentificacao(FKPessoal, "ABONADO_ESCOLA", AbNestaEsc, DTOFiscaisBancarios.AbonadoPorEstaEscola, UtilizadorLOG)
        End If

        Dim ibanOLD As String = ""
        ' Bank fields map DBNull to "" and compare exact text, so an IBAN re-entered with
        ' different spacing is logged as changed.
        If Not funcionario.Iban Is DBNull.Value Then
            ibanOLD = funcionario.Iban
        End If
        If Not ibanOLD = DTOFiscaisBancarios.IBAN Then
            SaveAlteracaoIdentificacao(FKPessoal, "IBAN", ibanOLD, DTOFiscaisBancarios.IBAN, UtilizadorLOG)
        End If
        Dim bicswiftOLD As String = ""
        If Not funcionario.Swift_Bic Is DBNull.Value Then
            bicswiftOLD = funcionario.Swift_Bic
        End If
        If Not bicswiftOLD = DTOFiscaisBancarios.Codigo_SWIFT Then
            SaveAlteracaoIdentificacao(FKPessoal, "BICSWIFT", bicswiftOLD, DTOFiscaisBancarios.Codigo_SWIFT, UtilizadorLOG)
        End If

        Dim _IBANMultiMoeda As String = ""
        ' The multi-currency bank and tax fields follow the same DBNull-to-empty rule as the main
        ' IBAN and BIC.
        If Not funcionario.Iban_MultiMoeda Is DBNull.Value Then
            _IBANMultiMoeda = funcionario.Iban_MultiMoeda
        End If
        If Not _IBANMultiMoeda = DTOFiscaisBancarios._IBANMultiMoeda Then
            SaveAlteracaoIdentificacao(FKPessoal, "IBAN MULTIMOEDA", _IBANMultiMoeda, DTOFiscaisBancarios._IBANMultiMoeda, UtilizadorLOG)
        End If

        Dim _BICSWIFTMultiMoeda As String = ""
        If Not funcionario.Swift_Bic_MultiMoeda Is DBNull.Value Then
            _BICSWIFTMultiMoeda = funcionario.Swift_Bic_MultiMoeda
        End If
        If Not _BICSWIFTMultiMoeda = DTOFiscaisBancarios._BICSWIFTMultiMoeda Then
            SaveAlteracaoIdentificacao(FKPessoal, "BICSWIFT MULTIMOEDA", _BICSWIFTMultiMoeda, DTOFiscaisBancarios._BICSWIFTMultiMoeda, UtilizadorLOG)
        End If

        Dim nif As String = ""
        ' The main NIF is read through CfHasValue, while the multi-currency NIF below is tested
        ' against DBNull.
        If funcionario.CfHasValue Then
            nif = funcionario.Cf
        End If
        If Not nif = DTOFiscaisBancarios.NumContribuinte Then
            SaveAlteracaoIdentificacao(FKPessoal, "NIF", nif, DTOFiscaisBancarios.NumContribuinte, UtilizadorLOG)
        End If

        Dim _NIFMultiMoeda As String = ""
        If Not funcionario.Nif_MultiMoeda Is DBNull.Value Then
            _NIFMultiMoeda = funcionario.Nif_MultiMoeda
        End If
        If Not _NIFMultiMoeda = DTOFiscaisBancarios._NIFMultiMoeda Then
            SaveAlteracaoIdentificacao(FKPessoal, "NIF MULTIMOEDA", _NIFMultiMoeda, DTOFiscaisBancarios._NIFMultiMoeda, UtilizadorLOG)
        End If

        'CheckAlteracoesCessadoFuncoes
        Dim cessacaoFuncao As Integer = 0
        If funcionario.Fk_MotivoCessacaoFuncaoHasValue Then
            cessacaoFuncao = funcionario.Fk_MotivoCessacaoFuncao
        End If
        ' Each side of the cessation entry is the reason's description, with the date appended
        ' when there is one, or "--" when the id is 0 or doesn't load. E.g. reason 0 → 4 logs "--"
        ' → "description of 4 - date".
        If Not cessacaoFuncao = DTOCessacao.FK_MotivoCessacaoFuncao Then
            Dim cessacaoFuncao_old As String = "--"
            Dim cessacaoFuncao_new As String = "--"

            If Not cessacaoFuncao = 0 Then
                Dim mCessacaoFuncao As New D_MotivoCessacaoFuncao(cessacaoFuncao)
                If Not mCessacaoFuncao.IsNew Then
                    cessacaoFuncao_old = mCessacaoFuncao.Descricao
                    If funcionario.DataCessacaoFuncaoHasValue Then
                        cessacaoFuncao_old = cessacaoFuncao_old & " - " & funcionario.DataCessacaoFuncao.To_ddmmyyyy_ZeroPadded
                    End If
                End If
            End If

            If Not DTOCessacao.FK_MotivoCessacaoFuncao = 0 Then
                Dim mCessacaoFuncao As New D_MotivoCessacaoFuncao(DTOCessacao.FK_MotivoCessacaoFuncao)
                If Not mCessacaoFuncao.IsNew Then
                    cessacaoFuncao_new = mCessacaoFuncao.Descricao
                    ' The new date is appended only when its trimmed text is longer than five
                    ' characters, so an empty or partial date string leaves just the description.
                    If Trim(DTOCessacao.Data_CessacaoFuncao).Length > 5 Then
                        cessacaoFuncao_new = cessacaoFuncao_new & " - " & DTOCessacao.Data_CessacaoFuncao
                    End If

                End If
            End If

            SaveAlteracaoIdentificacao(FKPessoal, "CESSAÇÃO", cessacaoFuncao_old, cessacaoFuncao_new, UtilizadorLOG)
        End If

        ' Unlike the other flags, a null Activo defaults to True. A null stored value against a
        ' DTO marked active therefore logs nothing, and against inactive it logs True → False.
        Dim ativo_funcionario As Boolean = True
        If funcionario.ActivoHasValue Then
            ativo_funcionario = funcionario.Activo
        End If
        If Not ativo_funcionario = DTOCessacao.FuncionarioActivo Then
            SaveAlteracaoIdentificacao(FKPessoal, "ATIVO", ativo_funcionario, DTOCessacao.FuncionarioActivo, UtilizadorLOG)
        End If

        ' The three export flags are taken from the identification DTO, not the cessation one, and
        ' default to False when null.
        Dim exportarMunicipio_funcionario As Boolean = False
        If funcionario.ExportarParaMunicipioHasValue Then
            exportarMunicipio_funcionario = funcionario.ExportarParaMunicipio
        End If
        If Not exportarMunicipio_funcionario = DTOIdentificacao._ExportarMunicipio Then
            SaveAlteracaoIdentificacao(FKPessoal, "EXPORTAR_MUNICIPIO", exportarMunicipio_funcionario, DTOIdentificacao._ExportarMunicipio, UtilizadorLOG)
        End If

        Dim exportarSIGA_funcionario As Boolean = False
        If funcionario.ExportaDadosSIGAHasValue Then
            exportarSIGA_funcionario = funcionario.ExportaDadosSIGA
        End If
        If Not exportarSIGA_funcionario = DTOIdentificacao._ExportaDadosSIGA Then
            SaveAlteracaoIdentificacao(FKPessoal, "EXPORTAR_SIGA", exportarSIGA_funcionario, DTOIdentificacao._ExportaDadosSIGA, UtilizadorLOG)
        End If

        Dim exportarIGEFE_funcionario As Boolean = False
        If funcionario.ExportarParaIGEFEHasValue Then
            exportarIGEFE_funcionario = funcionario.ExportarParaIGEFE
        End If
        If Not exportarIGEFE_funcionario = DTOIdentificacao._ExportarParaIGEFE Then
            SaveAlteracaoIdentificacao(FKPessoal, "EXPORTAR_IGEFE", exportarIGEFE_funcionario, DTOIdentificacao._ExportarParaIGEFE, UtilizadorLOG)
        End If

        Dim fkResponsavel_func As Integer = 0
        If funcionario.Id_FuncResponsavelHasValue Then
            fkResponsavel_func = funcionario.Id_FuncResponsavel
        End If
        ' When the responsible employee differs, both ids are resolved to names through Pessoal.
        ' Here os holds the stored responsible's name and old holds the new one, each "--" when
        ' the id is not positive, and they are passed in that old, new order.
        If Not fkResponsavel_func = DTOIdentificacao.FK_FuncionarioResponsavel Then
            Dim os As String = "--"
            Dim old As String = "--"
            If fkResponsavel_func > 0 Then
                Dim responsavelOld As New GalmelioDal.DALPESSOAL.Pessoal(fkResponsavel_func)
                os = responsavelOld.Nome
            End If
            If DTOIdentificacao.FK_FuncionarioResponsavel > 0 Then
                Dim responsavelNew As New GalmelioDal.DALPESSOAL.Pessoal(DTOIdentificacao.FK_FuncionarioResponsavel)
                old = responsavelNew.Nome
            End If
            SaveAlteracaoIdentificacao(FKPessoal, "FUNCIONARIO_RESPONSAVEL", os, old, UtilizadorLOG)
        End If

        Dim fkResponsavelVENC_func As Integer = 0
        If funcionario.Fk_FuncionarioResponsavelVencHasValue Then
            fkResponsavelVENC_func = funcionario.Fk_FuncionarioResponsavelVenc
        End If
        ' The salary responsible uses the same lookup, with the same roles for os and old.
        If Not fkResponsavelVENC_func = DTOIdentificacao._FKFuncResponsavelVencimento Then
            Dim os As String = "--"
            Dim old As String = "--"
            If fkResponsavelVENC_func > 0 Then
                Dim responsavelOld As New GalmelioDal.DALPESSOAL.Pessoal(fkResponsavelVENC_func)
                os = responsavelOld.Nome
            End If
            If DTOIdentificacao._FKFuncResponsavelVencimento > 0 Then
                Dim responsavelNew As New GalmelioDal.DALPESSOAL.Pessoal(DTOIdentificacao._FKFuncResponsavelVencimento)
                old = responsavelNew.Nome
            End If
            SaveAlteracaoIdentificacao(FKPessoal, "FUNCIONARIO_RESPONSAVEL_VENCIMENTOS", os, old, UtilizadorLOG)
        End If

        Dim ProfEstag As String = ""
        If Not funcionario.Estagio_Instituicao Is DBNull.Value Then
            ProfEstag = funcionario.Estagio_Instituicao
        End If
        ' The institution is stored as a code. OLD ends up holding the new code's Universidade
        ' name ("--" if it doesn't resolve), and ProfEstag is overwritten with the stored code's
        ' name (left as the raw code if it doesn't resolve). They are logged as old ProfEstag, new
        ' OLD.
        If Not ProfEstag = DTOSituacao._EstagioProfInstituicao Then
            Dim OLD As String = "--"
            Dim NEW_ As New Me_Universidade(Me_Universidade.Columns.Codigo, DTOSituacao._EstagioProfInstituicao)
            If Not NEW_.IsNew Then
                OLD = NEW_.Universidade
            End If
            Dim os As New Me_Universidade(Me_Universidade.Columns.Codigo, ProfEstag)
            If Not os.IsNew Then
                ProfEstag = os.Universidade
            End If

            SaveAlteracaoIdentificacao(FKPessoal, "PROFESSOR ESTAGIARIO", ProfEstag, OLD, UtilizadorLOG)
        End If
        ' This call runs every time, outside the change test above, so the comparison of the
        ' trainee flag is left to CheckAlteracoesProfessorEstagiario.
        CheckAlteracoesProfessorEstagiario("PROFESSOR ESTAGIARIO", FKPessoal, DTOSituacao._ProfessorEstagiario, UtilizadorLOG)

        ' These three ids are compared directly, with no HasValue or DBNull handling, and their
        ' raw values are logged.
        If Not funcionario.IdMotivoAlteracaoEntidadeOrigem = DTOSituacao._IdMotivoAlteracaoEntidadeOrigem Then
            SaveAlteracaoIdentificacao(FKPessoal, "ID_MOTIVO_ALTERACAO_ENTIDADE_ORIGEM", funcionario.IdMotivoAlteracaoEntidadeOrigem, DTOSituacao._IdMotivoAlteracaoEntidadeOrigem, UtilizadorLOG)
        End If
        If Not funcionario.IdMotivoEntradaEntidadeExercicioFuncoes = DTOSituacao._IdMotivoEntradaEntidadeExercicioFuncoes Then
            SaveAlteracaoIdentificacao(FKPessoal, "ID_MOTIVO_ENTRADA_ENTIDADE_EXERCICIO_FUNCOES", funcionario.IdMotivoEntradaEntidadeExercicioFuncoes, DTOSituacao._IdMotivoEntradaEntidadeExercicioFuncoes, UtilizadorLOG)
        End If
        If Not funcionario.IdTipoMudancaSituacao = DTOSituacao._IdTipoMudancaSituacao Then
            SaveAlteracaoIdentificacao(FKPessoal, "ID_TIPO_MUDANCAS_SITUACOES", funcionario.IdTipoMudancaSituacao, DTOSituacao._IdTipoMudancaSituacao, UtilizadorLOG)
        End If

        'Tempo de serviço
        CheckAlteracoesRecuperacaoTS(funcionario, DTOTSRecup._NumDias1P, DTOTSRecup._NumDias2P, DTOTSRecup._NumDiasTrans, DTOTSRecup._NumDiasArt74, DTOTSRecup._CalculoCongelamento1P, DTOTSRecup._CalculoCongelamento2P, DTOTSRecup._BeneficiaDL74, DTOTSRecup._FormacaoB18002577F, DTOTSRecup._CumpreModuloArt37ECD, DTOTSRecup._DiasRemanConcReposicao, DTOTSRecup._DiasEmListaProg57Esc, DTOTSRecup._DiasNaoUtilDescong, UtilizadorLOG, DTOTSRecup._DataB18002577F, DTOTSRecup._TSProg1TData, DTOTSRecup._TSProg1TIndice, DTOTSRecup._TSProg1TDias, DTOTSRecup._TSProg2TData, DTOTSRecup._TSProg2TIndice, DTOTSRecup._TSProg2TDias, DTOTSRecup._TSProg3TData, DTOTSRecup._TSProg3TIndice, DTOTSRecup._TSProg3TDias, DTOTSRecup._TSProg4TData, DTOTSRecup._TSProg4TIndice, DTOTSRecup._TSProg4TDias, True)
        'PROXIMA PROGRESSAO

        Dim _DataProximaProgressao As String = ""
        ' The progression and definitive repositioning dates are compared as
        ' To_ddmmyyyy_ZeroPadded text, with "" for a null, so the DTO strings must follow that
        ' format.
        If funcionario.DataParaProximaProgressaoHasValue Then
            _DataProximaProgressao = funcionario.DataParaProximaProgressao.To_ddmmyyyy_ZeroPadded
        End If
        If Not _DataProximaProgressao = DTOSituacao._DataProximaProgressao Then
            SaveAlteracaoIdentificacao(FKPessoal, "DATA_PROXIMA_PROGRESSAO", _DataProximaProgressao, DTOSituacao._DataProximaProgressao, UtilizadorLOG)
        End If

        Dim _DataReposicaoDefinitivo As String = ""
        Dim _EscalaoReposicaoDefinitivo As String = ""
        If funcionario.DataReposicDefinitivaHasValue Then
            _DataReposicaoDefinitivo = funcionario.DataReposicDefinitiva.To_ddmmyyyy_ZeroPadded
        End If
        If Not _DataReposicaoDefinitivo = DTOSituacao._DataReposicaoDefinitivo Then
            SaveAlteracaoIdentificacao(FKPessoal, "DATA_REPO_DEFINITIVA", _DataReposicaoDefinitivo, DTOSituacao._DataReposicaoDefinitivo, UtilizadorLOG)
        End If
        ' The definitive repositioning step is treated like the text fields: DBNull and Nothing
        ' both become "" before comparing.
        If Not funcionario.EscalaoReposicDefinitiva Is DBNull.Value AndAlso Not funcionario.EscalaoReposicDefinitiva Is Nothing Then
            _EscalaoReposicaoDefinitivo = funcionario.EscalaoReposicDefinitiva
        End If
        If Not _EscalaoReposicaoDefinitivo = DTOSituacao._EscalaoReposicaoDefinitivo Then
            ' This is the last direct comparison. The collection checks that follow each receive
            ' their DTO list together with the key and user name, in a fixed order.
            SaveAlteracaoIdentificacao(FKPessoal, "ESC_REPO_DEFINITIVA", _EscalaoReposicaoDefinitivo, DTOSituacao._EscalaoReposicaoDefinitivo, UtilizadorLOG)
        End If

        'HABILITACOES
        CheckAlteracoesHabilitacoes(FKPessoal, DTOHabilitacoes, UtilizadorLOG)
        'ESTAGIOS
        CheckAlteracoesEstagio(FKPessoal, DTOEstagios, UtilizadorLOG)
        'ESCALOES
        CheckAlteracoesEscaloes("ESCALÕES", FKPessoal, DTOEscaloes, UtilizadorLOG)
        'ACCOES FORMACAO
        CheckAlteracoesAccaoFormacao("AÇÃO FORMAÇÃO", FKPessoal, DTOAcaoFormacao, UtilizadorLOG)
        'CARGOS
        CheckAlteracoesCargos("CARGOS", FKPessoal, DTOCargo, UtilizadorLOG)
        'AVAL DESEMP
        CheckAlteracoesAvalDesempenho("AVALIAÇÃO DESEMPENHO", FKPessoal, DTOAvalDesemp, UtilizadorLOG)
        'AULAS OBS
        CheckAlteracoesAulasObservadas("AULAS OBSERVADAS", FKPessoal, DTOAulasOBS, UtilizadorLOG)

    End Sub

#End Region


#End Region


End Class
End Namespace
