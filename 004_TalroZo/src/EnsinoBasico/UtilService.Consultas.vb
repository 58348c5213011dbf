Imports InovarDal

Namespace EnsinoBasico
    ''' <summary>
    ''' The lookups that the services share: records by key (the Hash* builders), names of the
    ''' school years, levels and places, enrolment situations, absence limits and CEF grades.
    ''' </summary>
    Partial Public Class UtilService

#Region "Registos por chave"
        ''' <summary>
        ''' The records of TRegisto's table whose keys are given, by key (in IN lists of at most 2000
        ''' keys). Every key asked for, and key 0, is present: a key with no row gets a blank record,
        ''' so that callers can index any key they passed.
        ''' </summary>
        Private Shared Function HashRegistos(Of TRegisto As {SubSonic.RecordBase(Of TRegisto), New})(Pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, TRegisto)
            Dim schema = SubSonic.RecordBase(Of TRegisto).GetSchema()
            Dim chave As String = SubSonic.RecordBase(Of TRegisto).PrimaryKey.ColumnName
            Dim ids As List(Of Integer) = If(Pks, Enumerable.Empty(Of Integer)()).Distinct().ToList()
            Dim hash As New Dictionary(Of Integer, TRegisto)
            For Each parte In GetSplittedList(ids.Where(Function(x) x <> 0), 2000)
                For Each r In New SubSonic.Select(schema.Provider).From(schema).Where(chave).In(parte).ExecuteTypedList(Of TRegisto)()
                    hash(r.GetColumnValue(Of Integer)(chave)) = r
                Next
            Next
            For Each pk In ids.Concat({0})
                If Not hash.ContainsKey(pk) Then hash(pk) = New TRegisto()
            Next
            Return hash
        End Function

        ''' <summary>Every record of TRegisto's table.</summary>
        Private Shared Function TodosRegistos(Of TRegisto As {SubSonic.RecordBase(Of TRegisto), New})() As List(Of TRegisto)
            Dim schema = SubSonic.RecordBase(Of TRegisto).GetSchema()
            Return New SubSonic.Select(schema.Provider).From(schema).ExecuteTypedList(Of TRegisto)()
        End Function

        ''' <summary>Key and text of every record of TRegisto's table.</summary>
        Private Shared Function NomesRegistos(Of TRegisto As {SubSonic.RecordBase(Of TRegisto), New})(Nome As Func(Of TRegisto, String)) As Dictionary(Of Integer, String)
            Dim chave As String = SubSonic.RecordBase(Of TRegisto).PrimaryKey.ColumnName
            Dim nomes As New Dictionary(Of Integer, String)
            For Each r In TodosRegistos(Of TRegisto)()
                nomes(r.GetColumnValue(Of Integer)(chave)) = If(Nome(r), "")
            Next
            Return nomes
        End Function

        Public Shared Function HashSituacao(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALMISI.SituacaoMatricula)
            Return HashRegistos(Of DALMISI.SituacaoMatricula)(pks)
        End Function

        Public Shared Function HashNomeAnoEscolar(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar)
            Return HashRegistos(Of DALIDENT.NomeAnoEscolar)(pks)
        End Function

        Public Shared Function DaIdentProfs(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALIDENT.Professor)
            Return HashRegistos(Of DALIDENT.Professor)(pks)
        End Function

        ''' <summary>
        ''' The identification of the students given (the ids may come as numbers of any kind or as
        ''' their text), by id; 009's lookup reads its own DALIDENT, this one InovarDal's.
        ''' </summary>
        Public Shared Shadows Function DaIdentAlunos(pks As IEnumerable) As Dictionary(Of Integer, DALIDENT.IdentAluno)
            Dim ids As New List(Of Integer)
            If pks IsNot Nothing Then
                For Each id As Object In pks
                    ids.Add(CInteger(id))
                Next
            End If
            Return HashRegistos(Of DALIDENT.IdentAluno)(ids)
        End Function

        ''' <summary>The student's identification in the lookup given; a blank record when it is not there.</summary>
        Public Shared Function DaIdentAluno(IdentAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno), IdAluno As Integer) As DALIDENT.IdentAluno
            Dim aluno As DALIDENT.IdentAluno = Nothing
            If IdentAlunos IsNot Nothing AndAlso IdentAlunos.TryGetValue(IdAluno, aluno) Then Return aluno
            Return New DALIDENT.IdentAluno()
        End Function

        Public Shared Function HashEscolaAgrupamento(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALIDENT.EscolasAgrupamento)
            Return HashRegistos(Of DALIDENT.EscolasAgrupamento)(pks)
        End Function

        Public Shared Function HashAvaliacaoAlineas(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.TabelaAvaliacaoAlinea)
            Return HashRegistos(Of DALENSINOBASICO.TabelaAvaliacaoAlinea)(pks)
        End Function

        Public Shared Function HashAvaliacaoQuantitativaQualitativa(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa)
            Return HashRegistos(Of DALENSINOBASICO.TabelaAvaliacaoQuantitativaQualitativa)(pks)
        End Function

        Public Shared Function HashDisciplinas(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.Disciplina)
            Return HashRegistos(Of DALENSINOBASICO.Disciplina)(pks)
        End Function

        Public Shared Function HashDisciplinasProfissional(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, BriteRix.DAL.Disciplina)
            Return HashRegistos(Of BriteRix.DAL.Disciplina)(pks)
        End Function

        Public Shared Function HashTipoFalta(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALMISI.TipoFaltum)
            Return HashRegistos(Of DALMISI.TipoFaltum)(pks)
        End Function

        Public Shared Function HashTurma(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.Turma)
            Return HashRegistos(Of DALENSINOBASICO.Turma)(pks)
        End Function

        Public Shared Function HashTurmaProfissional(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, BriteRix.DAL.Turma)
            Return HashRegistos(Of BriteRix.DAL.Turma)(pks)
        End Function

        Public Shared Function HashMatricula(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.Matricula)
            Return HashRegistos(Of DALENSINOBASICO.Matricula)(pks)
        End Function

        Public Shared Function HashLinhaMatriculaModulo(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.LinhaMatriculaModulo)
            Return HashRegistos(Of DALENSINOBASICO.LinhaMatriculaModulo)(pks)
        End Function

        Public Shared Function HashActividadesNaoLectiva(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALENSINOBASICO.ActividadesNaoLectiva)
            Return HashRegistos(Of DALENSINOBASICO.ActividadesNaoLectiva)(pks)
        End Function

        Public Shared Function HashEncEdc(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALIDENT.EncarregadoEducacao)
            Return HashRegistos(Of DALIDENT.EncarregadoEducacao)(pks)
        End Function

        Public Shared Function HashEncEdcProfissional(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, BriteRix.DAL.EncarregadoEducacao)
            Return HashRegistos(Of BriteRix.DAL.EncarregadoEducacao)(pks)
        End Function

        Public Shared Function HashSala(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALIDENT.Sala)
            Return HashRegistos(Of DALIDENT.Sala)(pks)
        End Function

        Public Shared Function HashFrequesia(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALMISI.Freguesias_Misi)
            Return HashRegistos(Of DALMISI.Freguesias_Misi)(pks)
        End Function

        ''' <summary>The MISI code of each parish given, by its id ("" for an unknown one).</summary>
        Public Shared Function HashCodigosFrequesia(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Return HashFrequesia(pks).ToDictionary(Function(k) k.Key, Function(v) If(v.Value.CodFreg, ""))
        End Function

        ''' <summary>" (option group)" to follow a subject's name, with its designation (or its abbreviation when Abreviado); "" for no group.</summary>
        Public Shared Function ConstroiGrupoOpcaoDisciplinar(FkGrupoOpcaoDisciplinar As Integer, Optional Abreviado As Boolean = False) As String
            If FkGrupoOpcaoDisciplinar = 0 Then Return ""
            Dim grupo As New DALMISI.GrupoOpcaoDisciplinar(FkGrupoOpcaoDisciplinar)
            Dim nome As String = Trim(If(Abreviado, grupo.Abreviatura, grupo.Designacao) & "")
            Return If(nome = "", "", " (" & nome & ")")
        End Function
#End Region

#Region "Anos e níveis de ensino"
        ''' <summary>The school years found among those given, by id (unlike HashNomeAnoEscolar, no blank records).</summary>
        Public Shared Function DaListaNomeAnoEscolar(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, DALIDENT.NomeAnoEscolar)
            Return HashNomeAnoEscolar(pks).Where(Function(x) Not x.Value.IsNew).ToDictionary(Function(k) k.Key, Function(v) v.Value)
        End Function

        ''' <summary>
        ''' The school year the user works in: the session's "AnoLectivoSelecionado" that the web
        ''' application keeps, or else the active school year (D_AnoLectivo.Activo); 0 when neither is set.
        ''' </summary>
        Public Shared ReadOnly Property AnoLectivoSelecionado As Integer
            Get
                Dim sessao = If(System.Web.HttpContext.Current Is Nothing, Nothing, System.Web.HttpContext.Current.Session)
                If sessao IsNot Nothing AndAlso CInteger(sessao("AnoLectivoSelecionado")) > 0 Then Return CInteger(sessao("AnoLectivoSelecionado"))
                Dim activo = TodosRegistos(Of DALIDENT.AnoLectivo)().FirstOrDefault(Function(x) x.Activo)
                Return If(activo Is Nothing, 0, activo.Ano)
            End Get
        End Property

        ''' <summary>The designation of each school year found among those given, by id.</summary>
        Public Shared Function DaDicionarioAnosEscolaresPorLista(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Return DaListaNomeAnoEscolar(pks).ToDictionary(Function(k) k.Key, Function(v) v.Value.Designacao & "")
        End Function

        ''' <summary>The level of each school year found among those given, by id.</summary>
        Public Shared Function DaDicionarioAnoNivelEnsino(pks As IEnumerable(Of Integer)) As Dictionary(Of Integer, Integer)
            Return DaListaNomeAnoEscolar(pks).ToDictionary(Function(k) k.Key, Function(v) v.Value.Fk_NivelEnsino)
        End Function

        ''' <summary>Every school year; TiraP6 leaves out the one whose designation is "P6".</summary>
        Public Shared Function DaListaAnosEscolares(TiraP6 As Boolean) As List(Of DALIDENT.NomeAnoEscolar)
            Return TodosRegistos(Of DALIDENT.NomeAnoEscolar)().Where(Function(x) Not TiraP6 OrElse x.Designacao <> "P6").ToList()
        End Function

        Public Shared Function DaDesignacaoAno(IdAno As Integer) As String
            Return New DALIDENT.NomeAnoEscolar(IdAno).Designacao & ""
        End Function

        ''' <summary>The designation of a school year, or its full name for classes when Extenso.</summary>
        Public Shared Function Get_DesignacaoAnoEscolar(IdAno As Integer, Extenso As Boolean) As String
            Dim ano As New DALIDENT.NomeAnoEscolar(IdAno)
            Return If(Extenso, ano.NomeExtensoParaTurma, ano.Designacao) & ""
        End Function

        Public Shared Function GetAnoSecundario(IdAno As Integer) As String
            Return DaDesignacaoAno(IdAno)
        End Function

        Public Shared Function DaIDNivelEnsinoPeloIDAno(IdAno As Integer) As Integer
            Return New DALIDENT.NomeAnoEscolar(IdAno).Fk_NivelEnsino
        End Function

        Private Shared ReadOnly NiveisCEF2Anos As Integer() = {14, 15, 16, 23}
        Private Shared ReadOnly NiveisVOC2Anos As Integer() = {28, 30}

        ''' <summary>The school years of the two-year CEF courses (levels CEF 1A, 1B, 2 and 5).</summary>
        Public Shared ReadOnly Property _CEFs2Anos As List(Of Integer)
            Get
                Return TodosRegistos(Of DALIDENT.NomeAnoEscolar)().Where(Function(x) NiveisCEF2Anos.Contains(x.Fk_NivelEnsino)).Select(Function(x) x.Pk_NomeAnoEscolar).ToList()
            End Get
        End Property

        ''' <summary>The school years of the two-year vocational courses (3rd cycle, 8th and 9th year).</summary>
        Public Shared ReadOnly Property _VOCs2Anos As List(Of Integer)
            Get
                Return TodosRegistos(Of DALIDENT.NomeAnoEscolar)().Where(Function(x) NiveisVOC2Anos.Contains(x.Fk_NivelEnsino)).Select(Function(x) x.Pk_NomeAnoEscolar).ToList()
            End Get
        End Property

#End Region

#Region "Matrículas"
        ''' <summary>The enrolment situations in which a student counts as enrolled: enrolled (1), asked to cancel (6) and reclassified (8).</summary>
        Public Shared Function GetSituacoesMatriculado() As Integer()
            Return {1, 6, 8}
        End Function

        ''' <summary>The enrolled situations and excluded for absences (4), whose student still counts in the class.</summary>
        Public Shared Function GetSituacoesMatriculadoComEF() As Integer()
            Return {1, 4, 6, 8}
        End Function

        ''' <summary>The situations whose students are listed in summaries and absences: those of GetSituacoesMatriculadoComEF.</summary>
        Public Shared Function GetSituacoesMatriculadoParaSumariosFaltas() As Integer()
            Return GetSituacoesMatriculadoComEF()
        End Function

        ''' <summary>
        ''' Datas (first and last day) starting no earlier than Entrada and, when Situacao is no
        ''' longer an enrolled one and its date is set, ending no later than DataSituacao; the end
        ''' never comes before the start.
        ''' </summary>
        Public Shared Function LimitaDatas(Datas As List(Of Date), Entrada As Date, Situacao As Integer, DataSituacao As Date) As List(Of Date)
            Dim inicio As Date = Datas.First(), fim As Date = Datas.Last()
            If EData(Entrada) AndAlso Entrada.Date > inicio Then inicio = Entrada.Date
            If Not GetSituacoesMatriculado().Contains(Situacao) AndAlso EData(DataSituacao) AndAlso DataSituacao.Date < fim Then fim = DataSituacao.Date
            If fim < inicio Then fim = inicio
            Return New List(Of Date) From {inicio, fim}
        End Function

        ''' <summary>The student's age in whole years on Data; 0 when the birth date is unknown.</summary>
        Public Overloads Shared Function CalculaIdade(IdAluno As Integer, Data As Date) As Integer
            Dim aluno As New DALIDENT.IdentAluno(IdAluno)
            If aluno.IsNew OrElse Not EData(aluno.Nascimento) Then Return 0
            Return CalculaIdade(aluno.Nascimento, Data)
        End Function

        ''' <summary>
        ''' The age on the school year's counting day: 15 September of anoLectivo when diaContagem is 15, otherwise
        ''' 31 December of anoLectivo. The year or level (idAno) the student is in does not move that day.
        ''' </summary>
        Public Overloads Shared Function CalculaIdade(DataNascimento As Date, diaContagem As Integer, anoLectivo As Integer, idAno As Integer) As Integer
            Dim dia As Date = If(diaContagem = 15, New Date(anoLectivo, 9, 15), New Date(anoLectivo, 12, 31))
            Return CalculaIdade(DataNascimento, dia)
        End Function

        ''' <summary>The student's age on the school year's counting day (see above); 0 when the birth date is unknown.</summary>
        Public Overloads Shared Function CalculaIdade(IdAluno As Integer, diaContagem As Integer, anoLectivo As Integer, idAno As Integer) As Integer
            Dim aluno As New DALIDENT.IdentAluno(IdAluno)
            If aluno.IsNew OrElse Not EData(aluno.Nascimento) Then Return 0
            Return CalculaIdade(aluno.Nascimento, diaContagem, anoLectivo, idAno)
        End Function

        ''' <summary>The age today of each student given, by id.</summary>
        Public Shared Function GetIdadesAluno(IdsAlunos As List(Of Integer)) As Dictionary(Of Integer, Integer)
            Return DaIdentAlunos(IdsAlunos).Where(Function(x) x.Key <> 0).ToDictionary(Function(k) k.Key, Function(v) If(EData(v.Value.Nascimento), CalculaIdade(v.Value.Nascimento, Date.Today), 0))
        End Function

        ''' <summary>True while the student is under the compulsory school age on Data.</summary>
        Public Shared Function VerificaIdade_EscolaridadeObrigatoria(IdAluno As Integer, Data As Date) As Boolean
            Dim aluno As New DALIDENT.IdentAluno(IdAluno)
            Return Not aluno.IsNew AndAlso EData(aluno.Nascimento) AndAlso VerificaIdade_EscolaridadeObrigatoria(aluno.Nascimento, Data)
        End Function
#End Region

#Region "Tempos e faltas"
        ''' <summary>True when the school of the class counts the 1st cycle's lessons given and planned by subject.</summary>
        Public Shared Function VerificaSePDAsPorDisciplina(PkTurma As Integer) As Boolean
            Dim turma As New DALENSINOBASICO.Turma(PkTurma)
            Dim configuracao As New DALENSINOBASICO.Configuracao(DALENSINOBASICO.Configuracao.Columns.Fk_Escola, turma.Fk_Escola)
            Return Not configuracao.IsNew AndAlso configuracao.PDAsPriCicloPorDisciplina
        End Function

        ''' <summary>The lesson times of a school day that the timetable grids offer.</summary>
        Public Shared Function NumeroTemposLectivos() As Integer
            Return 15
        End Function

        ''' <summary>Lesson times of MinutosTempo minutes that the hours take, a part of one counting as a whole one: 10 hours of 45 minutes give 14.</summary>
        Public Shared Function CalculaTempo(Horas As Double, MinutosTempo As Double) As Double
            If MinutosTempo <= 0 Then Return 0
            Return Math.Ceiling(Math.Round(Horas * 60 / MinutosTempo, 6))
        End Function

        ''' <summary>The unjustified absences allowed in a subject: twice its weekly lesson times.</summary>
        Public Shared Function DaNumeroMaximoFaltas(CargaHorariaSemanal As Double, IdEscola As Integer) As Integer
            Return CInt(Math.Floor(CargaHorariaSemanal * 2))
        End Function

#End Region

#Region "Classificações CEF"
        ''' <summary>The grade of the practical component of a CEF course: (2 × the work placement + the final test) / 3, rounded to one decimal.</summary>
        Public Shared Function DaMediaComponentePraticaCEF(Estagio As Double, ProvaFinal As Double) As Double
            Return Arredonda((2 * Estagio + ProvaFinal) / 3, 1)
        End Function

        ''' <summary>
        ''' The final grade of a CEF course: the components' grades weighted 1 (sociocultural),
        ''' 1 (scientific), 2 (technological) and 1 (practical), over the weights of the components
        ''' given; a course with only the first two averages them. Rounded half up to a whole grade.
        ''' </summary>
        Public Shared Function DaClassificacaoFinalCursoCEF(Sociocultural As Double, Cientifica As Double, Optional Tecnologica As Double? = Nothing, Optional Pratica As Double? = Nothing) As Double
            Dim soma As Double = Sociocultural + Cientifica, pesos As Double = 2
            If Tecnologica.HasValue Then soma += 2 * Tecnologica.Value : pesos += 2
            If Pratica.HasValue Then soma += Pratica.Value : pesos += 1
            Return Arredonda(soma / pesos, 0)
        End Function
#End Region

#Region "Locais e tabelas de referência"
        ''' <summary>The MISI code of a parish, read in the list given (e.g. loaded once for a whole export); "0" when it is not there.</summary>
        Public Overloads Shared Function DaCodFreguesia(IdFreguesia As Long, Freguesias As List(Of DALMISI.Freguesias_Misi)) As String
            Dim f = If(Freguesias, New List(Of DALMISI.Freguesias_Misi)).FirstOrDefault(Function(x) x.Pk_FreguesiasMISI = IdFreguesia)
            Return If(f Is Nothing OrElse String.IsNullOrEmpty(f.CodFreg), "0", f.CodFreg)
        End Function

        ''' <summary>A code as the MISI tables keep it: digits padded on the left with zeros to Tamanho.</summary>
        Private Shared Function CodigoMISI(Codigo As Object, Tamanho As Integer) As String
            Return Trim(If(Codigo Is Nothing OrElse Codigo Is DBNull.Value, "", CStr(Codigo))).PadLeft(Tamanho, "0"c)
        End Function

        ''' <summary>The id of the parish of MISI code Codigo (6 digits); 0 when there is none.</summary>
        Public Shared Function DaIDFreguesia(Codigo As Object) As Integer
            Return New DALMISI.Freguesias_Misi(DALMISI.Freguesias_Misi.Columns.CodFreg, CodigoMISI(Codigo, 6)).Pk_FreguesiasMISI
        End Function

        ''' <summary>The id of the municipality of MISI code Codigo (4 digits); 0 when there is none.</summary>
        Public Shared Function DaIDConcelho(Codigo As Object) As Integer
            Return New DALMISI.Concelhos_Misi(DALMISI.Concelhos_Misi.Columns.CodConc, CodigoMISI(Codigo, 4)).Pk_Concelhos_Misi
        End Function

        ''' <summary>The id of the district of MISI code Codigo (2 digits); 0 when there is none.</summary>
        Public Shared Function DaIDDistrito(Codigo As Object) As Integer
            Return New DALMISI.Distritos_Misi(DALMISI.Distritos_Misi.Columns.CodDist, CodigoMISI(Codigo, 2)).Pk_Distritos_Misi
        End Function

        Public Shared Function Get_Distritos() As Dictionary(Of Integer, String)
            Return NomesRegistos(Of DALMISI.Distritos_Misi)(Function(x) x.Distrito)
        End Function

        ''' <summary>The municipalities of a district (their codes start with the district's), by id.</summary>
        Public Shared Function Get_Concelhos(IdDistrito As Integer) As Dictionary(Of Integer, String)
            Dim codigo As String = New DALMISI.Distritos_Misi(IdDistrito).CodDist & ""
            If codigo = "" Then Return New Dictionary(Of Integer, String)
            Return TodosRegistos(Of DALMISI.Concelhos_Misi)().Where(Function(x) (x.CodConc & "").StartsWith(codigo)).ToDictionary(Function(k) k.Pk_Concelhos_Misi, Function(v) v.Concelho & "")
        End Function

        ''' <summary>The parishes of a municipality (their codes start with the municipality's), by id.</summary>
        Public Shared Function Get_Freguesias(IdConcelho As Integer) As Dictionary(Of Integer, String)
            Dim codigo As String = New DALMISI.Concelhos_Misi(IdConcelho).CodConc & ""
            If codigo = "" Then Return New Dictionary(Of Integer, String)
            Return TodosRegistos(Of DALMISI.Freguesias_Misi)().Where(Function(x) (x.CodFreg & "").StartsWith(codigo)).ToDictionary(Function(k) k.Pk_FreguesiasMISI, Function(v) v.Freguesia & "")
        End Function

        Public Shared Function GetParentescosAsDictionary() As Dictionary(Of Integer, String)
            Return NomesRegistos(Of DALIDENT.Parentesco)(Function(x) x.Descricao)
        End Function

        Public Shared Function Get_SituacaoEmprego() As Dictionary(Of Integer, String)
            Return NomesRegistos(Of DALMISI.SituacaoEmprego_Misi)(Function(x) x.SituacaoEmp)
        End Function

        Public Shared Function Get_SistemaSaude() As Dictionary(Of Integer, String)
            Return NomesRegistos(Of DALMISI.SistemaSaude)(Function(x) x.Nome)
        End Function

        Public Shared Function Get_Profissao() As Dictionary(Of Integer, String)
            Return NomesRegistos(Of DALMISI.Profissao_Misi)(Function(x) x.Profissao)
        End Function

        Public Shared Function Get_FormacaoAcademica() As Dictionary(Of Integer, String)
            Return NomesRegistos(Of DALMISI.FormacaoAcademica_Misi)(Function(x) x.FormacaoAcademica)
        End Function

        Public Shared Function Get_Nacionalidade() As Dictionary(Of Integer, String)
            Return NomesRegistos(Of DALMISI.Nacionalidade_Misi)(Function(x) x.Nacionalidade)
        End Function

        ''' <summary>The nationalities (name and country code) by id.</summary>
        Public Shared Function Get_Nacionalidades() As Dictionary(Of Integer, DALDTOs.Nacionalidade)
            Dim chave As String = SubSonic.RecordBase(Of DALMISI.Nacionalidade_Misi).PrimaryKey.ColumnName
            Return TodosRegistos(Of DALMISI.Nacionalidade_Misi)().ToDictionary(Function(k) k.GetColumnValue(Of Integer)(chave),
                Function(v) New DALDTOs.Nacionalidade With {.PK_Nacionalidade = v.GetColumnValue(Of Integer)(chave), .Nacionalidade = v.Nacionalidade & "", .Sigla = v.Sigla & ""})
        End Function

        ''' <summary>
        ''' The ids of the postal codes whose four and three digits are CP4 and CP3 and, when
        ''' Localidade is given, whose locality is it (any case); as text, in id order.
        ''' </summary>
        Public Shared Function ValidaCodigoPostal(CP4 As String, CP3 As String, Localidade As String) As List(Of String)
            Dim sql As String = "SELECT " & DALMISI.T_Codigos_Postai.Columns.Id & " FROM " & DALMISI.T_Codigos_Postai.Schema.Name &
                " WHERE " & DALMISI.T_Codigos_Postai.Columns.Codigo & " = @CP4 AND " & DALMISI.T_Codigos_Postai.Columns.CP3 & " = @CP3" &
                " AND (@Localidade = '' OR UPPER(" & DALMISI.T_Codigos_Postai.Columns.Localidade & ") = UPPER(@Localidade)) ORDER BY " & DALMISI.T_Codigos_Postai.Columns.Id
            Dim dt As DataTable = MilaLia.Core.SQL.Q(DALMISI.T_Codigos_Postai.Schema.Provider.DefaultConnectionString, sql,
                MilaLia.Core.SQL.Parameter("@CP4", Trim(CP4 & "")), MilaLia.Core.SQL.Parameter("@CP3", Trim(CP3 & "")), MilaLia.Core.SQL.Parameter("@Localidade", Trim(Localidade & "")))
            Return dt.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToList()
        End Function
#End Region

#Region "Outros"
        ''' <summary>The teaching mode of an application: the professional, adult (recurrent) and EFA ones; Regular for the rest.</summary>
        Public Shared Function GetModalidadeFromAppItem(App As MilaLia.Core.Shared.AppItem) As ModalidadeDeEnsino
            Select Case App
                Case MilaLia.Core.Shared.AppItem.Profissional, MilaLia.Core.Shared.AppItem.Inovar_Profissional, MilaLia.Core.Shared.AppItem.Profissionais, MilaLia.Core.Shared.AppItem.ProfissionalProf
                    Return ModalidadeDeEnsino.Profissional
                Case MilaLia.Core.Shared.AppItem.Recorrente, MilaLia.Core.Shared.AppItem.GalmelioRecorrente
                    Return ModalidadeDeEnsino.Recorrente
                Case MilaLia.Core.Shared.AppItem.EFA
                    Return ModalidadeDeEnsino.EFA
                Case Else
                    Return ModalidadeDeEnsino.Regular
            End Select
        End Function

        ''' <summary>The name of an identity document type (TipoIdentificacaoEnum's description); "" for an unknown one.</summary>
        Public Overloads Shared Function DaTipoIdentificacao(IdTipoDocIdent As Integer) As String
            If Not [Enum].IsDefined(GetType(TipoIdentificacaoEnum), IdTipoDocIdent) Then Return ""
            Return EnumHelper.GetDescription(CType(IdTipoDocIdent, TipoIdentificacaoEnum))
        End Function

        ''' <summary>The identity document types (columns ID and Descricao), with ComAbreviatura also their short names (column Abrev).</summary>
        Public Overloads Shared Function DaTipoIdentificacao(ComAbreviatura As Boolean) As DataTable
            Dim dt As New DataTable("TiposIdentificacao")
            dt.Columns.Add("ID", GetType(Integer))
            dt.Columns.Add("Descricao", GetType(String))
            If ComAbreviatura Then dt.Columns.Add("Abrev", GetType(String))
            For Each t As TipoIdentificacaoEnum In [Enum].GetValues(GetType(TipoIdentificacaoEnum))
                Dim r = dt.Rows.Add(CInt(t), EnumHelper.GetDescription(t))
                If ComAbreviatura Then r("Abrev") = t.ToString()
            Next
            Return dt
        End Function
#End Region

    End Class
End Namespace
