' Writes rows of the Pessoal table through SubSonic's ActiveRecord base class and exposes typed
' handles to the table's schema columns. Insert and Update follow one pattern. Each builds a new
' Pessoal object, copies every argument onto the property of the same name, then calls Save with
' the current user's name. That name comes from the ASP.NET request when there is one and from the
' thread principal otherwise. Update adds two steps: it sets Numproc from its first argument and
' clears IsNew, so Save writes to an existing row instead of adding one. The column properties
' read the shared Schema by fixed position, so they stay correct only while the schema's column
' order stays the same.
Imports SubSonic
Imports SubSonic.Utilities

Namespace DALGESTREC

    '''<summary>
    '''This is an ActiveRecord class which wraps the Pessoal table.
    '''</summary>
    Partial Public Class Pessoal
        Inherits ActiveRecord(Of Pessoal)

#Region "Insert and Update Methods"

        '''<summary>
        '''Inserts a record, can be used with the Object Data Source
        '''</summary>
        Public Shared Sub Insert(varNome As String, varSexo As String, varData_Nas As DateTime, varData_NAS1 As String, varMorada As String, varCodpost As String, varTelef As String, varTelemovel As String, varEmail As String, varNumecan As String, varNumero_Bi As Double, varArquivo As String, varData_Emi As DateTime, varData_Val As DateTime, varData_EMI1 As String, varData_VAL1 As String, varEstado As String, varDocente As String, varVinc As String, varNhs As Double, varHcompleto As Double, varGr As String, varCat As String, varId_Categoria As Integer, varTabela As Double, varEscalao As String, varCf As Double, varHabilit As String, varNumfil As Double, varNfildef As Double, varAbonos As Double, varEscalao_Sf As Double, varNumtit As Double, varDecdef As String, varConsbf As String, varRepfin As String, varNib As String, varBanco As String, varBalcao As String, varNumero_Cga As Double, varTaxairs As Double, varNumeroadse As String, varIndice As Double, varNumassp As Double, varCaixa_Me As Double, varCaixa_Mf As Double, varSeguro As Double, varSEGURO2 As Double, varSindicato As Double, varNum_Sindic As Double, varDatatc As DateTime, varDatasai As DateTime, varDatainic As DateTime, varDATATC1 As String, varDATASAI1 As String, varDATAINIC1 As String, varSituac As String, varObs As String, varId_EstadoCivil As Integer, varId_CodPostal As Integer, varId_Arquivo As Integer, varId_FuncResponsavel As Integer, varActivo As Boolean, varExtra As String, varPertenceEscola As Boolean, varPertenceZona As Boolean, varDestacado As Boolean, varRequisitado As Boolean, varOndeEscola As String, varOndeSituacao As String, varDataConcProf As DateTime, varIDEscalaoGrupo As Integer, varDr As String, varDataDR As DateTime, varClassifDR As String, varProcessoTransferido As String, varExoneracaoDR As String, varExoneracao As DateTime, varAposentacaoDR As String, varAposentacaoData As DateTime, varLimiteIdade As DateTime, varFalecimento As DateTime, varSegurancaSocial As String, varTipoContrato As String, varIDGrauAcademico As Integer, varVinculo As Integer, varDeleted As Boolean, varDataEntradaEscola As DateTime, varNacionalidade As Integer, varDistrito As Integer, varConcelho As Integer, varFreguesia As Integer, varProvimento As Integer, varEscola As Integer, varSituacao As Integer, varDescricaoSituacao As String, varSubstituicaoTemporaria As Boolean, varAcumulacao As String, varApoioEducativo As Boolean, varHorasLectivas As Integer, varHorasNLectivas As Integer, varIDEscolaSituacao As Integer, varDescontaSS As Boolean, varTaxaSS As Integer, varBIVitalicio As Boolean, varTipoCarreira As Integer, varAbonadoNestaEscola As Boolean, varTipoVencEscaloes As Integer, varNumArquivo As String, varSegundoVinculo As Integer, varCLPre As Integer, varCL1Ciclo As Integer, varCL2Ciclo As Integer, varCL3Ciclo As Integer, varCLSec As Integer, varTipoADSE As Integer, varApoioPre As Integer, varApoio1Ciclo As Integer, varApoio2Ciclo As Integer, varApoio3Ciclo As Integer, varApoioSec As Integer, varInicioContrato As DateTime, varTermoContrato As DateTime, varCodProvimentoME As String, varIDNovaCategoriaME As Integer, varVencBaseNovaCategoriaME As Double, varTaxaSSAntiga As Integer, varTipoIdentificacao_Me As Integer, varNumeroIdentificacao_Me As String, varVencimentoPOPH As Boolean)
            ' Insert works on a freshly constructed object and never touches IsNew or Numproc.
            ' Save therefore runs in whatever mode a new object starts in, and Numproc keeps the
            ' value the new object was created with. Every other field is taken from the
            ' arguments.
            Dim item As New Pessoal()

            ' The assignments copy arguments one to one, with no validation or conversion. String
            ' arguments may be Nothing and pass through unchanged. Date, number and Boolean
            ' parameters are value types, so an omitted value arrives as DateTime.MinValue, zero
            ' or False, never as Nothing.
            item.Nome = varNome
            item.Sexo = varSexo
            ' Several dates are taken twice: once as a DateTime and once as a String whose name
            ' ends in 1. Data_Nas and Data_NAS1 here are one such pair, and Data_Emi, Data_Val,
            ' Datatc, Datasai and Datainic follow the same scheme. The two forms are assigned
            ' separately, and nothing here checks that they describe the same date.
            item.Data_Nas = varData_Nas
            item.Data_NAS1 = varData_NAS1
            item.Morada = varMorada
            item.Codpost = varCodpost
            item.Telef = varTelef
            item.Telemovel = varTelemovel
            item.Email = varEmail
            item.Numecan = varNumecan
            item.Numero_Bi = varNumero_Bi
            item.Arquivo = varArquivo
            item.Data_Emi = varData_Emi
            item.Data_Val = varData_Val
            item.Data_EMI1 = varData_EMI1
            item.Data_VAL1 = varData_VAL1
            item.Estado = varEstado
            item.Docente = varDocente
            item.Vinc = varVinc
            item.Nhs = varNhs
            item.Hcompleto = varHcompleto
            item.Gr = varGr
            item.Cat = varCat
            ' Cat is a String and Id_Categoria an Integer, set from separate arguments. Changing
            ' one does not update the other, so a caller changing the category has to pass
            ' consistent values for both.
            item.Id_Categoria = varId_Categoria
            item.Tabela = varTabela
            item.Escalao = varEscalao
            item.Cf = varCf
            item.Habilit = varHabilit
            item.Numfil = varNumfil
            item.Nfildef = varNfildef
            item.Abonos = varAbonos
            item.Escalao_Sf = varEscalao_Sf
            item.Numtit = varNumtit
            item.Decdef = varDecdef
            item.Consbf = varConsbf
            item.Repfin = varRepfin
            item.Nib = varNib
            item.Banco = varBanco
            item.Balcao = varBalcao
            item.Numero_Cga = varNumero_Cga
            item.Taxairs = varTaxairs
            item.Numeroadse = varNumeroadse
            item.Indice = varIndice
            item.Numassp = varNumassp
            item.Caixa_Me = varCaixa_Me
            item.Caixa_Mf = varCaixa_Mf
            item.Seguro = varSeguro
            item.SEGURO2 = varSEGURO2
            item.Sindicato = varSindicato
            item.Num_Sindic = varNum_Sindic
            item.Datatc = varDatatc
            item.Datasai = varDatasai
            item.Datainic = varDatainic
            item.DATATC1 = varDATATC1
            item.DATASAI1 = varDATASAI1
            item.DATAINIC1 = varDATAINIC1
            item.Situac = varSituac
            item.Obs = varObs
            item.Id_EstadoCivil = varId_EstadoCivil
            item.Id_CodPostal = varId_CodPostal
            item.Id_Arquivo = varId_Arquivo
            ' Up to this line the assignment order matches the Column accessors further down. Nome
            ' is index 1 and Id_FuncResponsavel is index 62, while Numproc at index 0 is set only
            ' by Update.
            item.Id_FuncResponsavel = varId_FuncResponsavel
            ' Activo, PertenceEscola, PertenceZona, Destacado and Requisitado are independent
            ' Boolean columns. Nothing here rejects any combination of them, such as Destacado and
            ' Requisitado both True.
            item.Activo = varActivo
            item.Extra = varExtra
            item.PertenceEscola = varPertenceEscola
            item.PertenceZona = varPertenceZona
            item.Destacado = varDestacado
            item.Requisitado = varRequisitado
            item.OndeEscola = varOndeEscola
            item.OndeSituacao = varOndeSituacao
            item.DataConcProf = varDataConcProf
            item.IDEscalaoGrupo = varIDEscalaoGrupo
            item.Dr = varDr
            item.DataDR = varDataDR
            item.ClassifDR = varClassifDR
            item.ProcessoTransferido = varProcessoTransferido
            item.ExoneracaoDR = varExoneracaoDR
            ' Exoneracao, AposentacaoData, LimiteIdade and Falecimento are plain DateTime values,
            ' so every call supplies a date for each of them. If the caller passed Nothing, that
            ' date is DateTime.MinValue, and no separate argument says the event did not happen.
            item.Exoneracao = varExoneracao
            item.AposentacaoDR = varAposentacaoDR
            item.AposentacaoData = varAposentacaoData
            item.LimiteIdade = varLimiteIdade
            item.Falecimento = varFalecimento
            item.SegurancaSocial = varSegurancaSocial
            item.TipoContrato = varTipoContrato
            item.IDGrauAcademico = varIDGrauAcademico
            item.Vinculo = varVinculo
            ' Deleted comes from the caller like any other field, so Insert can create a row that
            ' is already flagged Deleted.
            item.Deleted = varDeleted
            item.DataEntradaEscola = varDataEntradaEscola
            item.Nacionalidade = varNacionalidade
            item.Distrito = varDistrito
            item.Concelho = varConcelho
            item.Freguesia = varFreguesia
            item.Provimento = varProvimento
            item.Escola = varEscola
            item.Situacao = varSituacao
            item.DescricaoSituacao = varDescricaoSituacao
            item.SubstituicaoTemporaria = varSubstituicaoTemporaria
            item.Acumulacao = varAcumulacao
            item.ApoioEducativo = varApoioEducativo
            ' HorasLectivas and HorasNLectivas are Integers, while Nhs and Hcompleto above are
            ' Doubles, so only the latter two can hold fractional hours. A caller converting 18.5
            ' with CInt gets 18, because VB rounds halves to the even number.
            item.HorasLectivas = varHorasLectivas
            item.HorasNLectivas = varHorasNLectivas
            item.IDEscolaSituacao = varIDEscolaSituacao
            item.DescontaSS = varDescontaSS
            ' TaxaSS and TaxaSSAntiga are Integers, whereas Taxairs is a Double. A rate such as
            ' 11.5 therefore fits only Taxairs and would have to be rounded by the caller before
            ' it reaches the other two.
            item.TaxaSS = varTaxaSS
            item.BIVitalicio = varBIVitalicio
            item.TipoCarreira = varTipoCarreira
            item.AbonadoNestaEscola = varAbonadoNestaEscola
            item.TipoVencEscaloes = varTipoVencEscaloes
            item.NumArquivo = varNumArquivo
            item.SegundoVinculo = varSegundoVinculo
            item.CLPre = varCLPre
            item.CL1Ciclo = varCL1Ciclo
            item.CL2Ciclo = varCL2Ciclo
            item.CL3Ciclo = varCL3Ciclo
            item.CLSec = varCLSec
            item.TipoADSE = varTipoADSE
            item.ApoioPre = varApoioPre
            item.Apoio1Ciclo = varApoio1Ciclo
            item.Apoio2Ciclo = varApoio2Ciclo
            item.Apoio3Ciclo = varApoio3Ciclo
            item.ApoioSec = varApoioSec
            ' InicioContrato and TermoContrato are copied exactly as given. No check here requires
            ' the start to come before the end, or the end to be set at all.
            item.InicioContrato = varInicioContrato
            item.TermoContrato = varTermoContrato
            item.CodProvimentoME = varCodProvimentoME
            item.IDNovaCategoriaME = varIDNovaCategoriaME
            item.VencBaseNovaCategoriaME = varVencBaseNovaCategoriaME
            item.TaxaSSAntiga = varTaxaSSAntiga
            item.TipoIdentificacao_Me = varTipoIdentificacao_Me
            item.NumeroIdentificacao_Me = varNumeroIdentificacao_Me
            ' This is the last field assignment. Save then decides between insert and update from
            ' IsNew, which this method leaves as the new object has it.
            item.VencimentoPOPH = varVencimentoPOPH

            ' HttpContext.Current is Nothing outside an ASP.NET request, for example in a console
            ' tool, a test or a background thread. The web user is therefore read only when a
            ' request exists. SubSonic's Save(userName) uses the name for its created-by and
            ' modified-by audit columns when the table has them.
            If System.Web.HttpContext.Current IsNot Nothing Then
                ' Inside a request, User.Identity.Name is the authenticated user's name, and it is
                ' an empty string for an anonymous request.
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                ' Outside a request, the current thread's principal supplies the name. Under
                ' default .NET settings an unauthenticated principal has an empty name, so the
                ' save then records no user.
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

        '''<summary>
        '''Updates a record, can be used with the Object Data Source
        '''</summary>
        Public Shared Sub Update(varNumproc As Integer, varNome As String, varSexo As String, varData_Nas As DateTime, varData_NAS1 As String, varMorada As String, varCodpost As String, varTelef As String, varTelemovel As String, varEmail As String, varNumecan As String, varNumero_Bi As Double, varArquivo As String, varData_Emi As DateTime, varData_Val As DateTime, varData_EMI1 As String, varData_VAL1 As String, varEstado As String, varDocente As String, varVinc As String, varNhs As Double, varHcompleto As Double, varGr As String, varCat As String, varId_Categoria As Integer, varTabela As Double, varEscalao As String, varCf As Double, varHabilit As String, varNumfil As Double, varNfildef As Double, varAbonos As Double, varEscalao_Sf As Double, varNumtit As Double, varDecdef As String, varConsbf As String, varRepfin As String, varNib As String, varBanco As String, varBalcao As String, varNumero_Cga As Double, varTaxairs As Double, varNumeroadse As String, varIndice As Double, varNumassp As Double, varCaixa_Me As Double, varCaixa_Mf As Double, varSeguro As Double, varSEGURO2 As Double, varSindicato As Double, varNum_Sindic As Double, varDatatc As DateTime, varDatasai As DateTime, varDatainic As DateTime, varDATATC1 As String, varDATASAI1 As String, varDATAINIC1 As String, varSituac As String, varObs As String, varId_EstadoCivil As Integer, varId_CodPostal As Integer, varId_Arquivo As Integer, varId_FuncResponsavel As Integer, varActivo As Boolean, varExtra As String, varPertenceEscola As Boolean, varPertenceZona As Boolean, varDestacado As Boolean, varRequisitado As Boolean, varOndeEscola As String, varOndeSituacao As String, varDataConcProf As DateTime, varIDEscalaoGrupo As Integer, varDr As String, varDataDR As DateTime, varClassifDR As String, varProcessoTransferido As String, varExoneracaoDR As String, varExoneracao As DateTime, varAposentacaoDR As String, varAposentacaoData As DateTime, varLimiteIdade As DateTime, varFalecimento As DateTime, varSegurancaSocial As String, varTipoContrato As String, varIDGrauAcademico As Integer, varVinculo As Integer, varDeleted As Boolean, varDataEntradaEscola As DateTime, varNacionalidade As Integer, varDistrito As Integer, varConcelho As Integer, varFreguesia As Integer, varProvimento As Integer, varEscola As Integer, varSituacao As Integer, varDescricaoSituacao As String, varSubstituicaoTemporaria As Boolean, varAcumulacao As String, varApoioEducativo As Boolean, varHorasLectivas As Integer, varHorasNLectivas As Integer, varIDEscolaSituacao As Integer, varDescontaSS As Boolean, varTaxaSS As Integer, varBIVitalicio As Boolean, varTipoCarreira As Integer, varAbonadoNestaEscola As Boolean, varTipoVencEscaloes As Integer, varNumArquivo As String, varSegundoVinculo As Integer, varCLPre As Integer, varCL1Ciclo As Integer, varCL2Ciclo As Integer, varCL3Ciclo As Integer, varCLSec As Integer, varTipoADSE As Integer, varApoioPre As Integer, varApoio1Ciclo As Integer, varApoio2Ciclo As Integer, varApoio3Ciclo As Integer, varApoioSec As Integer, varInicioContrato As DateTime, varTermoContrato As DateTime, varCodProvimentoME As String, varIDNovaCategoriaME As Integer, varVencBaseNovaCategoriaME As Double, varTaxaSSAntiga As Integer, varTipoIdentificacao_Me As Integer, varNumeroIdentificacao_Me As String, varVencimentoPOPH As Boolean)
            ' Update builds a new object from its arguments instead of loading the row, so the
            ' stored values are never read first. Every property below takes the caller's
            ' argument, so a caller that wants a field kept as it is has to pass its current
            ' value.
            Dim item As New Pessoal()

            ' Numproc is column 0 and the only argument Update takes that Insert does not; Insert
            ' never assigns it.
            item.Numproc = varNumproc
            item.Nome = varNome
            item.Sexo = varSexo
            item.Data_Nas = varData_Nas
            item.Data_NAS1 = varData_NAS1
            item.Morada = varMorada
            item.Codpost = varCodpost
            item.Telef = varTelef
            item.Telemovel = varTelemovel
            item.Email = varEmail
            item.Numecan = varNumecan
            item.Numero_Bi = varNumero_Bi
            item.Arquivo = varArquivo
            item.Data_Emi = varData_Emi
            item.Data_Val = varData_Val
            item.Data_EMI1 = varData_EMI1
            item.Data_VAL1 = varData_VAL1
            item.Estado = varEstado
            item.Docente = varDocente
            item.Vinc = varVinc
            item.Nhs = varNhs
            item.Hcompleto = varHcompleto
            item.Gr = varGr
            item.Cat = varCat
            item.Id_Categoria = varId_Categoria
            item.Tabela = varTabela
            item.Escalao = varEscalao
            item.Cf = varCf
            item.Habilit = varHabilit
            item.Numfil = varNumfil
            item.Nfildef = varNfildef
            item.Abonos = varAbonos
            item.Escalao_Sf = varEscalao_Sf
            item.Numtit = varNumtit
            item.Decdef = varDecdef
            item.Consbf = varConsbf
            item.Repfin = varRepfin
            item.Nib = varNib
            item.Banco = varBanco
            item.Balcao = varBalcao
            item.Numero_Cga = varNumero_Cga
            item.Taxairs = varTaxairs
            item.Numeroadse = varNumeroadse
            item.Indice = varIndice
            item.Numassp = varNumassp
            item.Caixa_Me = varCaixa_Me
            item.Caixa_Mf = varCaixa_Mf
            item.Seguro = varSeguro
            item.SEGURO2 = varSEGURO2
            item.Sindicato = varSindicato
            item.Num_Sindic = varNum_Sindic
            item.Datatc = varDatatc
            item.Datasai = varDatasai
            item.Datainic = varDatainic
            item.DATATC1 = varDATATC1
            item.DATASAI1 = varDATASAI1
            item.DATAINIC1 = varDATAINIC1
            item.Situac = varSituac
            item.Obs = varObs
            item.Id_EstadoCivil = varId_EstadoCivil
            item.Id_CodPostal = varId_CodPostal
            item.Id_Arquivo = varId_Arquivo
            item.Id_FuncResponsavel = varId_FuncResponsavel
            item.Activo = varActivo
            item.Extra = varExtra
            item.PertenceEscola = varPertenceEscola
            item.PertenceZona = varPertenceZona
            item.Destacado = varDestacado
            item.Requisitado = varRequisitado
            item.OndeEscola = varOndeEscola
            item.OndeSituacao = varOndeSituacao
            item.DataConcProf = varDataConcProf
            item.IDEscalaoGrupo = varIDEscalaoGrupo
            item.Dr = varDr
            item.DataDR = varDataDR
            item.ClassifDR = varClassifDR
            item.ProcessoTransferido = varProcessoTransferido
            item.ExoneracaoDR = varExoneracaoDR
            item.Exoneracao = varExoneracao
            item.AposentacaoDR = varAposentacaoDR
            item.AposentacaoData = varAposentacaoData
            item.LimiteIdade = varLimiteIdade
            item.Falecimento = varFalecimento
            item.SegurancaSocial = varSegurancaSocial
            item.TipoContrato = varTipoContrato
            item.IDGrauAcademico = varIDGrauAcademico
            item.Vinculo = varVinculo
            ' As in Insert, Deleted comes straight from the argument, so this method can both set
            ' and clear the flag on an existing row.
            item.Deleted = varDeleted
            item.DataEntradaEscola = varDataEntradaEscola
            item.Nacionalidade = varNacionalidade
            item.Distrito = varDistrito
            item.Concelho = varConcelho
            item.Freguesia = varFreguesia
            item.Provimento = varProvimento
            item.Escola = varEscola
            item.Situacao = varSituacao
            item.DescricaoSituacao = varDescricaoSituacao
            item.SubstituicaoTemporaria = varSubstituicaoTemporaria
            item.Acumulacao = varAcumulacao
            item.ApoioEducativo = varApoioEducativo
            item.HorasLectivas = varHorasLectivas
            item.HorasNLectivas = varHorasNLectivas
            item.IDEscolaSituacao = varIDEscolaSituacao
            item.DescontaSS = varDescontaSS
            item.TaxaSS = varTaxaSS
            item.BIVitalicio = varBIVitalicio
            item.TipoCarreira = varTipoCarreira
            item.AbonadoNestaEscola = varAbonadoNestaEscola
            item.TipoVencEscaloes = varTipoVencEscaloes
            item.NumArquivo = varNumArquivo
            item.SegundoVinculo = varSegundoVinculo
            item.CLPre = varCLPre
            item.CL1Ciclo = varCL1Ciclo
            item.CL2Ciclo = varCL2Ciclo
            item.CL3Ciclo = varCL3Ciclo
            item.CLSec = varCLSec
            item.TipoADSE = varTipoADSE
            item.ApoioPre = varApoioPre
            item.Apoio1Ciclo = varApoio1Ciclo
            item.Apoio2Ciclo = varApoio2Ciclo
            item.Apoio3Ciclo = varApoio3Ciclo
            item.ApoioSec = varApoioSec
            item.InicioContrato = varInicioContrato
            item.TermoContrato = varTermoContrato
            item.CodProvimentoME = varCodProvimentoME
            item.IDNovaCategoriaME = varIDNovaCategoriaME
            item.VencBaseNovaCategoriaME = varVencBaseNovaCategoriaME
            item.TaxaSSAntiga = varTaxaSSAntiga
            item.TipoIdentificacao_Me = varTipoIdentificacao_Me
            item.NumeroIdentificacao_Me = varNumeroIdentificacao_Me
            item.VencimentoPOPH = varVencimentoPOPH
            ' Clearing IsNew makes ActiveRecord's Save issue an UPDATE rather than an INSERT.
            ' Without this line the method would add a new row with these values instead of
            ' changing one. It has to stay after the object is created and before the call to
            ' Save.
            item.IsNew = False

            If System.Web.HttpContext.Current IsNot Nothing Then
                item.Save(System.Web.HttpContext.Current.User.Identity.Name)
            Else
                item.Save(System.Threading.Thread.CurrentPrincipal.Identity.Name)
            End If
        End Sub

#End Region

#Region "Columns Struct"
        ''' <summary>
        ''' Schema is the table description shared by the Pessoal class. Each accessor returns the
        ''' column at a fixed position in Schema.Columns, so the numbers are positions, not names.
        ''' Inserting, removing or reordering schema columns shifts what every later accessor
        ''' returns, and an index past the last column fails when the property is read.
        ''' </summary>
        Public Shared ReadOnly Property NumprocColumn() As TableSchema.TableColumn
            Get
                ' Index 0 is Numproc, the key value Update assigns first and Insert leaves unset.
                Return Schema.Columns(0)
            End Get
        End Property

        Public Shared ReadOnly Property NomeColumn() As TableSchema.TableColumn
            Get
                ' Index 1, the second column, is Nome, which is Insert's first argument. From here
                ' on, each accessor's index is one more than its parameter's zero-based position
                ' in Insert; Nome at position 0 gives index 1.
                Return Schema.Columns(1)
            End Get
        End Property

        Public Shared ReadOnly Property SexoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(2)
            End Get
        End Property

        Public Shared ReadOnly Property Data_NasColumn() As TableSchema.TableColumn
            Get
                ' Data_Nas at index 3 and Data_NAS1 at index 4 are adjacent columns holding the
                ' same date, one a DateTime and one a String, mirroring the paired Insert
                ' parameters.
                Return Schema.Columns(3)
            End Get
        End Property

        Public Shared ReadOnly Property Data_NAS1Column() As TableSchema.TableColumn
            Get
                Return Schema.Columns(4)
            End Get
        End Property

        Public Shared ReadOnly Property MoradaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(5)
            End Get
        End Property

        Public Shared ReadOnly Property CodpostColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(6)
            End Get
        End Property

        Public Shared ReadOnly Property TelefColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(7)
            End Get
        End Property

        Public Shared ReadOnly Property TelemovelColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(8)
            End Get
        End Property

        Public Shared ReadOnly Property EmailColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(9)
            End Get
        End Property

        Public Shared ReadOnly Property NumecanColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(10)
            End Get
        End Property

        Public Shared ReadOnly Property Numero_BiColumn() As TableSchema.TableColumn
            Get
                ' Numero_Bi is the eleventh Insert argument, at zero-based position 10, so the
                ' position-plus-one rule puts it at index 11.
                Return Schema.Columns(11)
            End Get
        End Property

        Public Shared ReadOnly Property ArquivoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(12)
            End Get
        End Property

        Public Shared ReadOnly Property Data_EmiColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(13)
            End Get
        End Property

        Public Shared ReadOnly Property Data_ValColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(14)
            End Get
        End Property

        Public Shared ReadOnly Property Data_EMI1Column() As TableSchema.TableColumn
            Get
                ' Data_EMI1 and Data_VAL1 at 15 and 16 follow Data_Emi and Data_Val at 13 and 14.
                ' Both DateTime columns come first here, then both String forms in the same order.
                Return Schema.Columns(15)
            End Get
        End Property

        Public Shared ReadOnly Property Data_VAL1Column() As TableSchema.TableColumn
            Get
                Return Schema.Columns(16)
            End Get
        End Property

        Public Shared ReadOnly Property EstadoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(17)
            End Get
        End Property

        Public Shared ReadOnly Property DocenteColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(18)
            End Get
        End Property

        Public Shared ReadOnly Property VincColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(19)
            End Get
        End Property

        Public Shared ReadOnly Property NhsColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(20)
            End Get
        End Property

        Public Shared ReadOnly Property HcompletoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(21)
            End Get
        End Property

        Public Shared ReadOnly Property GrColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(22)
            End Get
        End Property

        Public Shared ReadOnly Property CatColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(23)
            End Get
        End Property

        ''' <summary>
        ''' Id_Categoria at 24 directly follows Cat at 23, the two category columns that Insert and
        ''' Update set independently.
        ''' </summary>
        Public Shared ReadOnly Property Id_CategoriaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(24)
            End Get
        End Property

        Public Shared ReadOnly Property TabelaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(25)
            End Get
        End Property

        Public Shared ReadOnly Property EscalaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(26)
            End Get
        End Property

        Public Shared ReadOnly Property CfColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(27)
            End Get
        End Property

        Public Shared ReadOnly Property HabilitColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(28)
            End Get
        End Property

        Public Shared ReadOnly Property NumfilColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(29)
            End Get
        End Property

        Public Shared ReadOnly Property NfildefColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(30)
            End Get
        End Property

        Public Shared ReadOnly Property AbonosColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(31)
            End Get
        End Property

        Public Shared ReadOnly Property Escalao_SfColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(32)
            End Get
        End Property

        Public Shared ReadOnly Property NumtitColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(33)
            End Get
        End Property

        Public Shared ReadOnly Property DecdefColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(34)
            End Get
        End Property

        Public Shared ReadOnly Property ConsbfColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(35)
            End Get
        End Property

        Public Shared ReadOnly Property RepfinColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(36)
            End Get
        End Property

        Public Shared ReadOnly Property NibColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(37)
            End Get
        End Property

        Public Shared ReadOnly Property BancoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(38)
            End Get
        End Property

        Public Shared ReadOnly Property BalcaoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(39)
            End Get
        End Property

        Public Shared ReadOnly Property Numero_CgaColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(40)
            End Get
        End Property

        Public Shared ReadOnly Property TaxairsColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(41)
            End Get
        End Property

        Public Shared ReadOnly Property NumeroadseColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(42)
            End Get
        End Property

        Public Shared ReadOnly Property IndiceColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(43)
            End Get
        End Property

        Public Shared ReadOnly Property NumasspColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(44)
            End Get
        End Property

        Public Shared ReadOnly Property Caixa_MeColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(45)
            End Get
        End Property

        Public Shared ReadOnly Property Caixa_MfColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(46)
            End Get
        End Property

        Public Shared ReadOnly Property SeguroColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(47)
            End Get
        End Property

        Public Shared ReadOnly Property SEGURO2Column() As TableSchema.TableColumn
            Get
                Return Schema.Columns(48)
            End Get
        End Property

        Public Shared ReadOnly Property SindicatoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(49)
            End Get
        End Property

        Public Shared ReadOnly Property Num_SindicColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(50)
            End Get
        End Property

        ''' <summary>
        ''' Datatc, Datasai and Datainic occupy indexes 51 to 53, and their String counterparts
        ''' follow at 54 to 56 in the same order. For example, Datasai is at 52 and DATASAI1 at 55,
        ''' three positions later.
        ''' </summary>
        Public Shared ReadOnly Property DatatcColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(51)
            End Get
        End Property

        Public Shared ReadOnly Property DatasaiColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(52)
            End Get
        End Property

        Public Shared ReadOnly Property DatainicColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(53)
            End Get
        End Property

        Public Shared ReadOnly Property DATATC1Column() As TableSchema.TableColumn
            Get
                Return Schema.Columns(54)
            End Get
        End Property

        Public Shared ReadOnly Property DATASAI1Column() As TableSchema.TableColumn
            Get
                Return Schema.Columns(55)
            End Get
        End Property

        Public Shared ReadOnly Property DATAINIC1Column() As TableSchema.TableColumn
            Get
                Return Schema.Columns(56)
            End Get
        End Property

        Public Shared ReadOnly Property SituacColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(57)
            End Get
        End Property

        Public Shared ReadOnly Property ObsColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(58)
            End Get
        End Property

        ''' <summary>
        ''' Indexes 59 to 62 hold the four Id_ columns that Insert and Update assign just before
        ''' Activo, starting here with Id_EstadoCivil.
        ''' </summary>
        Public Shared ReadOnly Property Id_EstadoCivilColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(59)
            End Get
        End Property

        Public Shared ReadOnly Property Id_CodPostalColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(60)
            End Get
        End Property

        Public Shared ReadOnly Property Id_ArquivoColumn() As TableSchema.TableColumn
            Get
                Return Schema.Columns(61)
            End Get
        End Property

        Public Shared ReadOnly Property Id_FuncResponsavelColumn() As TableSchema.TableColumn
            Get
                ' Index 62 is the highest position this region reads. It matches
                ' Id_FuncResponsavel, the sixty-second Insert argument counting Nome as the first.
                Return Schema.Columns(62)
            End Get
        End Property

#End Region

    End Class

End Namespace
