' Gives the Pessoal SubSonic ActiveRecord class two ways to refer to its table columns. The first
' is a set of shared properties that return a TableSchema.TableColumn by fixed position in
' Schema.Columns, here positions 63 through 130. The second is a nested Columns structure of
' shared strings that hold column names. The properties keep no state: each read indexes the
' schema collection again, so their correctness rests wholly on the column order in that schema.
' Counted from Numproc as 0, the strings in Columns follow the same order, so ActivoColumn and
' Columns.Activo both land on 63, and VencimentoPOPHColumn and Columns.VencimentoPOPH both land on
' 130.
Imports SubSonic

Namespace DALGESTREC
    Partial Public Class Pessoal
        Inherits ActiveRecord(Of Pessoal)

#Region "Columns"
        ''' <summary>
        ''' Reads Schema.Columns(63) each time it is accessed and caches nothing, so the result is
        ''' whatever the schema holds at that position at that moment. If the collection has fewer
        ''' than 64 entries, the indexer throws when this getter runs, not when the class is first
        ''' used.
        ''' </summary>
        Public Shared ReadOnly Property ActivoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(63)
            End Get
        End Property

        Public Shared ReadOnly Property ExtraColumn() As TableSchema.TableColumn
            Get
                ' Extra reads 64, one past Activo. From here on, the indices rise by exactly one
                ' per property with no gaps, so a column inserted into the schema before position
                ' 64 moves every property below onto its neighbour's column.
                Return Schema.Columns(64)
            End Get
        End Property

        Public Shared ReadOnly Property PertenceEscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(65)
            End Get
        End Property

        Public Shared ReadOnly Property PertenceZonaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(66)
            End Get
        End Property

        Public Shared ReadOnly Property DestacadoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(67)
            End Get
        End Property

        Public Shared ReadOnly Property RequisitadoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(68)
            End Get
        End Property

        Public Shared ReadOnly Property OndeEscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(69)
            End Get
        End Property

        Public Shared ReadOnly Property OndeSituacaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(70)
            End Get
        End Property

        Public Shared ReadOnly Property DataConcProfColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(71)
            End Get
        End Property

        ''' <summary>
        ''' Reads 72 because IDEscalaoGrupo is the 73rd name in Columns counted from Numproc, and
        ''' counting starts at 0. The index is always the name's position minus one, never the
        ''' position itself.
        ''' </summary>
        Public Shared ReadOnly Property IDEscalaoGrupoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(72)
            End Get
        End Property

        Public Shared ReadOnly Property DrColumn() As TableSchema.TableColumn
            Get
                ' DrColumn reads 73, while the matching Columns.Dr string is the upper-case "DR".
                ' The member name and the stored column name differ here in case, so code that
                ' matches columns by name has to use the string value, not the member name.
                Return Schema.Columns(73)
            End Get
        End Property

        Public Shared ReadOnly Property DataDRColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(74)
            End Get
        End Property

        Public Shared ReadOnly Property ClassifDRColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(75)
            End Get
        End Property

        Public Shared ReadOnly Property ProcessoTransferidoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(76)
            End Get
        End Property

        Public Shared ReadOnly Property ExoneracaoDRColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(77)
            End Get
        End Property

        Public Shared ReadOnly Property ExoneracaoColumn() As TableSchema.TableColumn
            Get
                ' Exoneracao at 78 follows ExoneracaoDR at 77, and AposentacaoData at 80 follows
                ' AposentacaoDR at 79. Each pair is two distinct columns at adjacent positions, so
                ' swapping the two indices would return the partner's column without any error.
                Return Schema.Columns(78)
            End Get
        End Property

        Public Shared ReadOnly Property AposentacaoDRColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(79)
            End Get
        End Property

        Public Shared ReadOnly Property AposentacaoDataColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(80)
            End Get
        End Property

        Public Shared ReadOnly Property LimiteIdadeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(81)
            End Get
        End Property

        Public Shared ReadOnly Property FalecimentoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(82)
            End Get
        End Property

        Public Shared ReadOnly Property SegurancaSocialColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(83)
            End Get
        End Property

        Public Shared ReadOnly Property TipoContratoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(84)
            End Get
        End Property

        Public Shared ReadOnly Property IDGrauAcademicoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(85)
            End Get
        End Property

        Public Shared ReadOnly Property VinculoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(86)
            End Get
        End Property

        Public Shared ReadOnly Property DeletedColumn() As TableSchema.TableColumn
            Get
                ' DeletedColumn reads 87, and Columns.Deleted is the 88th name from Numproc, which
                ' matches that zero-based index.
                Return Schema.Columns(87)
            End Get
        End Property

        Public Shared ReadOnly Property DataEntradaEscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(88)
            End Get
        End Property

        Public Shared ReadOnly Property NacionalidadeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(89)
            End Get
        End Property

        ''' <summary>
        ''' Distrito at 90, Concelho at 91 and Freguesia at 92 follow Nacionalidade at 89 with no
        ''' gaps. Removing any one of them from the schema shifts the later properties by one.
        ''' </summary>
        Public Shared ReadOnly Property DistritoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(90)
            End Get
        End Property

        Public Shared ReadOnly Property ConcelhoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(91)
            End Get
        End Property

        Public Shared ReadOnly Property FreguesiaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(92)
            End Get
        End Property

        Public Shared ReadOnly Property ProvimentoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(93)
            End Get
        End Property

        Public Shared ReadOnly Property EscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(94)
            End Get
        End Property

        Public Shared ReadOnly Property SituacaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(95)
            End Get
        End Property

        Public Shared ReadOnly Property DescricaoSituacaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(96)
            End Get
        End Property

        Public Shared ReadOnly Property SubstituicaoTemporariaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(97)
            End Get
        End Property

        Public Shared ReadOnly Property AcumulacaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(98)
            End Get
        End Property

        Public Shared ReadOnly Property ApoioEducativoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(99)
            End Get
        End Property

        Public Shared ReadOnly Property HorasLectivasColumn() As TableSchema.TableColumn
            Get
                ' HorasLectivasColumn at 100 and HorasNLectivasColumn at 101 are neighbours.
                ' Swapping the two indices would still compile and run but would return each
                ' other's column, because nothing checks a property's name against the column it
                ' fetches.
                Return Schema.Columns(100)
            End Get
        End Property

        Public Shared ReadOnly Property HorasNLectivasColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(101)
            End Get
        End Property

        Public Shared ReadOnly Property IDEscolaSituacaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(102)
            End Get
        End Property

        Public Shared ReadOnly Property DescontaSSColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(103)
            End Get
        End Property

        Public Shared ReadOnly Property TaxaSSColumn() As TableSchema.TableColumn
            Get
                ' TaxaSS at 104 and TaxaSSAntiga at 127 are separate columns far apart in the
                ' schema. Their similar names say nothing about their positions, which come only
                ' from the literal index in each getter.
                Return Schema.Columns(104)
            End Get
        End Property

        Public Shared ReadOnly Property BIVitalicioColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(105)
            End Get
        End Property

        Public Shared ReadOnly Property TipoCarreiraColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(106)
            End Get
        End Property

        Public Shared ReadOnly Property AbonadoNestaEscolaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(107)
            End Get
        End Property

        Public Shared ReadOnly Property TipoVencEscaloesColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(108)
            End Get
        End Property

        Public Shared ReadOnly Property NumArquivoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(109)
            End Get
        End Property

        Public Shared ReadOnly Property SegundoVinculoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(110)
            End Get
        End Property

        Public Shared ReadOnly Property CLPreColumn() As TableSchema.TableColumn
            Get
                ' CLPre through CLSec take positions 111 to 115, and ApoioPre through ApoioSec
                ' take 117 to 121. Each Apoio property's index is its CL counterpart's index plus
                ' 6, for example CL2Ciclo at 113 and Apoio2Ciclo at 119.
                Return Schema.Columns(111)
            End Get
        End Property

        Public Shared ReadOnly Property CL1CicloColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(112)
            End Get
        End Property

        Public Shared ReadOnly Property CL2CicloColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(113)
            End Get
        End Property

        Public Shared ReadOnly Property CL3CicloColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(114)
            End Get
        End Property

        Public Shared ReadOnly Property CLSecColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(115)
            End Get
        End Property

        Public Shared ReadOnly Property TipoADSEColumn() As TableSchema.TableColumn
            Get
                ' TipoADSE at 116 is the only column between the CL group and the Apoio group.
                ' Dropping it from the schema would pull all five Apoio properties, and everything
                ' after them, down by one.
                Return Schema.Columns(116)
            End Get
        End Property

        Public Shared ReadOnly Property ApoioPreColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(117)
            End Get
        End Property

        Public Shared ReadOnly Property Apoio1CicloColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(118)
            End Get
        End Property

        Public Shared ReadOnly Property Apoio2CicloColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(119)
            End Get
        End Property

        Public Shared ReadOnly Property Apoio3CicloColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(120)
            End Get
        End Property

        Public Shared ReadOnly Property ApoioSecColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(121)
            End Get
        End Property

        Public Shared ReadOnly Property InicioContratoColumn() As TableSchema.TableColumn
            Get
                ' InicioContrato at 122 and TermoContrato at 123 are adjacent, like the other
                ' pairs here, so their order in the schema decides which getter returns which
                ' column.
                Return Schema.Columns(122)
            End Get
        End Property

        Public Shared ReadOnly Property TermoContratoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(123)
            End Get
        End Property

        Public Shared ReadOnly Property CodProvimentoMEColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(124)
            End Get
        End Property

        Public Shared ReadOnly Property IDNovaCategoriaMEColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(125)
            End Get
        End Property

        Public Shared ReadOnly Property VencBaseNovaCategoriaMEColumn() As TableSchema.TableColumn
            Get
                ' VencBaseNovaCategoriaME at 126 comes directly after IDNovaCategoriaME at 125,
                ' and TaxaSSAntiga follows at 127.
                Return Schema.Columns(126)
            End Get
        End Property

        Public Shared ReadOnly Property TaxaSSAntigaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(127)
            End Get
        End Property

        Public Shared ReadOnly Property TipoIdentificacao_MeColumn() As TableSchema.TableColumn
            Get
                ' Reads 128, but the struct's matching string is "TipoIdentificacao_ME" with
                ' upper-case ME. The _Me suffix on the member is therefore not the column's own
                ' spelling, and the same holds for NumeroIdentificacao_Me at 129.
                Return Schema.Columns(128)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroIdentificacao_MeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(129)
            End Get
        End Property

        Public Shared ReadOnly Property VencimentoPOPHColumn() As TableSchema.TableColumn
            Get
                ' Reads 130, the highest index in this region, so the schema must hold at least
                ' 131 columns for every property here to resolve without an exception.
                Return Schema.Columns(130)
            End Get
        End Property
#End Region

#Region "Columns Struct"
        ''' <summary>
        ''' Holds column names as Shared String fields, reached through the type itself, as in
        ''' Pessoal.Columns.Nome, with no Columns value needed. The fields are Shared but neither
        ''' ReadOnly nor Const, so each name is one process-wide value, and assigning to it changes
        ''' the name for every caller at once.
        ''' </summary>
        Public Structure Columns
            ''' <summary>
            ''' x is the only instance field, so a Columns value carries just this Integer. None of
            ''' the name fields depend on it, because Shared fields belong to the type and not to
            ''' any value of it.
            ''' </summary>
            Public x As Integer
            ''' <summary>
            ''' Numproc is position 0 in the count that lines the names up with the column
            ''' properties. Member names and stored strings differ in places: most early strings are
            ''' upper case, such as NUMPROC and NOME, while Sexo and Telemovel keep mixed case.
            ''' </summary>
            Public Shared Numproc As String = "NUMPROC"
            Public Shared Nome As String = "NOME"
            Public Shared Sexo As String = "Sexo"
            Public Shared Data_Nas As String = "DATA_NAS"
            ''' <summary>
            ''' Data_Nas and Data_NAS1 are two separate names, DATA_NAS at 3 and DATA_NAS1 at 4. The
            ''' same suffix-1 pattern gives separate entries for DATA_EMI1, DATA_VAL1, DATATC1,
            ''' DATASAI1 and DATAINIC1.
            ''' </summary>
            Public Shared Data_NAS1 As String = "DATA_NAS1"
            Public Shared Morada As String = "MORADA"
            Public Shared Codpost As String = "CODPOST"
            Public Shared Telef As String = "TELEF"
            Public Shared Telemovel As String = "Telemovel"
            Public Shared Email As String = "EMAIL"
            Public Shared Numecan As String = "NUMECAN"
            Public Shared Numero_Bi As String = "NUMERO_BI"
            Public Shared Arquivo As String = "ARQUIVO"
            Public Shared Data_Emi As String = "DATA_EMI"
            Public Shared Data_Val As String = "DATA_VAL"
            Public Shared Data_EMI1 As String = "DATA_EMI1"
            Public Shared Data_VAL1 As String = "DATA_VAL1"
            Public Shared Estado As String = "ESTADO"
            Public Shared Docente As String = "DOCENTE"
            Public Shared Vinc As String = "VINC"
            Public Shared Nhs As String = "NHS"
            Public Shared Hcompleto As String = "HCOMPLETO"
            Public Shared Gr As String = "GR"
            Public Shared Cat As String = "CAT"
            ''' <summary>
            ''' The member is Id_Categoria but the stored string is "ID_Categoria", at position 24.
            ''' The prefix case differs between member and value, as it does for the four Id_ names
            ''' just before Activo.
            ''' </summary>
            Public Shared Id_Categoria As String = "ID_Categoria"
            Public Shared Tabela As String = "TABELA"
            Public Shared Escalao As String = "ESCALAO"
            Public Shared Cf As String = "CF"
            Public Shared Habilit As String = "HABILIT"
            Public Shared Numfil As String = "NUMFIL"
            Public Shared Nfildef As String = "NFILDEF"
            Public Shared Abonos As String = "ABONOS"
            Public Shared Escalao_Sf As String = "ESCALAO_SF"
            Public Shared Numtit As String = "NUMTIT"
            Public Shared Decdef As String = "DECDEF"
            Public Shared Consbf As String = "CONSBF"
            Public Shared Repfin As String = "REPFIN"
            Public Shared Nib As String = "NIB"
            Public Shared Banco As String = "BANCO"
            Public Shared Balcao As String = "BALCAO"
            Public Shared Numero_Cga As String = "NUMERO_CGA"
            Public Shared Taxairs As String = "TAXAIRS"
            Public Shared Numeroadse As String = "NUMEROADSE"
            Public Shared Indice As String = "INDICE"
            Public Shared Numassp As String = "NUMASSP"
            Public Shared Caixa_Me As String = "CAIXA_ME"
            Public Shared Caixa_Mf As String = "CAIXA_MF"
            Public Shared Seguro As String = "SEGURO"
            Public Shared SEGURO2 As String = "SEGURO2"
            Public Shared Sindicato As String = "SINDICATO"
            Public Shared Num_Sindic As String = "NUM_SINDIC"
            Public Shared Datatc As String = "DATATC"
            Public Shared Datasai As String = "DATASAI"
            Public Shared Datainic As String = "DATAINIC"
            Public Shared DATATC1 As String = "DATATC1"
            Public Shared DATASAI1 As String = "DATASAI1"
            Public Shared DATAINIC1 As String = "DATAINIC1"
            Public Shared Situac As String = "SITUAC"
            Public Shared Obs As String = "OBS"
            ''' <summary>
            ''' Id_EstadoCivil, Id_CodPostal, Id_Arquivo and Id_FuncResponsavel sit at 59 to 62 and
            ''' store names beginning with ID_. They are the last names before the stretch that the
            ''' column properties read.
            ''' </summary>
            Public Shared Id_EstadoCivil As String = "ID_EstadoCivil"
            Public Shared Id_CodPostal As String = "ID_CodPostal"
            Public Shared Id_Arquivo As String = "ID_Arquivo"
            Public Shared Id_FuncResponsavel As String = "ID_FuncResponsavel"
            ''' <summary>
            ''' Activo opens the stretch that the column properties index. It is at 63 counted from
            ''' Numproc, and each following line adds one, up to VencimentoPOPH at 130. Inserting a
            ''' name above this line would break that count for every property.
            ''' </summary>
            Public Shared Activo As String = "Activo"
            Public Shared Extra As String = "Extra"
            Public Shared PertenceEscola As String = "PertenceEscola"
            Public Shared PertenceZona As String = "PertenceZona"
            Public Shared Destacado As String = "Destacado"
            Public Shared Requisitado As String = "Requisitado"
            Public Shared OndeEscola As String = "OndeEscola"
            Public Shared OndeSituacao As String = "OndeSituacao"
            Public Shared DataConcProf As String = "DataConcProf"
            Public Shared IDEscalaoGrupo As String = "IDEscalaoGrupo"
            ''' <summary>
            ''' Dr stores "DR", which makes it the pair DrColumn reads at 73. Lookups that match on
            ''' name will only find this column through the string, not through the member name.
            ''' </summary>
            Public Shared Dr As String = "DR"
            Public Shared DataDR As String = "DataDR"
            Public Shared ClassifDR As String = "ClassifDR"
            Public Shared ProcessoTransferido As String = "ProcessoTransferido"
            Public Shared ExoneracaoDR As String = "ExoneracaoDR"
            Public Shared Exoneracao As String = "Exoneracao"
            Public Shared AposentacaoDR As String = "AposentacaoDR"
            Public Shared AposentacaoData As String = "AposentacaoData"
            Public Shared LimiteIdade As String = "LimiteIdade"
            Public Shared Falecimento As String = "Falecimento"
            Public Shared SegurancaSocial As String = "SegurancaSocial"
            Public Shared TipoContrato As String = "TipoContrato"
            Public Shared IDGrauAcademico As String = "IDGrauAcademico"
            Public Shared Vinculo As String = "Vinculo"
            ''' <summary>
            ''' Deleted is at 87 by this count, equal to the index DeletedColumn reads.
            ''' </summary>
            Public Shared Deleted As String = "Deleted"
            Public Shared DataEntradaEscola As String = "DataEntradaEscola"
            Public Shared Nacionalidade As String = "Nacionalidade"
            Public Shared Distrito As String = "Distrito"
            Public Shared Concelho As String = "Concelho"
            Public Shared Freguesia As String = "Freguesia"
            Public Shared Provimento As String = "Provimento"
            Public Shared Escola As String = "Escola"
            Public Shared Situacao As String = "Situacao"
            Public Shared DescricaoSituacao As String = "DescricaoSituacao"
            Public Shared SubstituicaoTemporaria As String = "SubstituicaoTemporaria"
            Public Shared Acumulacao As String = "Acumulacao"
            Public Shared ApoioEducativo As String = "ApoioEducativo"
            Public Shared HorasLectivas As String = "HorasLectivas"
            Public Shared HorasNLectivas As String = "HorasNLectivas"
            Public Shared IDEscolaSituacao As String = "IDEscolaSituacao"
            Public Shared DescontaSS As String = "DescontaSS"
            Public Shared TaxaSS As String = "TaxaSS"
            Public Shared BIVitalicio As String = "BIVitalicio"
            Public Shared TipoCarreira As String = "TipoCarreira"
            Public Shared AbonadoNestaEscola As String = "AbonadoNestaEscola"
            Public Shared TipoVencEscaloes As String = "TipoVencEscaloes"
            Public Shared NumArquivo As String = "NumArquivo"
            Public Shared SegundoVinculo As String = "SegundoVinculo"
            ''' <summary>
            ''' CLPre through CLSec, then TipoADSE, then ApoioPre through ApoioSec run from 111 to
            ''' 121 in the same order the properties use. The struct and the getters agree only as
            ''' long as both keep this sequence.
            ''' </summary>
            Public Shared CLPre As String = "CLPre"
            Public Shared CL1Ciclo As String = "CL1Ciclo"
            Public Shared CL2Ciclo As String = "CL2Ciclo"
            Public Shared CL3Ciclo As String = "CL3Ciclo"
            Public Shared CLSec As String = "CLSec"
            Public Shared TipoADSE As String = "TipoADSE"
            Public Shared ApoioPre As String = "ApoioPre"
            Public Shared Apoio1Ciclo As String = "Apoio1Ciclo"
            Public Shared Apoio2Ciclo As String = "Apoio2Ciclo"
            Public Shared Apoio3Ciclo As String = "Apoio3Ciclo"
            Public Shared ApoioSec As String = "ApoioSec"
            Public Shared InicioContrato As String = "InicioContrato"
            Public Shared TermoContrato As String = "TermoContrato"
            Public Shared CodProvimentoME As String = "CodProvimentoME"
            Public Shared IDNovaCategoriaME As String = "IDNovaCategoriaME"
            Public Shared VencBaseNovaCategoriaME As String = "VencBaseNovaCategoriaME"
            Public Shared TaxaSSAntiga As String = "TaxaSSAntiga"
            ''' <summary>
            ''' The stored strings end in _ME while the members end in _Me. Code that builds names
            ''' from member text would get the case wrong, and the string value is the spelling to
            ''' use.
            ''' </summary>
            Public Shared TipoIdentificacao_Me As String = "TipoIdentificacao_ME"
            Public Shared NumeroIdentificacao_Me As String = "NumeroIdentificacao_ME"
            ''' <summary>
            ''' VencimentoPOPH, the last name, sits at 130 by the same count, equal to the index
            ''' VencimentoPOPHColumn reads. A name added after it would take 131, and its getter
            ''' would need that index.
            ''' </summary>
            Public Shared VencimentoPOPH As String = "VencimentoPOPH"
        End Structure
#End Region
    End Class
End Namespace
