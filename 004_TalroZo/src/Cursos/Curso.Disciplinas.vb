Imports System.Globalization
Imports System.Text

Namespace Cursos

    Partial Public Class Curso

        ''' <summary>
        ''' Adds to the technical courses the ones whose classes use the subjects below (Curso.CursosTecnicos.vb).
        ''' </summary>
        Partial Private Sub AcrescentaCursosTecnicos(l As List(Of Curso))
        End Sub

        Partial Public Class Disciplina

            ' The subject ids that the compiled technical courses write as literals with the subject's name beside them.
            Public Const Portugues As Integer = 168
            ''' <summary>
            ''' As Const values these ids are copied into the using code at compile time and never
            ''' look at the subjects table, unlike the ReadOnly fields below, which are looked up by
            ''' name at run time.
            ''' </summary>
            Public Const LnguaEstrangeiraI As Integer = 13
            Public Const LnguaEstrangeiraII As Integer = 14
            Public Const TecnologiasInformacaoComunicacao As Integer = 729
            Public Const Fisica As Integer = 190
            Public Const SegurancaHigiene As Integer = 640
            Public Const CircuitosEletrônicos As Integer = 797
            Public Const FormacaoEmContexoTrabalho As Integer = 227

            ' The other subjects of the technical courses, which no compiled file gives an id: read once from the
            ' subjects table (C_Disciplina) by designation; a designation the table lacks gives 0.
            Public Shared ReadOnly MatematicaBasica As Integer = PorDesignacao("Matemática Básica")
            Public Shared ReadOnly HistoriaCidadania As Integer = PorDesignacao("História e Cidadania")
            Public Shared ReadOnly Filosofia As Integer = PorDesignacao("Filosofia")
            Public Shared ReadOnly Biologia As Integer = PorDesignacao("Biologia")
            ''' <summary>
            ''' Lookup matches the whole normalized key, never a prefix: this designation becomes
            ''' "tecnologiasdeinformacao", which a subject named "Tecnologias de Informação e
            ''' Comunicação" would not match.
            ''' </summary>
            Public Shared ReadOnly TecnologiasInformacao As Integer = PorDesignacao("Tecnologias de Informação")
            Public Shared ReadOnly RedimentoRealtividadeHortafrutiCultura As Integer = PorDesignacao("Rendimento e Rentabilidade da Hortofruticultura")
            Public Shared ReadOnly ProducaoVegetal As Integer = PorDesignacao("Produção Vegetal")
            Public Shared ReadOnly OrganizacaoGestaoEmpresas As Integer = PorDesignacao("Organização e Gestão de Empresas")
            Public Shared ReadOnly QuimicaAnaliticaInstrumental As Integer = PorDesignacao("Química Analítica Instrumental")
            Public Shared ReadOnly GeoGrafiaAplicadaAgricultura As Integer = PorDesignacao("Geografia Aplicada à Agricultura")
            ''' <summary>
            ''' "Electrónica" becomes "electronica", a key distinct from the "electronicaindustrial"
            ''' of ElectronicaIndustrial, so each of the two can resolve or give 0 on its own.
            ''' </summary>
            Public Shared ReadOnly Eletronica As Integer = PorDesignacao("Electrónica")
            Public Shared ReadOnly Economia As Integer = PorDesignacao("Economia")
            Public Shared ReadOnly Zootecnia As Integer = PorDesignacao("Zootecnia")
            Public Shared ReadOnly TecnologiaConstrocao As Integer = PorDesignacao("Tecnologia da Construção")
            Public Shared ReadOnly SegurancaHGSO As Integer = PorDesignacao("Segurança, Higiene e Saúde Ocupacional")
            Public Shared ReadOnly Qualidade As Integer = PorDesignacao("Qualidade")
            Public Shared ReadOnly ProcessoArquitectonico As Integer = PorDesignacao("Processo Arquitectónico")
            Public Shared ReadOnly PequenoFrutoMedronCitrinose As Integer = PorDesignacao("Pequenos Frutos, Medronho e Citrinos")
            Public Shared ReadOnly OrçamentacaoMedicacao As Integer = PorDesignacao("Orçamentação e Medição")
            Public Shared ReadOnly Marketing As Integer = PorDesignacao("Marketing")
            Public Shared ReadOnly JardimSPordutidade As Integer = PorDesignacao("Jardins e Produtividade")
            Public Shared ReadOnly Informatica As Integer = PorDesignacao("Informática")
            Public Shared ReadOnly FruticulturaFrutosEstimulantes As Integer = PorDesignacao("Fruticultura e Frutos Estimulantes")
            Public Shared ReadOnly ConstrucoesRurais As Integer = PorDesignacao("Construções Rurais")
            Public Shared ReadOnly ComunicacaoAdministrativa As Integer = PorDesignacao("Comunicação Administrativa")
            Public Shared ReadOnly AtendimentoComunicacao As Integer = PorDesignacao("Atendimento e Comunicação")
            Public Shared ReadOnly Agronomia As Integer = PorDesignacao("Agronomia")
            Public Shared ReadOnly TranspormacaoTransformacaoPescado As Integer = PorDesignacao("Transformação do Pescado")
            Public Shared ReadOnly TopografiaFlorestal As Integer = PorDesignacao("Topografia Florestal")
            ''' <summary>
            ''' Only a subject whose name normalizes to exactly "topografia" gives an id here;
            ''' "Topografia Florestal" above is a separate key.
            ''' </summary>
            Public Shared ReadOnly Topografia As Integer = PorDesignacao("Topografia")
            Public Shared ReadOnly TecnologiasLeitesCarness As Integer = PorDesignacao("Tecnologias dos Leites e Carnes")
            Public Shared ReadOnly TecnologiasFrutasHortícolasCereaisTuberculos As Integer = PorDesignacao("Tecnologias das Frutas, Hortícolas, Cereais e Tubérculos")
            Public Shared ReadOnly TecnicasMultimedia As Integer = PorDesignacao("Técnicas Multimédia")
            Public Shared ReadOnly TecnicasArquivo As Integer = PorDesignacao("Técnicas de Arquivo")
            ''' <summary>
            ''' The bare word gives the key "tecnicas"; since short names are keys too, whichever
            ''' loaded subject first has that full or short name supplies the id.
            ''' </summary>
            Public Shared ReadOnly Tecnicas As Integer = PorDesignacao("Técnicas")
            Public Shared ReadOnly SaudeHigieneInstalacoesAnimais As Integer = PorDesignacao("Saúde e Higiene das Instalações Animais")
            Public Shared ReadOnly SandnichoEscuteiroBoiscuteirista As Integer = PorDesignacao("Saneamento, Escoamento e Abastecimento")
            Public Shared ReadOnly RelacoesPublicas As Integer = PorDesignacao("Relações Públicas")
            Public Shared ReadOnly RedimentoRealtividadeVitiVinicola As Integer = PorDesignacao("Rendimento e Rentabilidade Vitivinícola")
            Public Shared ReadOnly RedimentoRealtividadeCerealFooder As Integer = PorDesignacao("Rendimento e Rentabilidade Cerealífera e Forrageira")
            Public Shared ReadOnly RedesCabinasPrimeirosSocorros As Integer = PorDesignacao("Redes, Cablagens e Primeiros Socorros")
            ''' <summary>
            ''' This name contains that of QuimicaAnaliticaInstrumental but is its own key,
            ''' "quimicaanaliticainstrumentalaplicadaasindustriasalimentares", resolved
            ''' independently.
            ''' </summary>
            Public Shared ReadOnly QuimicaAnaliticaInstrumentalAplicadaIndustriasAlimentares As Integer = PorDesignacao("Química Analítica Instrumental Aplicada às Indústrias Alimentares")
            Public Shared ReadOnly Psicologia As Integer = PorDesignacao("Psicologia")
            Public Shared ReadOnly ProjetoTecnologicoFlorestal As Integer = PorDesignacao("Projecto Tecnológico Florestal")
            Public Shared ReadOnly ProjetoTecnologicoAgricola As Integer = PorDesignacao("Projecto Tecnológico Agrícola")
            Public Shared ReadOnly ProjetoTecnologico As Integer = PorDesignacao("Projecto Tecnológico")
            Public Shared ReadOnly ProducaoProdutosAnimais As Integer = PorDesignacao("Produção de Produtos Animais")
            Public Shared ReadOnly ProducaoPrimáriaAgricolaEntreposto As Integer = PorDesignacao("Produção Primária Agrícola e Entreposto")
            Public Shared ReadOnly OqualidadeProdutosAnimais As Integer = PorDesignacao("Qualidade dos Produtos Animais")
            Public Shared ReadOnly OperacoesComunicacaoOrganizacoes As Integer = PorDesignacao("Operações de Comunicação nas Organizações")
            Public Shared ReadOnly NutricaoAlimentacaoAnimal As Integer = PorDesignacao("Nutrição e Alimentação Animal")
            Public Shared ReadOnly MelhoramentoOgm As Integer = PorDesignacao("Melhoramento e OGM")
            Public Shared ReadOnly Mecanização As Integer = PorDesignacao("Mecanização")
            Public Shared ReadOnly MecanizacaoAgricola As Integer = PorDesignacao("Mecanização Agrícola")
            Public Shared ReadOnly Maquinas As Integer = PorDesignacao("Máquinas")
            Public Shared ReadOnly JornalismoInformacao As Integer = PorDesignacao("Jornalismo e Informação")
            Public Shared ReadOnly Gestão As Integer = PorDesignacao("Gestão")
            Public Shared ReadOnly GeografiaAgraria As Integer = PorDesignacao("Geografia Agrária")
            Public Shared ReadOnly Geografia As Integer = PorDesignacao("Geografia")
            Public Shared ReadOnly ElectronicaIndustrial As Integer = PorDesignacao("Electrónica Industrial")
            Public Shared ReadOnly DebuxoTecnico As Integer = PorDesignacao("Debuxo Técnico")
            Public Shared ReadOnly CulturaDaInformação As Integer = PorDesignacao("Cultura da Informação")
            Public Shared ReadOnly ConversaoEnergiaEficienciaReducaoPerdas As Integer = PorDesignacao("Conversão de Energia, Eficiência e Redução de Perdas")
            Public Shared ReadOnly ConstrocoesGeometriaDescritiva As Integer = PorDesignacao("Construções de Geometria Descritiva")
            Public Shared ReadOnly Cartografia As Integer = PorDesignacao("Cartografia")
            Public Shared ReadOnly Baterias As Integer = PorDesignacao("Baterias")
            Public Shared ReadOnly AgriculturaResponsabilidadeSocialCooperativismo As Integer = PorDesignacao("Agricultura, Responsabilidade Social e Cooperativismo")
            Public Shared ReadOnly AdministracaoGestaoEmpresasAgricolas As Integer = PorDesignacao("Administração e Gestão de Empresas Agrícolas")

            ''' <summary>
            ''' The id of the subject whose full or short name is the designation, ignoring case, accents, spaces and
            ''' punctuation; 0 when the table holds none.
            ''' </summary>
            Private Shared Function PorDesignacao(designacao As String) As Integer
                ' The first call triggers TabelaDisciplinas to load the whole table; every later
                ' call only reads the dictionary it built.
                Dim id As Integer
                ' Both the designation and the table's names pass through Normaliza, so the keys
                ' compare exactly. A designation that normalizes to an empty key never matches,
                ' because Carrega stores none, and gives 0 like any other miss.
                Return If(TabelaDisciplinas.IdsPorDesignacao.TryGetValue(Normaliza(designacao), id), id, 0)
            End Function

            ''' <summary>
            ''' The subjects table read once, the first time a designation is looked up. When it cannot be read (no
            ''' database) every designation gives 0, so that the catalogue of courses still builds.
            ''' </summary>
            Private NotInheritable Class TabelaDisciplinas
                ''' <summary>
                ''' A shared field initializer runs once, on first use of this class. Because
                ''' Carrega catches its own exceptions, the initialization completes and every later
                ''' lookup sees a dictionary, empty or partial if the read failed.
                ''' </summary>
                Friend Shared ReadOnly IdsPorDesignacao As Dictionary(Of String, Integer) = Carrega()

                Private Shared Function Carrega() As Dictionary(Of String, Integer)
                    Dim ids As New Dictionary(Of String, Integer)
                    Try
                        ' Each row of the loaded collection contributes up to two keys, its full
                        ' name and its short name, both mapping to its Pk_Disciplina.
                        For Each d As InovarDal.DALENSINOBASICO.Disciplina In New InovarDal.DALENSINOBASICO.DisciplinaCollection().Load()
                            ' NomeExtenso comes first, so when a row's two names normalize alike
                            ' only one entry is added.
                            For Each texto As String In {d.NomeExtenso, d.NomeReduzido}
                                Dim chave = Normaliza(texto)
                                ' The first row to produce a key keeps it, in load order. If two
                                ' subjects share a name, or one's short name equals another's full
                                ' name, the later one is never found under it. Empty keys are
                                ' skipped, so null names or names with no letters or digits do not
                                ' all collapse onto one id.
                                If chave <> "" AndAlso Not ids.ContainsKey(chave) Then ids.Add(chave, d.Pk_Disciplina)
                            Next
                        Next
                    Catch ex As Exception
                        ' Rows added before the failure stay in ids and are returned. A read that
                        ' breaks partway therefore leaves some designations resolved and the rest
                        ' at 0; only the message is traced.
                        Trace.TraceWarning("Curso.Disciplina: subjects table not read: " & ex.Message)
                    End Try
                    Return ids
                End Function
            End Class

            Private Shared Function Normaliza(texto As String) As String
                ' Null and empty both give "", the key Carrega skips.
                If String.IsNullOrEmpty(texto) Then Return ""
                Dim sb As New StringBuilder
                ' FormD splits an accented letter into its base letter and a combining mark. The
                ' mark is not a letter or digit, so it is dropped along with spaces and
                ' punctuation: "Geografia Aplicada à Agricultura" becomes
                ' "geografiaaplicadaaagricultura" and "Segurança, Higiene" becomes
                ' "segurancahigiene".
                For Each c In texto.Normalize(NormalizationForm.FormD)
                    ' Lowering with the invariant culture keeps keys the same whatever the current
                    ' culture. A consequence is that names differing only in spacing or
                    ' punctuation, such as "Pequenos Frutos, Medronho" and "Pequenos Frutos
                    ' Medronho", share one key.
                    If Char.IsLetterOrDigit(c) Then sb.Append(Char.ToLowerInvariant(c))
                Next
                Return sb.ToString()
            End Function

        End Class

    End Class

End Namespace
