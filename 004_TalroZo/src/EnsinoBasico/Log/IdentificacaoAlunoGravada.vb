' Turns stored log entries for saved pupil identification records into a filtered list of log
' items. GetLog reads every stored type name listed for this handler's LogType. For each entry it
' recovers the logged record either as the typed object or by parsing its text as JSON. It looks
' up the school, nationality, postal code and transport names and copies everything into a DTOLog.
' Only records that pass the process number and name filters get father and mother data and are
' returned; DTOLog then offers the logger, time, IP, a one-line identifier and a text dump of the
' nested DTO.
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports ServiceStack.Text
Imports ServiceStack

Namespace EnsinoBasico.Log
    ''' <summary>
    ''' Log type handler for pupil identification saves; every working object is built fresh inside
    ''' each GetLog call, so an instance keeps nothing between calls.
    ''' </summary>
    Class IdentificacaoAlunoGravada
        Implements ILogType

        ''' <summary>
        ''' Key passed to API.ListarTipos in GetLog to find which stored log type names belong to
        ''' this handler.
        ''' </summary>
        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.GravaIdentificacaoAluno
            End Get
        End Property

        ''' <summary>
        ''' Lists the two query fields GetLog applies, NumeroProcesso and NomeAluno; any other field
        ''' of the query has no effect there.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {API.Filtro.NumeroProcesso, API.Filtro.NomeAluno}
            End Get
        End Property

        ''' <summary>
        ''' Returns a new list on each call, empty rather than Nothing when there are no entries or
        ''' no matches. Results follow the order of the type names and, within each, the order in
        ''' which LogService yields items.
        ''' </summary>
        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim l As New List(Of I)
            Dim logs As New LogService("", "")

            ' One log type may map to several stored type names, so each one is read and merged
            ' into the same list.
            For Each tipo As String In API.ListarTipos(LogType)

                For Each s As LogService.LogItem In logs.GetLogAsSubSonicWithDetails(Of DALIDENT.IdentAluno)(tipo)

                    ' An item may hold the record already typed or only as serialized text; the
                    ' cast is tried first and the JSON parse of its string form is the fallback.
                    Dim current As DALIDENT.IdentAluno = TryCast(s.Obj, DALIDENT.IdentAluno)

                    If current Is Nothing Then
                        current = s.Obj.ToString().FromJson(Of DALIDENT.IdentAluno)()
                    End If

                    ' A record that neither casts nor parses is skipped quietly instead of
                    ' stopping the whole listing.
                    If (current Is Nothing) Then
                        Continue For
                    End If

                    ' Only the audit metadata is copied here; the pupil part is filled below for
                    ' every record, while father and mother are filled only for records that pass
                    ' the filters.
                    Dim r As New TalroZo.EnsinoBasico.Log.IdentificacaoAlunoGravada.DTOLog With {.CreatedBy = s.CreatedBy, .CreatedOn = s.CreatedOn, .IP = s.IP
                                               }

                    'Preenchimento do aluno
                    Dim escola As New DALIDENT.Escola(current.Fk_Escola)
                    ' Each lookup is built from its id for every record, including records the
                    ' filters reject later, so a long log costs one lookup per id field per entry;
                    ' the resolved names are stored next to the raw ids in the DTO.
                    Dim nacionalidade As New DALMISI.Nacionalidade_Misi(current.Id_Nacionalidade)
                    Dim naturalidade As New DALMISI.Nacionalidade_Misi(current.Id_Naturalidade)
                    Dim naturalidadePai As New DALMISI.Nacionalidade_Misi(current.Id_NaturalidadePais)
                    Dim codigoPostal As New DALMISI.T_Codigos_Postai(current.Id_Codigo_Postal)
                    Dim tipoTransporte As New DALMISI.TipoTransporte(current.Codigo_Transporte)

                    ' The pupil gets TELEFONE1, while TELEFONE2 and TELEFONE3 go to the father's
                    ' and mother's Telefone further down.
                    r.Data.OAluno = New DTO.Aluno With {.Nome = current.Nome,
                     .NumeroProcesso = current.NumeroProcesso,
                     .Sexo = current.Sexo,
                     .Nascimento = current.Nascimento,
                     .Bi = current.Bi,
                     .DataBi = current.Data_Bi,
                     .Residencia = current.Residencia,
                     .Telefone1 = current.TELEFONE1,
                     .Fax = current.Fax,
                     .Email = current.Email,
                     .Deslocado = current.Deslocado,
                     .TempoPercurso = current.Tempo_Percurso,
                     .NumeroBeneficiario = current.N_Benef,
                     .Fotografia = current.Fotografia,
                     .IdServicoSocial = current.Id_Servico_Social,
                     .IdNaturalidade = current.Id_Naturalidade,
                     .Naturalidade = naturalidade.Nacionalidade,
                     .IdNacionalidade = current.Id_Nacionalidade,
                     .Nacionalidade = nacionalidade.Nacionalidade,
                     .IdCodigoPostal = current.Id_Codigo_Postal,
                     .CodigoPostal = codigoPostal.Codigo,
                     .CodigoDeficiencia = current.Codigo_Deficiencia,
                     .CodigoTransporte = current.Codigo_Transporte,
                     .Transporte = tipoTransporte.Designacao,
                     .IdUtilizador = current.Id_Utilizador,
                     .IdPosto = current.Id_Posto,
                     .IdGrupoCultural = current.Id_GrupoCultural,
                     .IdNaturalidadePais = current.Id_NaturalidadePais,
                     .NaturalidadePais = naturalidadePai.Nacionalidade,
                     .Observacoes = current.Observ,
                     .Telemovel = current.Telemovel,
                     .IdArquivo = current.Id_Arquivo,
                     .Passaporte = current.Passaporte,
                     .Cedula = current.Cedula,
                     .NElementosAgregado = current.NElementosAgregado,
                     .NIF = current.NFiscal,
                     .IdFreguesiaResidencia = current.Id_Freguesia_Residencia,
                     .SubsidioEntidade = current.SubsidioEntidade,
                     .SubsidioNumero = current.SubsidioNumero,
                     .Nib = current.Nib,
                     .IdTipoDocIdent = current.Id_TipoDocIdent,
                     .NArquivoMorto = current.NArquivoMorto,
                     .OutroDocIdent = current.OutroDocIdent,
                     .IdEscola = current.Fk_Escola,
                     .NomeEscola = escola.NomeEscola,
                     .BoletimVacinasActualizado = current.BoletimVacinasActualizado,
                     .DataProximaVacina = current.DataProximaVacina,
                     .ValidadeDocIdent = current.ValidadeDocIdent,
                     .Iban = current.Iban,
                     .SwiftBic = current.Swift_Bic,
                     .Data_Alt = current.Data_Alt,
                     .Hora_Alt = current.Hora_Alt
                    }

                    ' Zero means no process filter, and a positive value must match exactly; a
                    ' negative value fails both branches, so no record passes. Example: a query of
                    ' 1234 keeps only records with process 1234, and a query of 0 keeps all of
                    ' them.
                    Dim anyAlunos As Boolean = (query.NumeroProcesso > 0 AndAlso current.NumeroProcesso = query.NumeroProcesso) OrElse (query.NumeroProcesso = 0)
                    ' An empty query name matches every record. Otherwise the record's name must
                    ' be non-empty and, after both sides pass through NormComp2, must contain the
                    ' query as a substring, so part of a name finds every record whose name
                    ' includes that part.
                    Dim anyNome As Boolean = (Not (query.NomeAluno.NullOrEmpty OrElse current.Nome.NullOrEmpty) AndAlso current.Nome.NormComp2.Contains(query.NomeAluno.NormComp2)) _
                    OrElse query.NomeAluno.NullOrEmpty

                    ' Both filters must hold; rejected records are dropped here, so every item
                    ' added has its pupil, father and mother parts filled.
                    If (anyAlunos AndAlso anyNome) Then

                        ' Father lookups are built only for records that passed the filters,
                        ' unlike the pupil lookups above.
                        Dim nacPai As New DALMISI.Nacionalidade_Misi(current.Id_Nacionalidade_Pai)
                        Dim natPai As New DALMISI.Nacionalidade_Misi(current.Id_Naturalidade_Pai)

                        r.Data.OPai = New DTO.Pai With {.Pai = current.Pai,
                     .CodigoNivelPai = current.Codigo_Nivel_Pai,
                     .CodigoSocioPai = current.Codigo_Socio_Pai,
                     .CodigoProfPai = current.Codigo_Prof_Pai,
                     .NFiscalPai = current.NFiscalPAI,
                     .IdNacionalidadePai = current.Id_Nacionalidade_Pai,
                     .NacionalidadePai = nacPai.Nacionalidade,
                     .IdSituacaoEmpPai = current.Id_SituacaoEmp_Pai,
                     .IdNaturalidadePai = current.Id_Naturalidade_Pai,
                     .NaturalidadePai = natPai.Nacionalidade,
                     .FalecidoPai = current.Falecido_Pai,
                     .EmailPai = current.Email_Pai,
                     .TelemovelPai = current.Telemovel_Pai,
                     .EntidadeEmpregadoraPai = current.EntidadeEmpregadoraPai,
                     .Telefone = current.TELEFONE2
                    }

                        'Preenchimento da mae
                        Dim nacMae As New DALMISI.Nacionalidade_Misi(current.Id_Nacionalidade_Mae)
                        ' The mother block mirrors the father block, using the _Mae fields and
                        ' TELEFONE3.
                        Dim natMae As New DALMISI.Nacionalidade_Misi(current.Id_Naturalidade_Mae)
                        r.Data.AMae = New DTO.Mae With {.Mae = current.Mae,
                     .CodigoNivelMae = current.Codigo_Nivel_Mae,
                     .CodigoSocioMae = current.Codigo_Socio_Mae,
                     .CodigoProfMae = current.Codigo_Prof_Mae,
                     .NFiscalMAE = current.NFiscalMAE,
                     .IdNacionalidadeMae = current.Id_Nacionalidade_Mae,
                     .NacionalidadeMae = nacMae.Nacionalidade,
                     .IdSituacaoEmpMae = current.Id_SituacaoEmp_Mae,
                     .IdNaturalidadeMae = current.Id_Naturalidade_Mae,
                     .NaturalidadeMae = natMae.Nacionalidade,
                     .FalecidoMae = current.Falecido_Mae,
                     .EmailMae = current.Email_Mae,
                     .TelemovelMae = current.Telemovel_Mae,
                     .EntidadeEmpregadoraMae = current.EntidadeEmpregadoraMae,
                     .Telefone = current.TELEFONE3
                    }

                        ' A new DTOLog is created for each record, so the returned items share no
                        ' state with each other.
                        l.Add(r)
                    End If
                Next
            Next

            Return l
        End Function

        ''' <summary>
        ''' Log entry returned by GetLog: audit metadata (who, when, IP) plus the nested DTO, with
        ''' two text forms for display.
        ''' </summary>
        Class DTOLog
            Implements I

            Private _CreatedBy As String
            Private _CreatedOn As Date
            Private _IP As String
            ''' <summary>
            ''' Created together with the instance, so Data and the three parts that DTO creates are
            ''' never Nothing, even before GetLog fills them.
            ''' </summary>
            Private _Data As DTO = New DTO

            Property CreatedBy As String Implements I.CreatedBy
                Get
                    Return Me._CreatedBy
                End Get
                Set(value As String)
                    Me._CreatedBy = value
                End Set
            End Property

            Property CreatedOn As Date Implements I.CreatedOn
                Get
                    Return Me._CreatedOn
                End Get
                Set(value As Date)
                    Me._CreatedOn = value
                End Set
            End Property

            ''' <summary>
            ''' A read-only reference; GetLog fills it by replacing OAluno, OPai and AMae on the
            ''' existing DTO rather than swapping the DTO itself.
            ''' </summary>
            Friend ReadOnly Property Data As DTO
                Get
                    Return _Data
                End Get
            End Property

            Function FriendlyID() As String Implements I.FriendlyID
                ' Joins labelled values with a comma and a space, giving for example "Nº Processo:
                ' 1234, Aluno: ..., Escola: ...". Numeric fields appear as their text form, and a
                ' Nothing string shows as an empty value after its label, because & treats Nothing
                ' as empty.
                Return String.Join(", ", {"Nº Processo: " & _Data.OAluno.NumeroProcesso,
                                          "Aluno: " & _Data.OAluno.Nome,
                                          "B.I.: " & _Data.OAluno.Bi,
                                          "Email: " & _Data.OAluno.Email,
                                          "NIF: " & _Data.OAluno.NIF,
                                          "Pai: " & _Data.OPai.Pai,
                                          "Mae: " & _Data.AMae.Mae,
                                          "Escola: " & _Data.OAluno.NomeEscola})
            End Function

            Function PrettyPrint() As String Implements I.PrettyPrint
                ' Uses ServiceStack's TypeSerializer.Dump to turn the whole DTO, with all three
                ' parts, into readable text.
                Return ServiceStack.Text.TypeSerializer.Dump(_Data)
            End Function

            Public Property IP As String Implements I.IP
                Get
                    Return _IP
                End Get
                Set(value As String)
                    _IP = value
                End Set
            End Property

        End Class

        ''' <summary>
        ''' Snapshot of one saved identification, split into pupil, father and mother parts; each
        ''' part starts as an empty instance until GetLog replaces it.
        ''' </summary>
        Friend Class DTO

            Property OAluno As Aluno = New Aluno
            Property OPai As Pai = New Pai
            Property AMae As Mae = New Mae

            ''' <summary>
            ''' Pupil fields: the record's raw ids sit alongside names resolved through lookups,
            ''' such as Naturalidade, Nacionalidade, CodigoPostal, Transporte and NomeEscola.
            ''' </summary>
            Class Aluno

                Property Nome As String

                Property NumeroProcesso As Integer

                Property Sexo As String

                Property Nascimento As DateTime

                Property Bi As Integer

                Property DataBi As DateTime

                Property Residencia As String

                Property Telefone1 As String

                Property Fax As String

                Property Email As String

                Property Deslocado As Boolean

                Property TempoPercurso As Integer

                Property NumeroBeneficiario As String

                Property Fotografia As Boolean

                Property IdServicoSocial As Integer

                Property IdNaturalidade As Integer

                Property Naturalidade As String

                Property IdNacionalidade As Integer

                Property Nacionalidade As String

                Property IdCodigoPostal As Integer

                Property CodigoPostal As String

                Property CodigoDeficiencia As Integer

                Property CodigoTransporte As Integer

                Property Transporte As String

                Property IdUtilizador As Integer

                Property IdPosto As Integer

                Property IdGrupoCultural As Integer

                Property IdNaturalidadePais As Integer

                Property NaturalidadePais As String

                Property Observacoes As String

                Property Telemovel As String

                Property IdArquivo As Integer

                Property Passaporte As String

                Property Cedula As String

                Property NElementosAgregado As Integer

                ''' <summary>
                ''' Filled from the record's NFiscal field and also shown in FriendlyID.
                ''' </summary>
                Property NIF As Integer

                Property IdFreguesiaResidencia As Integer

                Property SubsidioEntidade As Integer

                Property SubsidioNumero As String

                Property Nib As String

                Property IdTipoDocIdent As Integer

                Property NArquivoMorto As String

                Property OutroDocIdent As String

                Property IdEscola As Integer

                Property NomeEscola As String

                Property BoletimVacinasActualizado As Boolean

                Property DataProximaVacina As Date

                Property ValidadeDocIdent As DateTime

                Property Iban As String

                Property SwiftBic As String

                Property Data_Alt As Date

                Property Hora_Alt As Date

            End Class

            ''' <summary>
            ''' Father fields; GetLog fills them, including the nationality and birthplace names
            ''' from lookups, only for records that pass its filters.
            ''' </summary>
            Class Pai
                Property Pai As String

                Property CodigoNivelPai As Integer

                Property CodigoSocioPai As Integer

                Property CodigoProfPai As Integer

                Property NFiscalPai As Integer

                Property IdNacionalidadePai As Integer

                Property NacionalidadePai As String

                Property IdSituacaoEmpPai As Integer

                Property IdNaturalidadePai As Integer

                Property NaturalidadePai As String

                Property FalecidoPai As Boolean

                Property EmailPai As String

                Property TelemovelPai As String

                Property EntidadeEmpregadoraPai As String

                Property Telefone As String

            End Class

            ''' <summary>
            ''' Mother fields, with the same shape as Pai and filled under the same filter
            ''' condition.
            ''' </summary>
            Class Mae
                Property Mae As String

                Property CodigoNivelMae As Integer

                Property CodigoSocioMae As Integer

                Property CodigoProfMae As Integer

                Property NFiscalMAE As Integer

                Property IdNacionalidadeMae As Integer

                Property NacionalidadeMae As String

                Property IdSituacaoEmpMae As Integer

                Property IdNaturalidadeMae As Integer

                Property NaturalidadeMae As String

                Property FalecidoMae As Boolean

                Property EmailMae As String

                Property TelemovelMae As String

                Property EntidadeEmpregadoraMae As String

                Property Telefone As String

            End Class

        End Class

    End Class
End Namespace
