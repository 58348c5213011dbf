' Rebuilds the in-memory data warehouse for the loader's Year. It reads enrolments of four groups
' (regular, professional, EFA and REC), grades, absences, behaviour records and lookup tables, and
' turns them into Student objects with parents, guardian, registration and disciplines. It then
' attaches the class lists and, optionally, planned and given lesson counts. The work runs in
' timed phases, and each phase stores its elapsed milliseconds in _phaseTimings under a fixed key.
' Bulk reads all happen before the assembly loops, which resolve ids through the dictionaries
' built from them. The finished warehouse replaces WH in one assignment at the very end.
Imports DW
Imports DW.Entities
Imports InovarDal
Imports InovarDal.DALMISI
Imports InovarDal.DataStructRegular
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DataWareHouseV2
Imports TalroZo.LoaderHelperDataStructs

Namespace DataWareHouseV2
Partial Public Class DataWareHouseLoaderV2
	Private Sub InitializeWareHouse()
		' The mapper, the timing table and the two DadosExtraTurmasLoader instances (one per
		' AppItem) are created anew on every call, so a second run starts with no timings or
		' mapper state from the previous one.
		_phaseTimings = New Dictionary(Of String, Long)()
		_mapper = New LoaderMapper()
		_dadosExtraLoader = New DadosExtraTurmasLoader(AppItem.inovar)
		_dadosExtraLoaderPro = New DadosExtraTurmasLoader(AppItem.profissional)
		Dim configEstatistica = New ConfigTurmaEstatistica()
		Dim novoWH = New DW.WareHouse()
		' One stopwatch serves every phase: Restart, run the step, then store ElapsedMilliseconds.
		' A step placed between a store and the next Restart, such as building
		' DadosExtraLoaderProfissional below, is counted in no phase.
		Dim _sw = Stopwatch.StartNew()
		' Selects the Year's classes that have no row in D_DisciplinaTurmaMISI (left join with
		' Fk_Turma null). DataTables.Distinct reduces the result to a list of Pk_Turma ids.
		Dim idsTurmasSemMisi As List(Of Integer) = DataTables.Distinct(Q(BdItem.inovar, "select Pk_Turma from M_Turma left join D_DisciplinaTurmaMISI on Pk_Turma = Fk_Turma where Fk_Turma is null and AnoLectivo = @Year", Parameter("Year", Year)))
		Dim misiService = New TalroZo.GLOBAL_.MISIService()
		' DaTabelaEquivalenciaDisciplinasMISI is called once per such class, with a label naming
		' this caller. This runs before any enrolment or grade is read, and the MisiInit timing
		' covers both the query and these calls.
		For Each IdTurma In idsTurmasSemMisi
			misiService.DaTabelaEquivalenciaDisciplinasMISI(IdTurma, "DataWareHouseLoader - InitializeWareHouse")
		Next
		_phaseTimings("MisiInit") = _sw.ElapsedMilliseconds
		_sw.Restart()
		' Maps a student id to that student's enrolment rows. This becomes the master map that the
		' professional rows are merged into below, and its keys drive the main assembly loop.
		Dim IdsAlunos = DaAlunos()
		_phaseTimings("DaAlunos") = _sw.ElapsedMilliseconds
		_sw.Restart()
		Dim IdsAlunosProfissional = DaAlunosProfissional() ' Buscar tambem alunos do profissional
		_phaseTimings("DaAlunosProfissional") = _sw.ElapsedMilliseconds
		' Built here because it needs PK_MatriculasProfissional, the module, absence and behaviour
		' flags, and the absence-type table. The assembly loop hands professional disciplines to
		' its SetDados, and the final step asks it for professional lesson counts.
		Dim DadosExtraLoaderProfissional = New DataWareHouseLoaderProfissional(Year, PK_MatriculasProfissional, carregaFaltas, carregaComportamentos, notasProfissionalModulos, LoaderHelpers.BuildTipoFalta())
		_sw.Restart()
		Dim listaAlunosEFA = DaAlunosEFA()
		_phaseTimings("DaAlunosEFA") = _sw.ElapsedMilliseconds
		_sw.Restart()
		Dim listaAlunosREC = DaAlunosREC()
		_phaseTimings("DaAlunosREC") = _sw.ElapsedMilliseconds
		' Merges professional enrolments into IdsAlunos per student. A student with two regular
		' rows and one professional row ends with three rows under one key. A student found only
		' in the professional set gets that set's list as it is.
		For Each pair In IdsAlunosProfissional
			If IdsAlunos.ContainsKey(pair.Key) Then
				IdsAlunos(pair.Key).AddRange(pair.Value)
			Else
				IdsAlunos(pair.Key) = pair.Value
			End If
		Next

		_sw.Restart()
		Dim notasBasico = DaNotasBasico()
		_phaseTimings("DaNotasBasico") = _sw.ElapsedMilliseconds
		_sw.Restart()
		Dim notasSec = DaNotasSecundario()
		_phaseTimings("DaNotasSecundario") = _sw.ElapsedMilliseconds
		' Basic and secondary grades are merged per key, and the key is later matched against
		' PK_Matricula. A key present in both results gets the two lists concatenated, basic
		' first.
		Dim listaNotas = New Dictionary(Of Integer, List(Of Notas))()
		For Each item In notasBasico.Concat(notasSec)
			If Not listaNotas.ContainsKey(item.Key) Then
				listaNotas(item.Key) = New List(Of Notas)()
			End If

			listaNotas(item.Key).AddRange(item.Value)
		Next

		Dim notasProfissional = New Dictionary(Of Integer, List(Of Notas))()
		Dim notasModulos As New Dictionary(Of Integer, List(Of NotaDW))
		_sw.Restart()
		' Only one of the two professional grade sources is read: module grades when
		' notasProfissionalModulos is set, otherwise DaNotasProfissional. The other variable keeps
		' its empty dictionary.
		If notasProfissionalModulos Then
			notasModulos = DataWareHouseLoaderNotas.DaNotasProfissional_Modulos(PK_MatriculasProfissional, Year)
		Else
			notasProfissional = DaNotasProfissional()
		End If

		_phaseTimings("DaNotasProfissional") = _sw.ElapsedMilliseconds
		Dim faltas = New Dictionary(Of String, List(Of LoaderHelperDataStructs.Faltas))()
		_sw.Restart()
		' Absences are read only outside module mode. In module mode faltas stays empty, so the
		' per-discipline absence lookup falls back to an empty list. The DaFaltas timing is stored
		' either way.
		If Not notasProfissionalModulos Then
			faltas = DaFaltas()
		End If

		_phaseTimings("DaFaltas") = _sw.ElapsedMilliseconds
		_sw.Restart()
		Dim comportamentos = DaComportamentos()
		_phaseTimings("DaComportamentos") = _sw.ElapsedMilliseconds
		' Groups behaviour records by "PK_Matricula#PK_Disciplina", the same key format built
		' inside the loop. Indexing a LINQ lookup with a missing key yields an empty sequence, so
		' disciplines without records need no check.
		Dim lookupScalableLevelPositivosOnly = comportamentos.ToLookup(Function(x) x.PK_Matricula & "#" & x.PK_Disciplina)
		' Maps a class id to the behaviour grade ids treated as positive. A class missing from it
		' uses an empty list in the loop, so each of its records is added as not positive.
		Dim idsGrausComportamentoPositivo = GetGrausComportamentoPositivosRegular(comportamentos)
		Dim AllStudents = IdsAlunos.Select(Function(x) x.Key)
		Dim Matriculas = IdsAlunos.SelectMany(Function(x) x.Value).ToList()
		Dim mapEncarregadosDeEducacao = New TalroZo.GLOBAL_.UtilService().GetParentescosAsDictionary()
		' Class ids per teaching type taken from the merged rows, with duplicates kept.
		Dim IdsTurmasRegular As List(Of Integer) = Matriculas.Where(Function(z) z.TipoEnsino = DW.TipoEnsino.Regular).Select(Function(y) y.PK_Turma).ToList()
		Dim IdsTurmasModular As List(Of Integer) = Matriculas.Where(Function(z) z.TipoEnsino = DW.TipoEnsino.Profissional).Select(Function(y) y.PK_Turma).ToList()
		_sw.Restart()
		Dim dictNacionalidade = LoaderHelpers.GetNacionalidades()
		' Guardian ids are split by teaching type because the two kinds load into separate
		' dictionaries of different entity types. Every row that is not Profissional, Extra
		' included, goes through the regular dictionary.
		Dim IdEncarregadoEducacaoRegular = Matriculas.Where(Function(x) Not x.TipoEnsino = DW.TipoEnsino.Profissional).Select(Function(e) e.IDEncarregadoEducacao).Distinct()
		Dim IdEncarregadoEducacaoProfissional = Matriculas.Where(Function(x) x.TipoEnsino = DW.TipoEnsino.Profissional).Select(Function(e) e.IDEncarregadoEducacao).Distinct()
		Dim EncarregadoEducacaoProfissional = LoaderHelpers.GetDicEncarregadosDeEducacaoProfissioanl(IdEncarregadoEducacaoProfissional)
		Dim EncarregadoEducacao = LoaderHelpers.GetDicEncarregadosDeEducacao(IdEncarregadoEducacaoRegular)
		' Parish, profession and postal-code ids are gathered from the enrolments and from both
		' guardian sets, deduplicated, and resolved in one batch each. The EFA and REC loops reuse
		' these same tables, so an id that appears only in their rows is not gathered here and
		' resolves to that loop's fallback.
		Dim IdsFreguesia = Matriculas.SelectMany(Function(x) New Integer() {x.IDFregesiaNaturalidade, x.IDFregesiaResidencia}).Union(EncarregadoEducacao.Values.Select(Function(x) x.Fk_Freguesia)).Union(EncarregadoEducacaoProfissional.Values.Select(Function(x) x.Fk_Freguesia)).Distinct()
		Dim freguesiasMisi = LoaderHelpers.GetFregesiasMisi(IdsFreguesia)
		' Keyed by the parish code CodFreg. The loops read the concelho label stored on each
		' student from it, and a code missing from it yields an empty string.
		Dim codigoDistritoFreguesiasMISI = LoaderHelpers.Get_ConcelhosPorFregesia(freguesiasMisi)
		Dim idsProfissao = Matriculas.SelectMany(Function(x) New Integer() {x.ProfissaoPai, x.ProfissaoMae}).Union(EncarregadoEducacao.Values.Select(Function(x) x.Fk_Profissao)).Union(EncarregadoEducacaoProfissional.Values.Select(Function(x) x.Fk_Profissao)).Distinct()
		Dim codigosProfissao = LoaderHelpers.GetProfissao(idsProfissao)
		Dim IdsCodigoPostal = Matriculas.Select(Function(y) y.IDCodigoPostal).Union(EncarregadoEducacao.Values.Select(Function(x) x.Fk_CodigoPostal)).Union(EncarregadoEducacaoProfissional.Values.Select(Function(x) x.Fk_CodigoPostal)).Distinct()
		Dim codigosPostais = TalroZo.EnsinoBasico.UtilService.HashCodigoPostal(IdsCodigoPostal)
		_phaseTimings("LookupTables") = _sw.ElapsedMilliseconds
		' Gives the period value that SetRate receives for each PeriodsOrgEnum entry used with it
		' below (T1, T2, T1_F, T2_F, T3, T4). The result depends on escolaUsaSemestres.
		Dim PeriodosDateTime = MomentosAvalHelper.GetEquivalencia(Year, escolaUsaSemestres)
		Dim ms = New TalroZo.EnsinoBasico.MatriculaService()
		_sw.Restart()
		' One Student object is built per student and per distinct class in that student's rows. A
		' student with rows in two classes is therefore added to the warehouse twice, and each
		' object carries only that class's registration and disciplines.
		For Each idstudent In AllStudents
			Dim idAluno = idstudent
			Dim matrList = IdsAlunos(idAluno)
			Dim transita = matrList.Any(Function(x) x.Transita)

			For Each PK_Turma In matrList.Select(Function(x) x.PK_Turma).Distinct()
				Dim turma = PK_Turma
				'Adicionar faltas e comportamentos
				Dim IdGrausComportamentoPositivos = New List(Of Integer)()
				If idsGrausComportamentoPositivo.ContainsKey(turma) Then
					IdGrausComportamentoPositivos = idsGrausComportamentoPositivo(turma)
				End If

				' Rows of this class are sorted newest enrolment first. mainReg, the newest,
				' supplies all personal, parent and registration data. It cannot be Nothing
				' because the class id came from these same rows. The order also decides which row
				' wins when a discipline name repeats.
				Dim orderedMatList = matrList.Where(Function(x) x.PK_Turma = turma).OrderByDescending(Function(x) x.DataMatricula).ToList()
				Dim mainReg = orderedMatList.FirstOrDefault()
				Dim strnotes As String = ""
				Dim idnacionalidade As Integer
				Dim idnaturalidade As Integer
				Dim idFormacao As Integer
				Dim idprofissao As Integer
				Dim idfregesia As Integer
				Dim idcodigopostal As Integer
				Dim idtipo As Integer
				Dim niftext As Integer
				Dim idtiposemprego As Integer
				Dim datanascimnetotext As Date
				' The guardian comes from the dictionary that matches mainReg's teaching type. The
				' two entity types are unrelated, so the branch is written twice. A missing
				' guardian becomes a placeholder with an empty name and the listed fields set to
				' zero.
				If mainReg.TipoEnsino = DW.TipoEnsino.Profissional Then
					Dim enc As BriteRix.DAL.EncarregadoEducacao = MilaLia.Core.Extensions.Collections.Dictionaries.Try(EncarregadoEducacaoProfissional, mainReg.IDEncarregadoEducacao, New BriteRix.DAL.EncarregadoEducacao() With {.Nome = "", .Nif = 0, .Residencia = "", .Fk_Profissao = 0, .Telefone = 0, .Fk_Naturalidade = 0, .Telemovel = 0, .Tipo = 0, .Email = "", .Fk_Nacionalidade = 0, .Fax = 0, .Fk_Concelho = 0, .Fk_CodigoPostal = 0})
					strnotes = enc.Nome
					idnacionalidade = enc.Fk_Nacionalidade
					idnaturalidade = enc.Fk_Naturalidade
					idFormacao = enc.Fk_FormacaoProfissional
					idprofissao = enc.Fk_Profissao
					idfregesia = enc.Fk_Freguesia
					idcodigopostal = enc.Fk_CodigoPostal
					idtipo = enc.Tipo
					niftext = enc.Nif
					idtiposemprego = enc.Fk_SituacaoEmprego
					datanascimnetotext = enc.DataNascimento
				Else
					Dim enc As InovarDal.DALIDENT.EncarregadoEducacao = MilaLia.Core.Extensions.Collections.Dictionaries.Try(EncarregadoEducacao, mainReg.IDEncarregadoEducacao, New InovarDal.DALIDENT.EncarregadoEducacao() With {.Nome = "", .Nif = 0, .Residencia = "", .Fk_Profissao = 0, .Telefone = 0, .Fk_Naturalidade = 0, .Telemovel = 0, .Tipo = 0, .Email = "", .Fk_Nacionalidade = 0, .Fax = 0, .Fk_Concelho = 0, .Fk_CodigoPostal = 0})
					strnotes = enc.Nome
					idnacionalidade = enc.Fk_Nacionalidade
					idnaturalidade = enc.Fk_Naturalidade
					idFormacao = enc.Fk_FormacaoProfissional
					idprofissao = enc.Fk_Profissao
					idfregesia = enc.Fk_Freguesia
					idcodigopostal = enc.Fk_CodigoPostal
					idtipo = enc.Tipo
					niftext = enc.Nif
					idtiposemprego = enc.Fk_SituacaoEmprego
					datanascimnetotext = enc.DataNascimento
				End If

				' Each id is turned into a label through dictNacionalidade, with "" as fallback.
				' Naturalness ids go through the same table. The guardian's nationality and
				' naturalness come from the guardian fields copied above.
				Dim NacionalidadePai = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, mainReg.IDNacionalidadePai, "")
				Dim NacionalidadeMae = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, idnacionalidade, "")
				Dim IdNacionalidadeMae = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, mainReg.IDNacionalidadeMae, "")
				Dim Nacionalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, mainReg.IDNacionalidade, "")
				Dim NaturalidadePai = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, mainReg.IDNaturalidadePai, "")
				Dim naturalidadeEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, idnaturalidade, "")
				Dim NaturalidadeMae = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, mainReg.IDNaturalidadeMae, "")
				Dim naturalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, mainReg.IDNaturalidade, "")
				' A parish missing from freguesiasMisi falls back to an entry with CodFreg 0.
				' GetCodigsoDistritoConcelhoFregesia returns a pair whose Item1 is taken as the
				' district code and Item2 as the concelho code.
				Dim freguesiaVazia As New Freguesias_Misi() With {.CodFreg = 0}
				Dim misiFreguesiaAluno = MilaLia.Core.Extensions.Collections.Dictionaries.Try(freguesiasMisi, mainReg.IDFregesiaResidencia, freguesiaVazia)
				Dim concelhoDistritoAluno = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(misiFreguesiaAluno.CodFreg)
				Dim codigoConcelhoAluno = concelhoDistritoAluno.Item2
				Dim codigoDistritoAluno = concelhoDistritoAluno.Item1
				Dim concelhoDataWareHouseAluno = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigoDistritoFreguesiasMISI, misiFreguesiaAluno.CodFreg, "")
				Dim misiFreguesiaNaturalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(freguesiasMisi, mainReg.IDFregesiaNaturalidade, freguesiaVazia)
				Dim ConcelhoDistritoNaturalidade = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(misiFreguesiaNaturalidade.CodFreg)
				Dim codigoConcelhoNaturalidade = ConcelhoDistritoNaturalidade.Item2
				Dim codigoDistritoNaturalidade = ConcelhoDistritoNaturalidade.Item1
				Dim concelhoDataWareHouseNaturalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigoDistritoFreguesiasMISI, misiFreguesiaNaturalidade.CodFreg, "")
				Dim misiFreguesiaEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(freguesiasMisi, idfregesia, freguesiaVazia)
				' A postal code missing from codigosPostais falls back to an entry with Codigo and
				' CP3 set to 0.
				Dim CodigoPostalAluno = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosPostais, mainReg.IDCodigoPostal, New T_Codigos_Postai() With {.CP3 = 0, .Codigo = 0})
				Dim CodigoPostalEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosPostais, idcodigopostal, New T_Codigos_Postai() With {.CP3 = 0, .Codigo = 0})
				' Codigo and CP3 go through StringToIntSafe only when IsNumeric accepts them;
				' otherwise 0 is passed. For example, a Codigo of "1234" becomes 1234, and an
				' empty or lettered one becomes 0.
				Dim NewStudent = New Student(mainReg.PK_Aluno, mainReg.Processo, mainReg.Aluno, LoaderMapper.GetGenero(mainReg.Genero), Nacionalidade, misiFreguesiaNaturalidade.Freguesia, concelhoDataWareHouseNaturalidade, misiFreguesiaAluno.Freguesia, _
					concelhoDataWareHouseAluno, mainReg.Residencia, If(Not IsNumeric(CodigoPostalAluno.Codigo), 0, StringToIntSafe(CodigoPostalAluno.Codigo)), If(Not IsNumeric(CodigoPostalAluno.CP3), 0, StringToIntSafe(CodigoPostalAluno.CP3)), mainReg.NIF, _
					mainReg.Processo.ToString(), mainReg.DataNascimento, naturalidade, CodigoPostalAluno.Localidade, mainReg.NElementosAgregado, mainReg.OutroDocIdent, mainReg.Id_TipoDocIdent, misiFreguesiaAluno.CodFreg)

				' Negative academic formation values are set to 0 before GetFormacaoAcademica maps
				' them, so -1 becomes 0. The value is written back onto mainReg itself, so later
				' readers of that row also see 0.
				If mainReg.FormacaoAcademicaPai < 0 Then
					mainReg.FormacaoAcademicaPai = 0
				End If

				If mainReg.FormacaoAcademicaMae < 0 Then
					mainReg.FormacaoAcademicaMae = 0
				End If

				' The parent's profession id is mapped to its code with 9998 as fallback and
				' passed as text. The CP4 and CP3 parts pass through StringToIntSafe.
				NewStudent.AddFather(mainReg.Pai, GenderEnum.Male, LoaderMapper.GetFormacaoAcademica(mainReg.FormacaoAcademicaPai), NacionalidadePai,
					CStr(MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosProfissao, mainReg.ProfissaoPai, 9998)), "", "", "", "",
					"", StringToIntSafe(mainReg.CP4Pai), StringToIntSafe(mainReg.CP3Pai), 0, mainReg.Id_SituacaoEmp_Pai, NaturalidadePai, mainReg.CPLocalidadePai, mainReg.DataNascimento_Pai, "")
				NewStudent.AddMother(mainReg.Mae, GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(mainReg.FormacaoAcademicaMae), IdNacionalidadeMae,
					CStr(MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosProfissao, mainReg.ProfissaoMae, 9998)), "", "", "", "", "",
					StringToIntSafe(mainReg.CP4Mae), StringToIntSafe(mainReg.CP3Mae), 0, mainReg.Id_SituacaoEmp_Mae, NaturalidadeMae, mainReg.CPLocalidadeMae, mainReg.DataNascimento_Mae, "")
				' The guardian is added with the values copied from whichever guardian entity was
				' chosen above. Its kinship type is mapped through mapEncarregadosDeEducacao,
				' giving Nothing when the type is absent. Unlike the parents' codes, the
				' profession code here is passed without CStr.
				NewStudent.AddEncarregadoDeEducacao(strnotes, GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(idFormacao), NacionalidadeMae,
					MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosProfissao, idprofissao, 9998), "", "", misiFreguesiaEncarregado.Freguesia, "", "", StringToIntSafe(CodigoPostalEncarregado.Codigo), StringToIntSafe(CodigoPostalEncarregado.CP3), niftext, idtiposemprego, naturalidadeEncarregado, CodigoPostalEncarregado.Localidade, MilaLia.Core.Extensions.Collections.Dictionaries.Try(mapEncarregadosDeEducacao, idtipo, Nothing), datanascimnetotext, misiFreguesiaEncarregado.CodFreg)

				If mainReg.TipoEnsino = DW.TipoEnsino.Profissional Then
					' For professional rows, the enrolment state is derived from the
					' per-discipline states. Rows are grouped by Fk_SituacaoMatriculaDisciplina,
					' each group keeps its latest state date and its row count, and the groups are
					' ordered newest first.
					Dim list = orderedMatList.GroupBy(Function(x) x.Fk_SituacaoMatriculaDisciplina).Select(Function(g) New With {
						Key .idSituacao = g.Key,
						Key .dataSituacao = g.Max(Function(x) x.DataStituacaoDisciplina),
						Key .numeroDisciplinas = g.Count()
					}).OrderByDescending(Function(x) x.dataSituacao).ToList()
					Dim IdStateDiciplina As Integer
					Dim datestateyear As Date
					' With a single state group, that group's state and date are used directly.
					If list.Count = 1 Then
						IdStateDiciplina = list.First.idSituacao
						datestateyear = list.First.dataSituacao
					Else
						' With several groups, the state starts at 1. The first group, newest
						' first, whose id is 7, 2, 3 or 6 and whose date has already passed, wins.
						' If none qualifies, the state stays 1 and the date stays unassigned.
						IdStateDiciplina = 1

						' Example: a group with state 1 dated last week and one with state 3 dated
						' last month give state 3 with last month's date, because the state 1
						' group is passed over.
						For Each itm In list
							If {7, 2, 3, 6}.Contains(itm.idSituacao) AndAlso Now > itm.dataSituacao Then
								IdStateDiciplina = itm.idSituacao
								datestateyear = itm.dataSituacao
								Exit For
							End If
						Next
					End If

					' Select Case matches only once, so a 6 becomes 7 and stops there, while an
					' original 7 becomes 11. State 1 takes mainReg's enrolment date, which also
					' covers the case where no group qualified and the date was never set.
					Select Case IdStateDiciplina
						Case 6
							IdStateDiciplina = 7

						Case 7
							IdStateDiciplina = 11

						Case 1
							datestateyear = mainReg.DataMatricula
					End Select

					' The professional year and level are resolved through
					' GetLevelByOrderProfissional, from FK_AnoTurma and FK_Nivel.
					DataWareHouseLoaderCommon.AddRegistration(NewStudent, mainReg, DW.TipoEnsino.Profissional, LevelEnum.GetLevelByOrderProfissional(mainReg.FK_AnoTurma).ID, LevelEnum.GetLevelByOrderProfissional(mainReg.FK_Nivel).ID, LoaderMapper.GetSituacaoMatricula(IdStateDiciplina), datestateyear, _mapper)
				ElseIf mainReg.TipoEnsino = DW.TipoEnsino.Regular Then
					' A regular registration is dated from DataMatricula while the mapped state is
					' Matriculado, and from DataSituacao otherwise.
					Dim d As Date = If(LoaderMapper.GetSituacaoMatricula(mainReg.PK_SituacaoMatricula) = RegistrationSituationEnum.Matriculado, mainReg.DataMatricula, mainReg.DataSituacao)
					Dim IdNivel = LevelEnum.TryGetLevelByID(mainReg.FK_Nivel)
					Dim IdAno = LevelEnum.TryGetLevelByID(mainReg.FK_AnoTurma)
					' If either id maps to no level, Continue For skips the rest of this class: no
					' registration, no disciplines and no AddStudent. The student is then absent
					' from the warehouse for this class.
					If Not IdNivel.HasValue OrElse Not IdAno.HasValue Then
						Continue For
					End If
					DataWareHouseLoaderCommon.AddRegistration(NewStudent, mainReg, DW.TipoEnsino.Regular, IdAno.Value.ID, IdNivel.Value.ID, LoaderMapper.GetSituacaoMatricula(mainReg.PK_SituacaoMatricula), d, _mapper)
				ElseIf mainReg.TipoEnsino = DW.TipoEnsino.Extra Then
				End If

				Dim PK_Matricula = mainReg.PK_Matricula
				Dim PK_Aluno = mainReg.PK_Aluno
				' Grades, behaviour and absences are all keyed by mainReg's PK_Matricula, even for
				' disciplines that come from older rows of the same class. A key missing from
				' listaNotas gives an empty grade list.
				Dim notasMatricula As List(Of Notas) = If(listaNotas.ContainsKey(PK_Matricula), listaNotas(PK_Matricula), New List(Of Notas)())
				For Each item In orderedMatList
					Dim PK_Disciplina = item.PK_Disciplina
					Dim Disciplina = item.Disciplina
					Dim PK_TurmaDisciplina = item.PK_Turma
					' Disciplines are matched by name (Disciplina). Because rows are newest first,
					' the first row carrying a name wins, and later rows with the same name are
					' skipped.
					If NewStudent.Disciplinas.Any(Function(x) x.Disciplina = Disciplina) Then
					Else
						Dim MainDisc = item
						' A row whose discipline state lies outside 1 to 11 is dropped, and no
						' discipline is added for it.
						If item.Fk_SituacaoMatriculaDisciplina < 1 OrElse item.Fk_SituacaoMatriculaDisciplina > 11 Then
							Continue For
						End If

						Dim iDisciplina = New MatriculaDisciplina(MainDisc.Disciplina, MainDisc.SiglaDisciplina, LoaderMapper.GetSituacaoMatricula(item.Fk_SituacaoMatriculaDisciplina), _mapper.GetGrupoDescricao(item.PK_GrupoOpcaoDisciplinar), item.DataStituacaoDisciplina, item.PK_Turma, item.ComplementoCurricular, MainDisc.OrdemDisciplina)

						If item.TipoEnsino = DW.TipoEnsino.Profissional Then
							' Professional disciplines get their data from
							' DadosExtraLoaderProfissional. The grade, behaviour and absence steps
							' below apply only to regular rows, and Extra rows get none of them.
							DadosExtraLoaderProfissional.SetDados(PK_Matricula, PK_Disciplina, PK_TurmaDisciplina, NewStudent, iDisciplina)
						ElseIf item.TipoEnsino = DW.TipoEnsino.Regular Then
							For Each NotaSemestre As Notas In notasMatricula.Where(Function(X) X.PK_Disciplina = PK_Disciplina)
								' f3 is the threshold for this grade's education level.
								' Non-numeric Cif or NotaExame values are overwritten with the
								' text "empty" on the Notas object. A value counts as positive
								' only when it is numeric and strictly above f3. With a threshold
								' of 9, a Cif of "10" is positive and "9" is not.
								Dim f3 = LoaderHelpers.GetNotaParaCompararPositiva(NotaSemestre.IDNivelEnsino)
								NotaSemestre.Cif = If(IsNumeric(NotaSemestre.Cif), NotaSemestre.Cif, "empty")
								NotaSemestre.NotaExame = If(IsNumeric(NotaSemestre.NotaExame), NotaSemestre.NotaExame, "empty")
								Dim IsPositivaNota1 As Boolean = If(IsNumeric(NotaSemestre.Cif), CDbl(NotaSemestre.Cif) > f3, False)
								Dim IsPositivaExame As Boolean = If(IsNumeric(NotaSemestre.NotaExame), CDbl(NotaSemestre.NotaExame) > f3, False)
								' Each period is set only if its grade or its alínea is non-empty.
								' S1 and S2 go to T1 and T2, NotaT1 and NotaT2 go to T1_F and
								' T2_F, and NotaT3 and NotaT4 go to T3 and T4, all dated through
								' PeriodosDateTime. The positive flags come from the Notas row.
								If Not DW.Utils.ISEmptyRate(NotaSemestre.NotaS1) OrElse Not DW.Utils.ISEmptyRate(NotaSemestre.NotaS1Alinea) Then
									iDisciplina.SetRate(PeriodosDateTime(PeriodsOrgEnum.T1), PeriodsOrgEnum.T1, NotaSemestre.NotaS1, NotaSemestre.NotaS1Positiva, NotaSemestre.NotaS1Alinea)
								End If

								If Not DW.Utils.ISEmptyRate(NotaSemestre.NotaS2) OrElse Not DW.Utils.ISEmptyRate(NotaSemestre.NotaS2Alinea) Then
									iDisciplina.SetRate(PeriodosDateTime(PeriodsOrgEnum.T2), PeriodsOrgEnum.T2, NotaSemestre.NotaS2, NotaSemestre.NotaS2Positiva, NotaSemestre.NotaS2Alinea)
								End If

								If Not DW.Utils.ISEmptyRate(NotaSemestre.NotaT1) OrElse Not DW.Utils.ISEmptyRate(NotaSemestre.NotaT1Alinea) Then
									iDisciplina.SetRate(PeriodosDateTime(PeriodsOrgEnum.T1_F), PeriodsOrgEnum.T1_F, NotaSemestre.NotaT1, NotaSemestre.NotaT1Positiva, NotaSemestre.NotaT1Alinea)
								End If

								If Not DW.Utils.ISEmptyRate(NotaSemestre.NotaT2) OrElse Not DW.Utils.ISEmptyRate(NotaSemestre.NotaT2Alinea) Then
									iDisciplina.SetRate(PeriodosDateTime(PeriodsOrgEnum.T2_F), PeriodsOrgEnum.T2_F, NotaSemestre.NotaT2, NotaSemestre.NotaT2Positiva, NotaSemestre.NotaT2Alinea)
								End If

								If Not DW.Utils.ISEmptyRate(NotaSemestre.NotaT3) OrElse Not DW.Utils.ISEmptyRate(NotaSemestre.NotaT3Alinea) Then
									iDisciplina.SetRate(PeriodosDateTime(PeriodsOrgEnum.T3), PeriodsOrgEnum.T3, NotaSemestre.NotaT3, NotaSemestre.NotaT3Positiva, NotaSemestre.NotaT3Alinea)
								End If

								If Not DW.Utils.ISEmptyRate(NotaSemestre.NotaT4) OrElse Not DW.Utils.ISEmptyRate(NotaSemestre.NotaT4Alinea) Then
									iDisciplina.SetRate(PeriodosDateTime(PeriodsOrgEnum.T4), PeriodsOrgEnum.T4, NotaSemestre.NotaT4, NotaSemestre.NotaT4Positiva, NotaSemestre.NotaT4Alinea)
								End If

								' Nota1 to Nota3 pass the PeriodsEnum values Trim1 to Trim3
								' directly, rather than a PeriodosDateTime entry, paired with Q1
								' to Q3.
								If Not DW.Utils.ISEmptyRate(NotaSemestre.Nota1) OrElse Not DW.Utils.ISEmptyRate(NotaSemestre.Alinea1) Then
									iDisciplina.SetRate(PeriodsEnum.Trim1, PeriodsOrgEnum.Q1, NotaSemestre.Nota1, NotaSemestre.Nota1Positiva, NotaSemestre.Alinea1)
								End If

								If Not DW.Utils.ISEmptyRate(NotaSemestre.Nota2) OrElse Not DW.Utils.ISEmptyRate(NotaSemestre.Alinea2) Then
									iDisciplina.SetRate(PeriodsEnum.Trim2, PeriodsOrgEnum.Q2, NotaSemestre.Nota2, NotaSemestre.Nota2Positiva, NotaSemestre.Alinea2)
								End If

								If Not DW.Utils.ISEmptyRate(NotaSemestre.Nota3) OrElse Not DW.Utils.ISEmptyRate(NotaSemestre.Alinea3) Then
									iDisciplina.SetRate(PeriodsEnum.Trim3, PeriodsOrgEnum.Q3, NotaSemestre.Nota3, NotaSemestre.Nota3Positiva, NotaSemestre.Alinea3)
								End If

								' The exam and the final classification carry the flags computed
								' above, with an empty alínea.
								If Not DW.Utils.ISEmptyRate(NotaSemestre.NotaExame) Then
									iDisciplina.SetRate(PeriodsEnum.Exame, PeriodsOrgEnum.Exame, NotaSemestre.NotaExame, IsPositivaExame, "")
								End If

								If Not DW.Utils.ISEmptyRate(NotaSemestre.Cif) Then
									iDisciplina.SetRate(PeriodsEnum.ClassificacaoFinal, PeriodsOrgEnum.ClassificacaoFinal, NotaSemestre.Cif, IsPositivaNota1, "")
								End If

								' CFD is always stored with the positive flag set, whatever its
								' value.
								If Not DW.Utils.ISEmptyRate(NotaSemestre.CFD) Then
									iDisciplina.SetRate(PeriodsEnum.ClassificacaoFinalDisciplina, PeriodsOrgEnum.ClassificacaoFinalDisciplina, NotaSemestre.CFD, True, "")
								End If

								' Organizacao is overwritten by every grade row, so the last row
								' processed for the last regular discipline decides it.
								NewStudent.Organizacao = NotaSemestre.Org
							Next

							' Each behaviour record of this enrolment and discipline is added with
							' a flag telling whether its grade is in the class's positive list.
							Dim keyLoOp As String = PK_Matricula & "#" & PK_Disciplina
							Dim lookLocal = lookupScalableLevelPositivosOnly(keyLoOp)
							For Each cmp In lookLocal.Where(Function(x) x.PK_Disciplina = PK_Disciplina)
								Dim hasIt As Boolean = IdGrausComportamentoPositivos.Contains(cmp.Grau)
								iDisciplina.AddComportamento(cmp.Data, hasIt)
							Next

							' Absences are keyed by enrolment, discipline and the row's class,
							' joined with "#". Only absence types 1 to 5 are kept, mapped through
							' GetTipoFalta.
							For Each fal In MilaLia.Core.Extensions.Collections.Dictionaries.Try(faltas, PK_Matricula & "#" & PK_Disciplina & "#" & item.PK_Turma, New List(Of LoaderHelperDataStructs.Faltas)())
								If fal.PK_TipoFalta >= 1 AndAlso fal.PK_TipoFalta <= 5 Then
									iDisciplina.AddAbsence(fal.DataFalta, fal.HoraInicio, fal.HoraTermo, LoaderMapper.GetTipoFalta(fal.PK_TipoFalta))
								End If
							Next
						End If

						' The discipline is added even when it has no grades, behaviour or
						' absences.
						NewStudent.AddDiscipline(iDisciplina)
					End If
				Next

				' Reached once for each class that was not skipped by the level check.
				novoWH.AddStudent(NewStudent)
			Next
		Next
		_phaseTimings("AssemblyLoopRegular") = _sw.ElapsedMilliseconds
		_sw.Restart()
		' EFA rows become students one per row, with no grouping by student, and always use the
		' regular guardian dictionary. Each gets parents, a guardian and one registration, but no
		' disciplines.
		For Each _dadoAlunosEFA In listaAlunosEFA
			Dim OEncarregadoEducacao = MilaLia.Core.Extensions.Collections.Dictionaries.Try(EncarregadoEducacao, _dadoAlunosEFA.IDEncarregadoEducacao, New InovarDal.DALIDENT.EncarregadoEducacao() With {.Nome = "", .Nif = 0, .Residencia = "", .Fk_Profissao = 0, .Telefone = "0", .Fk_Naturalidade = 0, .Telemovel = "0", .Tipo = 0, .Email = "", .Fk_Nacionalidade = 0, .Fax = "0", .Fk_Concelho = 0, .Fk_CodigoPostal = 0})
			Dim NacionalidadePai = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosEFA.IDNacionalidadePai, "")
			Dim NacionalidadeMae = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, OEncarregadoEducacao.Fk_Nacionalidade, "")
			Dim IdNacionalidadeMae = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosEFA.IDNacionalidadeMae, "")
			Dim Nacionalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosEFA.IDNacionalidade, "")
			' These four lookups go through Try with an empty-string default, as in the
			' regular loop.
			Dim NaturalidadePai = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosEFA.IDNaturalidadePai, "")
			Dim naturalidadeEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, OEncarregadoEducacao.Fk_Naturalidade, "")
			Dim NaturalidadeMae = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosEFA.IDNaturalidadeMae, "")
			Dim naturalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosEFA.IDNaturalidade, "")
			Dim freguesiaVazia As New Freguesias_Misi() With {.CodFreg = 0}
			Dim misiFreguesiaAluno = MilaLia.Core.Extensions.Collections.Dictionaries.Try(freguesiasMisi, _dadoAlunosEFA.IDFregesiaResidencia, freguesiaVazia)
			Dim concelhoDistritoAluno = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(misiFreguesiaAluno.CodFreg)
			Dim codigoConcelhoAluno = concelhoDistritoAluno.Item2
			Dim codigoDistritoAluno = concelhoDistritoAluno.Item1
			Dim concelhoDataWareHouseAluno = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigoDistritoFreguesiasMISI, misiFreguesiaAluno.CodFreg, "")
			Dim misiFreguesiaNaturalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(freguesiasMisi, _dadoAlunosEFA.IDFregesiaNaturalidade, freguesiaVazia)
			Dim ConcelhoDistritoNaturalidade = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(misiFreguesiaNaturalidade.CodFreg)
			Dim codigoConcelhoNaturalidade = ConcelhoDistritoNaturalidade.Item2
			Dim codigoDistritoNaturalidade = ConcelhoDistritoNaturalidade.Item1
			Dim concelhoDataWareHouseNaturalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigoDistritoFreguesiasMISI, misiFreguesiaNaturalidade.CodFreg, "")
			Dim misiFreguesiaEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(freguesiasMisi, OEncarregadoEducacao.Fk_Freguesia, freguesiaVazia)
			' Unlike the regular loop, the postal parts here go to StringToIntSafe without an
			' IsNumeric check. The student fallback sets them as the text "0".
			Dim CodigoPostalAluno = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosPostais, _dadoAlunosEFA.IDCodigoPostal, New T_Codigos_Postai() With {.CP3 = "0", .Codigo = "0"})
			Dim CodigoPostalEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosPostais, OEncarregadoEducacao.Fk_CodigoPostal, New T_Codigos_Postai() With {.CP3 = 0, .Codigo = 0})
			Dim NewStudent = New Student(_dadoAlunosEFA.PK_Aluno, _dadoAlunosEFA.Processo.ToString(), _dadoAlunosEFA.Aluno, LoaderMapper.GetGenero(_dadoAlunosEFA.Genero), Nacionalidade, misiFreguesiaNaturalidade.Freguesia, concelhoDataWareHouseNaturalidade,
				misiFreguesiaAluno.Freguesia, concelhoDataWareHouseAluno, _dadoAlunosEFA.Residencia, StringToIntSafe(CodigoPostalAluno.Codigo), StringToIntSafe(CodigoPostalAluno.CP3), _dadoAlunosEFA.NIF,
				_dadoAlunosEFA.Processo.ToString(),
				_dadoAlunosEFA.DataNascimento, naturalidade, CodigoPostalAluno.Localidade, _dadoAlunosEFA.NElementosAgregado, _dadoAlunosEFA.OutroDocIdent, _dadoAlunosEFA.Id_TipoDocIdent, misiFreguesiaAluno.CodFreg)

			If _dadoAlunosEFA.FormacaoAcademicaPai < 0 Then
				_dadoAlunosEFA.FormacaoAcademicaPai = 0
			End If

			If _dadoAlunosEFA.FormacaoAcademicaMae < 0 Then
				_dadoAlunosEFA.FormacaoAcademicaMae = 0
			End If

			NewStudent.AddFather(_dadoAlunosEFA.Pai, GenderEnum.Male, LoaderMapper.GetFormacaoAcademica(_dadoAlunosEFA.FormacaoAcademicaPai), NacionalidadePai, CStr(MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosProfissao, _dadoAlunosEFA.ProfissaoPai, 9998)), "", "", "", "", "", StringToIntSafe(_dadoAlunosEFA.CP4Pai), StringToIntSafe(_dadoAlunosEFA.CP3Pai), 0, _dadoAlunosEFA.Id_SituacaoEmp_Pai, NaturalidadePai, _dadoAlunosEFA.CPLocalidadePai,
				_dadoAlunosEFA.DataNascimento_Pai, "")
			NewStudent.AddMother(_dadoAlunosEFA.Mae, GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(_dadoAlunosEFA.FormacaoAcademicaMae), IdNacionalidadeMae, CStr(MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosProfissao, _dadoAlunosEFA.ProfissaoMae, 9998)), "", "", "", "", "", StringToIntSafe(_dadoAlunosEFA.CP4Mae), StringToIntSafe(_dadoAlunosEFA.CP3Mae), 0, _dadoAlunosEFA.Id_SituacaoEmp_Mae, NaturalidadeMae, _dadoAlunosEFA.CPLocalidadeMae,
				_dadoAlunosEFA.DataNascimento_Mae, "")
			NewStudent.AddEncarregadoDeEducacao(OEncarregadoEducacao.Nome, GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(OEncarregadoEducacao.Fk_FormacaoProfissional), NacionalidadeMae,
				MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosProfissao, OEncarregadoEducacao.Fk_Profissao, 9998), "", "", misiFreguesiaEncarregado.Freguesia, "", "", StringToIntSafe(CodigoPostalEncarregado.Codigo), StringToIntSafe(CodigoPostalEncarregado.CP3), OEncarregadoEducacao.Nif,
				OEncarregadoEducacao.Fk_SituacaoEmprego, naturalidadeEncarregado, CodigoPostalEncarregado.Localidade,
				MilaLia.Core.Extensions.Collections.Dictionaries.Try(mapEncarregadosDeEducacao, OEncarregadoEducacao.Tipo, Nothing), OEncarregadoEducacao.DataNascimento, misiFreguesiaEncarregado.CodFreg)
			' The registration date follows the same rule as in the regular loop. The registration
			' is added directly through Student.AddRegistration, with LevelEnum.EFA as both year
			' and level and TipoEnsino.Extra.
			Dim d As Date = If(LoaderMapper.GetSituacaoMatricula(_dadoAlunosEFA.PK_SituacaoMatricula) = RegistrationSituationEnum.Matriculado, _dadoAlunosEFA.DataMatricula, _dadoAlunosEFA.DataSituacao)
			NewStudent.AddRegistration(LoaderMapper.GetSituacaoMatricula(_dadoAlunosEFA.PK_SituacaoMatricula), d, _dadoAlunosEFA.DataMatricula, LevelEnum.EFA.ID, _dadoAlunosEFA.PK_Turma, _dadoAlunosEFA.Turma, _mapper.GetEscola(_dadoAlunosEFA.PK_Escola), LevelEnum.EFA.ID, _dadoAlunosEFA.IDCurriculo, _dadoAlunosEFA.Curriculo, _dadoAlunosEFA.Transita, _dadoAlunosEFA.TemComputador, _dadoAlunosEFA.TemInternet, _dadoAlunosEFA.GetEscalaoAse, DW.TipoEnsino.Extra, _dadoAlunosEFA.NEE, False, _dadoAlunosEFA.MISI, _dadoAlunosEFA.PIEF, _dadoAlunosEFA.PCA, False, _dadoAlunosEFA.UsaTransporte, _dadoAlunosEFA.EscalaoAbonoFamilia, _dadoAlunosEFA.EnsinoArticulado, _dadoAlunosEFA.AEC, _dadoAlunosEFA.OrdemNaTurma)
			novoWH.AddStudent(NewStudent)
		Next
		_phaseTimings("AssemblyLoopEFA") = _sw.ElapsedMilliseconds
		_sw.Restart()
		' listaAlunosREC can hold several rows per student, one per discipline. AllStudentsRec
		' records each student already handled, so only the first row of a student builds a
		' Student, and all of that student's rows are gathered to derive the overall state.
		Dim AllStudentsRec As New List(Of Integer)
		For Each _dadoAlunosREC In listaAlunosREC
			If AllStudentsRec.Contains(_dadoAlunosREC.PK_Aluno) Then Continue For
			Dim ListaDisciplinas = listaAlunosREC.FindAll(Function(x) x.PK_Aluno = _dadoAlunosREC.PK_Aluno)
			' The enrolment state is replaced by 3, 4 or 2 only when every one of the student's
			' rows has that discipline state; mixed states keep the row's own value. For example,
			' three rows all at 4 set 4, while rows at 2 and 3 change nothing. The new value is
			' written onto the row object itself.
			If ListaDisciplinas.Where(Function(x) x.Fk_SituacaoMatriculaDisciplina = 3).Count = ListaDisciplinas.Count Then
				_dadoAlunosREC.PK_SituacaoMatricula = 3
			End If
			If ListaDisciplinas.Where(Function(x) x.Fk_SituacaoMatriculaDisciplina = 4).Count = ListaDisciplinas.Count Then
				_dadoAlunosREC.PK_SituacaoMatricula = 4
			End If
			If ListaDisciplinas.Where(Function(x) x.Fk_SituacaoMatriculaDisciplina = 2).Count = ListaDisciplinas.Count Then
				_dadoAlunosREC.PK_SituacaoMatricula = 2
			End If
			AllStudentsRec.Add(_dadoAlunosREC.PK_Aluno)
			Dim OEncarregadoEducacao = MilaLia.Core.Extensions.Collections.Dictionaries.Try(EncarregadoEducacao, _dadoAlunosREC.IDEncarregadoEducacao, New InovarDal.DALIDENT.EncarregadoEducacao() With {.Nome = "", .Nif = 0, .Residencia = "", .Fk_Profissao = 0, .Telefone = "0", .Fk_Naturalidade = 0, .Telemovel = "0", .Tipo = 0, .Email = "", .Fk_Nacionalidade = 0, .Fax = "0", .Fk_Concelho = 0, .Fk_CodigoPostal = 0})
			' In the REC loop every nationality and naturalness lookup goes through Try with an
			' empty-string default, the guardian's included.
			Dim NacionalidadeEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, OEncarregadoEducacao.Fk_Nacionalidade, "")
			Dim NacionalidadePai = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosREC.IDNacionalidadePai, "")
			Dim NacionalidadeMae = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosREC.IDNacionalidadeMae, "")
			Dim Nacionalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosREC.IDNacionalidade, "")
			Dim NaturalidadePai = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosREC.IDNaturalidadePai, "")
			Dim naturalidadeEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, OEncarregadoEducacao.Fk_Naturalidade, "")
			Dim NaturalidadeMae = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosREC.IDNaturalidadeMae, "")
			Dim naturalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(dictNacionalidade, _dadoAlunosREC.IDNaturalidade, "")
			' The parish fallback here is Inv_Concelho, with CodFreg "0". It is shared by all
			' three parish lookups of the REC student.
			Dim Inv_Concelho As New Freguesias_Misi() With {.CodFreg = "0"}
			Dim misiFreguesiaAluno = MilaLia.Core.Extensions.Collections.Dictionaries.Try(freguesiasMisi, _dadoAlunosREC.IDFregesiaResidencia, Inv_Concelho)
			Dim concelhoDistritoAluno = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(misiFreguesiaAluno.CodFreg)
			Dim codigoConcelhoAluno = concelhoDistritoAluno.Item2
			Dim codigoDistritoAluno = concelhoDistritoAluno.Item1
			Dim concelhoDataWareHouseAluno = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigoDistritoFreguesiasMISI, misiFreguesiaAluno.CodFreg, "")
			Dim misiFreguesiaNaturalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(freguesiasMisi, _dadoAlunosREC.IDFregesiaNaturalidade, Inv_Concelho)
			Dim ConcelhoDistritoNaturalidade = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(misiFreguesiaNaturalidade.CodFreg)
			Dim codigoConcelhoNaturalidade = ConcelhoDistritoNaturalidade.Item2
			Dim codigoDistritoNaturalidade = ConcelhoDistritoNaturalidade.Item1
			Dim concelhoDataWareHouseNaturalidade = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigoDistritoFreguesiasMISI, misiFreguesiaNaturalidade.CodFreg, "")
			Dim misiFreguesiaEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(freguesiasMisi, OEncarregadoEducacao.Fk_Freguesia, Inv_Concelho)
			Dim CodigoPostalAluno = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosPostais, _dadoAlunosREC.IDCodigoPostal, New T_Codigos_Postai() With {.CP3 = "0", .Codigo = "0"})
			Dim CodigoPostalEncarregado = MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosPostais, OEncarregadoEducacao.Fk_CodigoPostal, New T_Codigos_Postai() With {.CP3 = 0, .Codigo = 0})
			Dim NewStudent = New Student(_dadoAlunosREC.PK_Aluno, _dadoAlunosREC.Processo.ToString(), _dadoAlunosREC.Aluno, LoaderMapper.GetGenero(_dadoAlunosREC.Genero), Nacionalidade, misiFreguesiaNaturalidade.Freguesia, concelhoDataWareHouseNaturalidade,
				misiFreguesiaAluno.Freguesia, concelhoDataWareHouseAluno, _dadoAlunosREC.Residencia, StringToIntSafe(CodigoPostalAluno.Codigo), StringToIntSafe(CodigoPostalAluno.CP3), _dadoAlunosREC.NIF, _dadoAlunosREC.Processo.ToString(),
				_dadoAlunosREC.DataNascimento, naturalidade, CodigoPostalAluno.Localidade, _dadoAlunosREC.NElementosAgregado, _dadoAlunosREC.OutroDocIdent, _dadoAlunosREC.Id_TipoDocIdent, misiFreguesiaAluno.CodFreg)
			If _dadoAlunosREC.FormacaoAcademicaPai < 0 Then _dadoAlunosREC.FormacaoAcademicaPai = 0
			If _dadoAlunosREC.FormacaoAcademicaMae < 0 Then _dadoAlunosREC.FormacaoAcademicaMae = 0
			NewStudent.AddFather(_dadoAlunosREC.Pai, GenderEnum.Male, LoaderMapper.GetFormacaoAcademica(_dadoAlunosREC.FormacaoAcademicaPai), NacionalidadePai, CStr(MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosProfissao, _dadoAlunosREC.ProfissaoPai, 9998)), "", "", "", "", "", StringToIntSafe(_dadoAlunosREC.CP4Pai), StringToIntSafe(_dadoAlunosREC.CP3Pai), 0, _dadoAlunosREC.Id_SituacaoEmp_Pai, NaturalidadePai, _dadoAlunosREC.CPLocalidadePai, _dadoAlunosREC.DataNascimento_Pai, "")
			NewStudent.AddMother(_dadoAlunosREC.Mae, GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(_dadoAlunosREC.FormacaoAcademicaMae), NacionalidadeMae, CStr(MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosProfissao, _dadoAlunosREC.ProfissaoMae, 9998)), "", "", "", "", "", StringToIntSafe(_dadoAlunosREC.CP4Mae), StringToIntSafe(_dadoAlunosREC.CP3Mae), 0, _dadoAlunosREC.Id_SituacaoEmp_Mae, NaturalidadeMae, _dadoAlunosREC.CPLocalidadeMae, _dadoAlunosREC.DataNascimento_Mae, "")
			NewStudent.AddEncarregadoDeEducacao(OEncarregadoEducacao.Nome, GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(OEncarregadoEducacao.Fk_FormacaoProfissional), NacionalidadeEncarregado, MilaLia.Core.Extensions.Collections.Dictionaries.Try(codigosProfissao, OEncarregadoEducacao.Fk_Profissao, 9998), "", "", misiFreguesiaEncarregado.Freguesia, "", "", StringToIntSafe(CodigoPostalEncarregado.Codigo), StringToIntSafe(CodigoPostalEncarregado.CP3), OEncarregadoEducacao.Nif, OEncarregadoEducacao.Fk_SituacaoEmprego, naturalidadeEncarregado, CodigoPostalEncarregado.Localidade, MilaLia.Core.Extensions.Collections.Dictionaries.Try(mapEncarregadosDeEducacao, OEncarregadoEducacao.Tipo, Nothing), OEncarregadoEducacao.DataNascimento, misiFreguesiaEncarregado.CodFreg)
			Dim d As Date = If(LoaderMapper.GetSituacaoMatricula(_dadoAlunosREC.PK_SituacaoMatricula) = RegistrationSituationEnum.Matriculado, _dadoAlunosREC.DataMatricula, _dadoAlunosREC.DataSituacao)
			' REC uses GetLevelByOrderRecorrente on FK_Nivel for both the year and the level
			' arguments, with TipoEnsino.Recorrente. The date follows the same Matriculado rule as
			' the other loops.
			DataWareHouseLoaderCommon.AddRegistration(NewStudent, _dadoAlunosREC, DW.TipoEnsino.Recorrente, LevelEnum.GetLevelByOrderRecorrente(_dadoAlunosREC.FK_Nivel).ID, LevelEnum.GetLevelByOrderRecorrente(_dadoAlunosREC.FK_Nivel).ID, LoaderMapper.GetSituacaoMatricula(_dadoAlunosREC.PK_SituacaoMatricula), d, _mapper)
			novoWH.AddStudent(NewStudent)
		Next
		_phaseTimings("AssemblyLoopREC") = _sw.ElapsedMilliseconds
		_sw.Restart()
		' Class lists are read only after all students are built, and each read is timed as its
		' own phase.
		Dim turmasProfissional = DaDisciplinasTurmasProfissional()
		_phaseTimings("DaDisciplinasTurmasProfissional") = _sw.ElapsedMilliseconds
		_sw.Restart()
		Dim turmasEFA = DaTurmasEFA()
		_phaseTimings("DaTurmasEFA") = _sw.ElapsedMilliseconds
		_sw.Restart()
		Dim tutmasREC = DaDisciplinasTurmasRec()
		_phaseTimings("DaDisciplinasTurmasRec") = _sw.ElapsedMilliseconds
		_sw.Restart()
		Dim turmasRegular = DaDisciplinasTurmas()
		_phaseTimings("DaDisciplinasTurmas") = _sw.ElapsedMilliseconds
		' Union joins the four class lists in this order and drops elements that compare equal
		' under the element type's default equality.
		novoWH.Turmas = turmasRegular.Union(turmasProfissional).Union(turmasEFA).Union(tutmasREC).ToList()
		' Planned and given lesson counts are computed only when calculaPDAs is set. Regular
		' counts come from the distinct regular class ids converted by CInteger. Professional
		' counts come from DadosExtraLoaderProfissional, and only in module mode.
		If calculaPDAs Then
			_sw.Restart()
			Dim ListaTurmasAulasPrevisasDadasRegular = DaNumeroAulasPrevistasDadas2((From x In turmasRegular Select TalroZo.EnsinoBasico.UtilService.CInteger(x.ID)).Distinct.ToList)
			_phaseTimings("DaNumeroAulasPrevistasDadas2") = _sw.ElapsedMilliseconds
			novoWH.ListaAulasPrevistasDadas.AddRange(ListaTurmasAulasPrevisasDadasRegular)
			If notasProfissionalModulos Then
				novoWH.ListaAulasPrevistasDadasProfissional = DadosExtraLoaderProfissional.GetAulasPrevistasDadas(turmasProfissional)
			End If
		End If

		' WH is assigned only after every step above has completed. Until then, readers of WH keep
		' the previous warehouse, and an exception anywhere above leaves it untouched.
		' DataRecalculo is stamped on the new warehouse after the swap.
		novoWH.Year = GetAcademicYear()
		novoWH.NifAgrupamento = NIFEscola
		WH = novoWH
		WH.DataRecalculo = Now.To_ddmmyyyyhhmmss()
	End Sub


End Class
End Namespace
