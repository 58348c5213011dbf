' Loads one school year's students, enrolments, grades, behaviour records and absences into a new
' warehouse object, and publishes it through WH only after everything has been added.
' InitializeWareHouse first fills in missing MISI discipline equivalences for the year's classes.
' It then reads regular, professional, EFA and Recorrente students and merges the regular and
' professional rows under each student id. Next it bulk-loads lookup dictionaries (encarregados,
' freguesias, concelhos, professions, postal codes, nationalities) from ids collected across those
' rows, so the per-student code only does dictionary lookups with fallback defaults. Students are
' built in three passes (regular and professional per class, EFA per row, Recorrente once per
' student) before class lists and optional lesson counts are attached.
Imports ICSharpCode.SharpZipLib.Zip
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Utils
Imports TalroZo.DataWareHouseV2
Imports InovarDal
Imports InovarDal.DataStructRegular
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoBasico.MovimentosService
Imports TalroZo.EnsinoRegular
Imports TalroZo.GLOBAL_
Imports MilaLia.Reporting
Imports SisoDb
Imports SubSonic.Query
Imports System.Linq.Expressions

Partial Public Class DataWareHouseLoader

    ''' <summary>
    ''' Rebuilds everything from scratch on each call. The class members it reads (Year,
    ''' PK_MatriculasProfissional, carregaFaltas, carregaComportamentos, notasProfissionalModulos,
    ''' escolaUsaSemestres, calculaPDAs, NIFEscola) must already hold the values for the year being
    ''' loaded.
    ''' </summary>
    Private Sub InitializeWareHouse()

        ' The mapper and the two DadosExtraTurmasLoader instances, one for AppItem.Basico and one
        ' for AppItem.Profissional, are stored in fields and replaced on every call, so none of
        ' them carries state from a previous load.
        _mapper = New LoaderMapper
        _dadosExtraLoader = New DadosExtraTurmasLoader(AppItem.Basico)
        _dadosExtraLoaderPro = New DadosExtraTurmasLoader(AppItem.Profissional)

        Dim DaCorrespondenciasDisciNot = New ConfigTurmaEstatistica
        ' The warehouse is filled in this local variable and only assigned to WH at the end, so
        ' while the load runs, or if it throws, WH keeps whatever it held before.
        Dim WareHouse = New DW.WareHouse()

        ' The left join keeps only classes of the year with no D_DisciplinaTurmaMISI row at all
        ' (Fk_Turma is null). Distinct makes the loop below handle each such class once, and that
        ' loop runs before any student or grade data is read.
        Dim disciplinasWithoutDataMisi = SQL.Q(BdItem.Default, "select Pk_Turma from M_Turma left join D_DisciplinaTurmaMISI on Pk_Turma = Fk_Turma where Fk_Turma is null and AnoLectivo = @Year",
                                                   SQL.Parameter("Year", Year)).Distinct()
        Dim misi As New MISIService
        For Each turma In disciplinasWithoutDataMisi
            misi.DaTabelaEquivalenciaDisciplinasMISI(turma, "DataWareHouseLoader - InitializeWareHouse")
        Next
        Dim AlunosRegular = DaAlunos()
        Dim alunosprofissional = DaAlunosProfissional()
        ' The professional calculator is created once, before the loops, and receives every
        ' professional discipline through SetDados inside the class loop. The same instance later
        ' produces the professional lesson counts, so it must outlive the student loops.
        Dim calculo = New DataWareHouseLoaderProfissional(Year, PK_MatriculasProfissional, carregaFaltas, carregaComportamentos, notasProfissionalModulos, LoaderHelpers.BuildTipoFalta())
        Dim AlunosEfa = DaAlunosEFA()
        Dim alunosRecorrente = DaAlunosREC()
        ' Professional rows are merged into the regular dictionary by student id. A student found
        ' in both gets the professional rows appended to the existing list, which changes the list
        ' returned by DaAlunos in place; otherwise the professional list is stored under the new
        ' key. After this loop AlunosRegular holds every regular and professional row.
        For Each profAluno In alunosprofissional
            If AlunosRegular.ContainsKey(profAluno.Key) Then
                AlunosRegular(profAluno.Key).AddRange(profAluno.Value)
            Else
                AlunosRegular(profAluno.Key) = profAluno.Value
            End If
        Next

        Dim NotasRegular = DaNotasBasico()
        Dim NotasSecundario = DaNotasSecundario()
        ' Basic and secondary grades are concatenated into one dictionary under the same integer
        ' key. When both sources have the key, the lists are combined rather than one replacing
        ' the other. The class loop looks this dictionary up with a matrícula id.
        Dim NotasTodasAlunos = New Dictionary(Of Integer, List(Of LoaderHelperDataStructs.Notas))
        For Each notaAluno In NotasRegular.Concat(NotasSecundario)
            If Not NotasTodasAlunos.ContainsKey(notaAluno.Key) Then
                NotasTodasAlunos(notaAluno.Key) = New List(Of LoaderHelperDataStructs.Notas)()
            End If
            NotasTodasAlunos(notaAluno.Key).AddRange(notaAluno.Value)
        Next
        Dim NotasProfissional = New Dictionary(Of Integer, List(Of LoaderHelperDataStructs.Notas))
        Dim notasProfissionalMod = New Dictionary(Of Integer, List(Of LoaderHelperDataStructs.NotaDW))
        ' Exactly one of the two professional grade dictionaries is filled, depending on
        ' notasProfissionalModulos; the other stays as the empty dictionary created just above.
        If notasProfissionalModulos Then
            notasProfissionalMod = DataWareHouseLoaderNotas.DaNotasProfissional_Modulos(PK_MatriculasProfissional, Year)
        Else
            NotasProfissional = DaNotasProfissional()
        End If
        ' Absences are read only when notasProfissionalModulos is False. Otherwise faltas stays
        ' empty, the Try lookup in the class loop returns the empty default for every key, and no
        ' absences are added.
        Dim faltas = New Dictionary(Of String, List(Of LoaderHelperDataStructs.Faltas))
        If Not notasProfissionalModulos Then
            faltas = DaFaltas()
        End If

        Dim comportamentosQuery = DaComportamentos() 'comportamentos normais das disciplinas
        ' The lookup key joins matrícula and discipline with "#": matrícula 120 and discipline 45
        ' give "120#45". The class loop builds the same string to fetch a discipline's records, so
        ' both places must keep the same format.
        Dim comportamentos As ILookup(Of String, DTOFinalPeriodoComportamentoDWH) = comportamentosQuery.ToLookup(Function(x) x.PK_Matricula & "#" & x.PK_Disciplina)

        ' GrausPositivos maps a class id to a list of behaviour grades treated as positive for
        ' that class, and is derived from the same query results as the lookup above.
        Dim GrausPositivos = GetGrausComportamentoPositivosRegular(comportamentosQuery)

        ' Both queries run over AlunosRegular after the professional merge, so they include
        ' professional students. PKAlunosBasico is evaluated lazily when the main loop starts,
        ' which works because the dictionary is not changed after the merge.
        Dim PKAlunosBasico = (From x In AlunosRegular
                              Select x.Key)
        Dim DadosAlunoBasico = (From x In AlunosRegular
                               From y In x.Value
                               Select y
                               ).ToList()

        Dim DicTiposEncarregados = New TalroZo.GLOBAL_.UtilService().GetParentescosAsDictionary()

        Dim PkTurmasBasico = (From x In DadosAlunoBasico
                              Where x.TipoEnsino = DW.TipoEnsino.Basico
                              Select x.PK_Turma).ToList()

        Dim PkTurmasProfissional = (From x In DadosAlunoBasico
                                    Where x.TipoEnsino = DW.TipoEnsino.Profissional
                                    Select x.PK_Turma).ToList()

        Dim DicNacionalidades = LoaderHelpers.GetNacionalidades()

        ' Encarregado ids are split by teaching type because the two groups are resolved by
        ' different helpers below. Every non-professional row falls in the first group.
        Dim PkEEdeBasico = (From x In DadosAlunoBasico
                            Where x.TipoEnsino <> DW.TipoEnsino.Profissional
                            Select e = x.IDEncarregadoEducacao).Distinct

        Dim PkEEdeProfissional = (From x In DadosAlunoBasico
                                  Where x.TipoEnsino = DW.TipoEnsino.Profissional
                                  Select e = x.IDEncarregadoEducacao).Distinct

        ' Both dictionaries are keyed by encarregado id and are read only through Dictionaries.Try
        ' with a default object, so an id missing from either never stops the loops.
        Dim DicEncarregadosProfissional = LoaderHelpers.GetDicEncarregadosDeEducacaoProfissioanl(PkEEdeProfissional)
        Dim DicEncarregadosBasico = LoaderHelpers.GetDicEncarregadosDeEducacao(PkEEdeBasico)

        ' Parish ids come from the students' naturalidade and residence and from both groups of
        ' encarregados, so one GetFregesiasMisi call covers every parish the loops look up. Union
        ' already drops repeated ids.
        Dim PKFregesias = (From x In DadosAlunoBasico
                           From t In {x.IDFregesiaNaturalidade, x.IDFregesiaResidencia}
                           Select t).Union(DicEncarregadosBasico.Values.Select(Function(x) x.Fk_Freguesia)).Union(DicEncarregadosProfissional.Values.Select(Function(x) x.Fk_Freguesia)).Distinct

        Dim DicFregesias = LoaderHelpers.GetFregesiasMisi(PKFregesias)
        ' Concelhos are derived from the parish dictionary and are looked up later by a parish's
        ' CodFreg, not by the parish id.
        Dim DicConcelhos = LoaderHelpers.Get_ConcelhosPorFregesia(DicFregesias)

        ' Profession ids of fathers, mothers and both groups of encarregados are gathered into one
        ' set, so a single GetProfissao call serves every profession lookup that follows.
        Dim PKProfissoes = (From x In DadosAlunoBasico
                            From t In {x.ProfissaoPai, x.ProfissaoMae}
                            Select t).Union((From x In DicEncarregadosBasico.Values
                                             Select x.Fk_Profissao).Union(From x In DicEncarregadosProfissional.Values
                                                          Select x.Fk_Profissao)).Distinct

        Dim DicProfissoes = LoaderHelpers.GetProfissao(PKProfissoes)
        ' Postal code ids are gathered from students and encarregados alike for a single
        ' HashCodigoPostal call.
        Dim PKCodigosPostais = (From x In DadosAlunoBasico
                             Select y = x.IDCodigoPostal).Union((From x In DicEncarregadosBasico.Values
                                                                 Select x.Fk_CodigoPostal).Union(From x In DicEncarregadosProfissional.Values
                                                                      Select x.Fk_CodigoPostal)).Distinct

        Dim DicCodigosPostais = TalroZo.EnsinoBasico.UtilService.HashCodigoPostal(PKCodigosPostais)

        ' EquivalenciaPeriods depends on escolaUsaSemestres and maps each organisational period to
        ' the period passed to SetRate. Semester and term grades go through it, while Nota1 to
        ' Nota3 use fixed periods.
        Dim EquivalenciaPeriods = MomentosAvalHelper.GetEquivalencia(Year, escolaUsaSemestres)

        ' One Student object is built and added per pair of student and class, so a student with
        ' rows in two classes ends up as two entries in the warehouse.
        For Each idAluno In PKAlunosBasico

            Dim studentID = idAluno
            Dim DadosDesteAluno = AlunosRegular(studentID)
            Dim transita = (From x In DadosDesteAluno Where x.Transita = True).Any
            ' Distinct visits each class once, even when the student has many discipline rows in
            ' it.
            For Each idTurma In (From x In DadosDesteAluno Select x.PK_Turma).Distinct

                Dim turmaProcessada = idTurma
                Dim gruposDesteAluno As List(Of Integer) = New List(Of Integer)
                If GrausPositivos.ContainsKey(turmaProcessada) Then
                    gruposDesteAluno = GrausPositivos(turmaProcessada)
                End If

                ' Rows are ordered by DataMatricula descending, so FirstOrDefault picks the most
                ' recent enrolment in this class. The list is never empty because idTurma was
                ' taken from these same rows.
                Dim dadosTurma = (From x In DadosDesteAluno
                                  Where x.PK_Turma = turmaProcessada
                                  Order By x.DataMatricula Descending).ToList()
                Dim _EE As LoaderHelperDataStructs.DadosAluno = dadosTurma.FirstOrDefault
                Dim nome As String = ""
                Dim idnac, idNat, iid, ife, ift, iff, idociden, iDprofEE, IdSituacaoEmprego As Integer
                Dim dataN As DateTime
                ' The encarregado source depends on the teaching type of that latest row. When the
                ' id is missing from the dictionary, a default object with an empty name, zero ids
                ' and "0" phone numbers is used, so every field read below has a value.
                If _EE.TipoEnsino = DW.TipoEnsino.Profissional Then
                    Dim ee = (Dictionaries.Try(DicEncarregadosProfissional, _EE.IDEncarregadoEducacao, New BriteRix.DAL.EncarregadoEducacao With {.Nome = "", .Nif = 0, .Residencia = "", .Fk_Profissao = 0, .Telefone = "0", .Fk_Naturalidade = 0, .Telemovel = "0", .Tipo = 0, .Email = "", .Fk_Nacionalidade = 0, .Fax = "0", .Fk_Concelho = 0, .Fk_CodigoPostal = 0}))

                    nome = ee.Nome
                    idnac = ee.Fk_Nacionalidade
                    idNat = ee.Fk_Naturalidade
                    iid = ee.Fk_FormacaoProfissional
                    iDprofEE = ee.Fk_Profissao
                    iff = ee.Fk_Freguesia
                    ift = ee.Fk_CodigoPostal
                    ife = ee.Tipo 'O tipo deste encarregado
                    idociden = ee.Nif
                    IdSituacaoEmprego = ee.Fk_SituacaoEmprego
                    dataN = ee.DataNascimento
                Else

                    Dim eeRegular = (Dictionaries.Try(DicEncarregadosBasico, _EE.IDEncarregadoEducacao, New DALIDENT.EncarregadoEducacao With {.Nome = "", .Nif = 0, .Residencia = "", .Fk_Profissao = 0, .Telefone = "0", .Fk_Naturalidade = 0, .Telemovel = "0", .Tipo = 0, .Email = "", .Fk_Nacionalidade = 0, .Fax = "0", .Fk_Concelho = 0, .Fk_CodigoPostal = 0}))

                    nome = eeRegular.Nome
                    idnac = eeRegular.Fk_Nacionalidade
                    idNat = eeRegular.Fk_Naturalidade
                    iid = eeRegular.Fk_FormacaoProfissional
                    iDprofEE = eeRegular.Fk_Profissao
                    iff = eeRegular.Fk_Freguesia
                    ift = eeRegular.Fk_CodigoPostal
                    ife = eeRegular.Tipo 'O tipo deste encarregado
                    idociden = eeRegular.Nif
                    IdSituacaoEmprego = eeRegular.Fk_SituacaoEmprego
                    dataN = eeRegular.DataNascimento
                End If

                ' Nationality and naturalidade of the student, parents and encarregado all resolve
                ' through DicNacionalidades, and each falls back to an empty string for an unknown
                ' id.
                Dim nacionalidadePai = Dictionaries.Try(DicNacionalidades, _EE.IDNacionalidadePai, "")
                Dim NacEE = Dictionaries.Try(DicNacionalidades, idnac, "")
                Dim nacionalidadeMae = Dictionaries.Try(DicNacionalidades, _EE.IDNacionalidadeMae, "")
                Dim NacAluno = Dictionaries.Try(DicNacionalidades, _EE.IDNacionalidade, "")

                Dim natPai = Dictionaries.Try(DicNacionalidades, _EE.IDNaturalidadePai, "")
                Dim nateEE = Dictionaries.Try(DicNacionalidades, idNat, "")
                Dim natMae = Dictionaries.Try(DicNacionalidades, _EE.IDNaturalidadeMae, "")
                Dim natAluno = Dictionaries.Try(DicNacionalidades, _EE.IDNaturalidade, "")

                ' This default parish with CodFreg 0 is the fallback for the residence,
                ' naturalidade and encarregado parish lookups. An unknown parish id therefore
                ' yields code 0, and the concelho lookups below then use code 0.
                Dim alunoFreg = New DALMISI.Freguesias_Misi With {.CodFreg = 0}
                Dim FregAluno = Dictionaries.Try(DicFregesias, _EE.IDFregesiaResidencia, alunoFreg)


                Dim CodigosAluno = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(FregAluno.CodFreg)
                Dim ConcelhoAluno = CodigosAluno.Item2
                Dim DistritoAluno = CodigosAluno.Item1

                ' The concelho name is looked up by the parish's CodFreg, not by the parish id
                ' used for FregAluno.
                Dim concelhoAlunoXX = Dictionaries.Try(DicConcelhos, FregAluno.CodFreg, "")


                Dim fregNat = Dictionaries.Try(DicFregesias, _EE.IDFregesiaNaturalidade, alunoFreg)

                Dim CodigosAlunoNat = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(fregNat.CodFreg)
                Dim ConcelhoAlunoNat = CodigosAlunoNat.Item2
                Dim DistritoAlunoNat = CodigosAlunoNat.Item1

                Dim concelhoNatXX = Dictionaries.Try(DicConcelhos, fregNat.CodFreg, "")

                Dim fregEE = Dictionaries.Try(DicFregesias, iff, alunoFreg)


                ' A missing postal code falls back to "0" for both parts, which the Student
                ' constructor turns into 0.
                Dim codigoPostalAluno = Dictionaries.Try(DicCodigosPostais, _EE.IDCodigoPostal, New DALMISI.T_Codigos_Postai With {.CP3 = "0", .Codigo = "0"})
                Dim codigoPostaEE = Dictionaries.Try(DicCodigosPostais, ift, New DALMISI.T_Codigos_Postai With {.CP3 = "0", .Codigo = "0"})

                ' Student postal code parts are guarded with IsNumeric. A Codigo of "4700" passes
                ' through StringToIntSafe, while a non-numeric value such as "ABC" is replaced by
                ' 0 before any conversion.
                Dim student = New DW.Entities.Student(_EE.PK_Aluno, _EE.Processo, _EE.Aluno, LoaderMapper.GetGenero(_EE.Genero), NacAluno,
                                                      fregNat.Freguesia, concelhoNatXX, FregAluno.Freguesia, concelhoAlunoXX,
                                                      _EE.Residencia, If(Not IsNumeric(codigoPostalAluno.Codigo), 0, StringToIntSafe(codigoPostalAluno.Codigo)), If(Not IsNumeric(codigoPostalAluno.CP3), 0, StringToIntSafe(codigoPostalAluno.CP3)), _EE.NIF, _EE.Processo.ToString(), _EE.DataNascimento, natAluno, codigoPostalAluno.Localidade, _EE.NElementosAgregado, _EE.OutroDocIdent, _EE.Id_TipoDocIdent, FregAluno.CodFreg)

                'REMOVE VALORES NEGATIVOS
                If _EE.FormacaoAcademicaPai < 0 Then _EE.FormacaoAcademicaPai = 0
                ' Both clamps write into the row object itself, so a value of -1 becomes 0 before
                ' GetFormacaoAcademica maps it. Any later reader of the same row also sees 0.
                If _EE.FormacaoAcademicaMae < 0 Then _EE.FormacaoAcademicaMae = 0

                ' A profession id missing from DicProfissoes falls back to 9998, and CStr turns
                ' the result into text. The empty strings fill positional arguments this loader
                ' does not supply.
                student.AddFather(_EE.Pai, DW.GenderEnum.Male, LoaderMapper.GetFormacaoAcademica(_EE.FormacaoAcademicaPai), nacionalidadePai,
                                  CStr(Dictionaries.Try(DicProfissoes, _EE.ProfissaoPai, 9998)),
                                  "", "", "", "", "", StringToIntSafe(_EE.CP4Pai), StringToIntSafe(_EE.CP3Pai), 0, _EE.Id_SituacaoEmp_Pai, natPai, _EE.CPLocalidadePai, _EE.DataNascimento_Pai, "")

                student.AddMother(_EE.Mae, DW.GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(_EE.FormacaoAcademicaMae), nacionalidadeMae,
                                  CStr(Dictionaries.Try(DicProfissoes, _EE.ProfissaoMae, 9998)),
                                  "", "", "", "", "", StringToIntSafe(_EE.CP4Mae), StringToIntSafe(_EE.CP3Mae), 0, _EE.Id_SituacaoEmp_Mae, natMae, _EE.CPLocalidadeMae, _EE.DataNascimento_Mae, "")


                ' The encarregado's type is resolved through DicTiposEncarregados and becomes
                ' Nothing when Tipo is unknown. The encarregado's postal code parts are converted
                ' by StringToIntSafe without the IsNumeric guard used for the student.
                student.AddEncarregadoDeEducacao(nome, DW.GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(iid), NacEE, Dictionaries.Try(DicProfissoes, iDprofEE, 9998), "", "", fregEE.Freguesia, "",
                                                 "", StringToIntSafe(codigoPostaEE.Codigo), StringToIntSafe(codigoPostaEE.CP3), idociden, IdSituacaoEmprego, nateEE, codigoPostaEE.Localidade, Dictionaries.Try(DicTiposEncarregados, ife, Nothing), dataN, fregEE.CodFreg)

                ' Registration details branch on the latest row's teaching type. A row of any
                ' other type reaching this loop gets no registration but still goes on to the
                ' discipline loop.
                If (_EE.TipoEnsino = DW.TipoEnsino.Profissional) Then

                    ' For professional students the registration situation is derived from the
                    ' discipline rows of this class. Rows are grouped by discipline situation,
                    ' each group keeps its latest date and its row count, and the groups are
                    ' sorted newest first.
                    Dim ultimaMatricula = dadosTurma.GroupBy(Function(x) x.Fk_SituacaoMatriculaDisciplina).Select(Function(g) New With {.idSituacao = g.Key, .dataSituacao = g.Max(Function(x) x.DataStituacaoDisciplina), .numeroDisciplinas = g.Count}).OrderByDescending(Function(x) x.dataSituacao).ToList()
                    Dim idSituacao As Integer
                    Dim dataSituacao As DateTime
                    ' With a single group, its situation and date are used directly. With several
                    ' groups, the newest one whose situation is 7, 2, 3 or 6 and whose date has
                    ' already passed wins. For example, groups 1 (newest) and 3 (older, past date)
                    ' give 3 with that group's date. If no group qualifies, the situation stays 1
                    ' and the date stays unset until the Select below.
                    If ultimaMatricula.Count = 1 Then
                        idSituacao = ultimaMatricula.First.idSituacao
                        dataSituacao = ultimaMatricula.First.dataSituacao
                    Else
                        idSituacao = 1
                        For Each item In ultimaMatricula
                            If {7, 2, 3, 6}.Contains(item.idSituacao) AndAlso Now > item.dataSituacao Then
                                idSituacao = item.idSituacao
                                dataSituacao = item.dataSituacao
                                Exit For
                            End If
                        Next
                    End If
                    ' Select Case runs once, so no value is remapped twice: 6 becomes 7 and 7
                    ' becomes 11. Situation 1 takes the enrolment date, which also fills the unset
                    ' date left by the loop above.
                    Select Case idSituacao
                        Case 6
                            idSituacao = 7
                        Case 7
                            idSituacao = 11
                        Case 1
                            dataSituacao = _EE.DataMatricula
                    End Select

                    ' The professional year and level are both resolved from their order values
                    ' through GetLevelByOrderProfissional.
                    DataWareHouseLoaderCommon.AddRegistration(student, _EE, DW.TipoEnsino.Profissional, DW.LevelEnum.GetLevelByOrderProfissional(_EE.FK_AnoTurma).ID, DW.LevelEnum.GetLevelByOrderProfissional(_EE.FK_Nivel).ID, LoaderMapper.GetSituacaoMatricula(idSituacao), dataSituacao, _mapper)
                ElseIf (_EE.TipoEnsino = DW.TipoEnsino.Basico) Then

                    ' A registration mapped to Late uses its enrolment date as the situation date;
                    ' every other situation keeps DataSituacao.
                    Dim dataSituacao = If(LoaderMapper.GetSituacaoMatricula(_EE.PK_SituacaoMatricula) = DW.RegistrationSituationEnum.Late, _EE.DataMatricula, _EE.DataSituacao)
                    Dim nivel As Nullable(Of DW.LevelEnum) = DW.LevelEnum.TryGetLevelByID(_EE.FK_Nivel)
                    Dim ano As Nullable(Of DW.LevelEnum) = DW.LevelEnum.TryGetLevelByID(_EE.FK_AnoTurma)
                    ' When either level id is unknown, Continue For moves on to the next class of
                    ' the same student. This skips the disciplines and the AddStudent call, so
                    ' that class is left out of the warehouse entirely.
                    If Not nivel.HasValue OrElse Not ano.HasValue Then Continue For
                    DataWareHouseLoaderCommon.AddRegistration(student, _EE, DW.TipoEnsino.Basico, ano.Value.ID, nivel.Value.ID, LoaderMapper.GetSituacaoMatricula(_EE.PK_SituacaoMatricula), dataSituacao, _mapper)
                ElseIf _EE.TipoEnsino = DW.TipoEnsino.EFA Then

                End If
                Dim idmatricula As Integer = _EE.PK_Matricula
                Dim pkAluno As Integer = _EE.PK_Aluno


                ' Grades are looked up by matrícula. When there are none, an empty list lets the
                ' discipline loop below run without grades.
                Dim notas = If(NotasTodasAlunos.ContainsKey(idmatricula), NotasTodasAlunos(idmatricula), New List(Of LoaderHelperDataStructs.Notas))

                'Vai por cada UC/disciplina em que a turma se encontra
                For Each disciplina In dadosTurma

                    Dim IDDisciplina = disciplina.PK_Disciplina

                    ' A discipline is skipped when the student already holds one whose Code equals
                    ' this PK_Disciplina. When a class has several rows for one discipline, only
                    ' the first in DataMatricula-descending order is kept.
                    If student.Disciplinas.Any(Function(x) x.Code = IDDisciplina) Then Continue For

                    'adiciona UCs a matricula
                    Dim dadosQuant = disciplina

                    'Carrega apenas as disciplinas que o aluno tem ou  NAO tem anulacao
                    If (disciplina.Fk_SituacaoMatriculaDisciplina < 1 OrElse disciplina.Fk_SituacaoMatriculaDisciplina > 11) Then Continue For
                    ' Only rows whose discipline situation lies between 1 and 11 inclusive reach
                    ' this point; a row with 0 or 12 was skipped by the check above.
                    Dim disc As New DW.Entities.MatriculaDisciplina(dadosQuant.Disciplina, dadosQuant.SiglaDisciplina, LoaderMapper.GetSituacaoMatricula(disciplina.Fk_SituacaoMatriculaDisciplina), _mapper.GetGrupoDescricao(disciplina.PK_GrupoOpcaoDisciplinar),
                                                                              disciplina.DataStituacaoDisciplina, disciplina.PK_Turma, disciplina.ComplementoCurricular, dadosQuant.OrdemDisciplina)


                    ' The branch follows the discipline row's own teaching type. Professional
                    ' disciplines are handed to the shared calculator together with the student
                    ' and the new discipline. Basic ones get grades, behaviour and absences here,
                    ' and any other type is added with none of these.
                    If (disciplina.TipoEnsino = DW.TipoEnsino.Profissional) Then
                        calculo.SetDados(idmatricula, IDDisciplina, dadosQuant.PK_Turma, student, disc)
                    ElseIf (disciplina.TipoEnsino = DW.TipoEnsino.Basico) Then
                        'Vai por cada nota desta disciplina
                        For Each nota In notas.Where(Function(x) x.Turma = turmaProcessada AndAlso x.PK_Disciplina = IDDisciplina)

                            ' A grade counts as positive only when it is numeric and strictly
                            ' greater than the threshold for its level. With a threshold of 9.5, a
                            ' CIF of "14" gives True, while a value equal to the threshold, or a
                            ' non-numeric value replaced by "empty", gives False.
                            Dim passagem = LoaderHelpers.GetNotaParaCompararPositiva(nota.IDNivelEnsino)
                            nota.Cif = If(IsNumeric(nota.Cif), nota.Cif, "empty")
                            nota.NotaExame = If(IsNumeric(nota.NotaExame), nota.NotaExame, "empty")
                            'Se o cif e a nota do exame são positivos
                            Dim CifBoolean = If(IsNumeric(nota.Cif), CDbl(nota.Cif) > passagem, False)
                            Dim NotaExameBoolean = If(IsNumeric(nota.NotaExame), CDbl(nota.NotaExame) > passagem, False)

                            ' Each period is set when either the grade or its alínea is present,
                            ' so an alínea alone still creates the rate. Semester and term periods
                            ' are translated through EquivalenciaPeriods before being passed on.
                            If (Not DW.Utils.ISEmptyRate(nota.NotaS1) OrElse Not DW.Utils.ISEmptyRate(nota.NotaS1Alinea)) Then disc.SetRate(EquivalenciaPeriods(DW.PeriodsOrgEnum.Semester1), DW.PeriodsOrgEnum.Semester1, nota.NotaS1, nota.NotaS1Positiva, nota.NotaS1Alinea)
                            If (Not DW.Utils.ISEmptyRate(nota.NotaS2) OrElse Not DW.Utils.ISEmptyRate(nota.NotaS2Alinea)) Then disc.SetRate(EquivalenciaPeriods(DW.PeriodsOrgEnum.Semester2), DW.PeriodsOrgEnum.Semester2, nota.NotaS2, nota.NotaS2Positiva, nota.NotaS2Alinea)
                            If (Not DW.Utils.ISEmptyRate(nota.NotaT1) OrElse Not DW.Utils.ISEmptyRate(nota.NotaT1Alinea)) Then disc.SetRate(EquivalenciaPeriods(DW.PeriodsOrgEnum.Term1), DW.PeriodsOrgEnum.Term1, nota.NotaT1, nota.NotaT1Positiva, nota.NotaT1Alinea)
                            If (Not DW.Utils.ISEmptyRate(nota.NotaT2) OrElse Not DW.Utils.ISEmptyRate(nota.NotaT2Alinea)) Then disc.SetRate(EquivalenciaPeriods(DW.PeriodsOrgEnum.Term2), DW.PeriodsOrgEnum.Term2, nota.NotaT2, nota.NotaT2Positiva, nota.NotaT2Alinea)
                            If (Not DW.Utils.ISEmptyRate(nota.NotaT3) OrElse Not DW.Utils.ISEmptyRate(nota.NotaT3Alinea)) Then disc.SetRate(EquivalenciaPeriods(DW.PeriodsOrgEnum.Term3), DW.PeriodsOrgEnum.Term3, nota.NotaT3, nota.NotaT3Positiva, nota.NotaT3Alinea)
                            If (Not DW.Utils.ISEmptyRate(nota.NotaT4) OrElse Not DW.Utils.ISEmptyRate(nota.NotaT4Alinea)) Then disc.SetRate(EquivalenciaPeriods(DW.PeriodsOrgEnum.Term4), DW.PeriodsOrgEnum.Term4, nota.NotaT4, nota.NotaT4Positiva, nota.NotaT4Alinea)
                            ' Nota1 to Nota3 map directly to fixed semester periods instead of
                            ' going through EquivalenciaPeriods.
                            If (Not DW.Utils.ISEmptyRate(nota.Nota1) OrElse Not DW.Utils.ISEmptyRate(nota.Alinea1)) Then disc.SetRate(DW.PeriodsEnum.Semester1, DW.PeriodsOrgEnum.Period1, nota.Nota1, nota.Nota1Positiva, nota.Alinea1)
                            If (Not DW.Utils.ISEmptyRate(nota.Nota2) OrElse Not DW.Utils.ISEmptyRate(nota.Alinea2)) Then disc.SetRate(DW.PeriodsEnum.Semester2, DW.PeriodsOrgEnum.Period2, nota.Nota2, nota.Nota2Positiva, nota.Alinea2)
                            If (Not DW.Utils.ISEmptyRate(nota.Nota3) OrElse Not DW.Utils.ISEmptyRate(nota.Alinea3)) Then disc.SetRate(DW.PeriodsEnum.Semester3, DW.PeriodsOrgEnum.Period3, nota.Nota3, nota.Nota3Positiva, nota.Alinea3)

                            ' Exam, CIF and CFD rates are set only when non-empty. Exam and CIF
                            ' pass the flags computed above, while CFD is always passed as
                            ' positive.
                            If (Not DW.Utils.ISEmptyRate(nota.NotaExame)) Then disc.SetRate(DW.PeriodsEnum.FinalYear, DW.PeriodsOrgEnum.FinalYear, nota.NotaExame, NotaExameBoolean, "")
                            If (Not DW.Utils.ISEmptyRate(nota.Cif)) Then disc.SetRate(DW.PeriodsEnum.Recurso2, DW.PeriodsOrgEnum.Recurso2, nota.Cif, CifBoolean, "")
                            If (Not DW.Utils.ISEmptyRate(nota.CFD)) Then disc.SetRate(DW.PeriodsEnum.Classificacao, DW.PeriodsOrgEnum.Classificacao, nota.CFD, True, "")
                            ' Organizacao is overwritten by every grade processed, so the student
                            ' keeps the value from the last grade of the last basic discipline.
                            student.Organizacao = nota.Org 'Controversy garantir que é garantida a consistencia do agrupamento
                        Next

                        Dim lookupKey As String = idmatricula & "#" & IDDisciplina
                        ' An ILookup returns an empty sequence for a missing key, so disciplines
                        ' without behaviour records need no existence check.
                        Dim _comportamentos = comportamentos.Item(lookupKey)
                        For Each comportamento In (From x In _comportamentos Where x.PK_Disciplina = IDDisciplina)
                            ' A record counts as positive when its grade is in this class's
                            ' positive list. Classes absent from GrausPositivos use the empty list
                            ' created earlier, so all their records count as not positive.
                            Dim grauDisp = gruposDesteAluno.Contains(comportamento.Grau)
                            disc.AddComportamento(comportamento.Data, grauDisp)
                        Next

                        ' Absence lists are keyed by matrícula, discipline and class, for example
                        ' "120#45#30". Only absence types 1 to 5 are passed on, each mapped
                        ' through GetTipoFalta.
                        For Each falta In Dictionaries.Try(faltas, idmatricula & "#" & IDDisciplina & "#" & disciplina.PK_Turma, New List(Of LoaderHelperDataStructs.Faltas))
                            If (falta.PK_TipoFalta < 1 OrElse falta.PK_TipoFalta > 5) Then Continue For
                            disc.AddAbsence(falta.DataFalta, falta.HoraInicio, falta.HoraTermo, LoaderMapper.GetTipoFalta(falta.PK_TipoFalta))
                        Next
                    End If

                    ' Every discipline that passes the situation filter is added, including
                    ' professional ones whose data was set through the calculator.
                    student.AddDiscipline(disc)

                Next

                WareHouse.AddStudent(student)
            Next

        Next

        ' EFA rows become students one per row, with no grouping by class and no disciplines. The
        ' encarregado is always read from DicEncarregadosBasico, and the registration is added
        ' directly with the EFA level as both year and level.
        For Each _EE In AlunosEfa

            Dim DadosEE = Dictionaries.Try(DicEncarregadosBasico, _EE.IDEncarregadoEducacao, New DALIDENT.EncarregadoEducacao With {.Nome = "", .Nif = 0, .Residencia = "", .Fk_Profissao = 0, .Telefone = "0", .Fk_Naturalidade = 0, .Telemovel = "0", .Tipo = 0, .Email = "", .Fk_Nacionalidade = 0, .Fax = "0", .Fk_Concelho = 0, .Fk_CodigoPostal = 0})

            Dim nacionalidadePai = Dictionaries.Try(DicNacionalidades, _EE.IDNacionalidadePai, "")
            Dim NacEE = Dictionaries.Try(DicNacionalidades, DadosEE.Fk_Nacionalidade, "")
            Dim nacionalidadeMae = Dictionaries.Try(DicNacionalidades, _EE.IDNacionalidadeMae, "")
            Dim NacAluno = Dictionaries.Try(DicNacionalidades, _EE.IDNacionalidade, "")

            ' These lookups use Dictionaries.Try, so a naturalidade id missing from
            ' DicNacionalidades gives an empty string.
            Dim natPai = Dictionaries.Try(DicNacionalidades, _EE.IDNaturalidadePai, "")
            Dim nateEE = Dictionaries.Try(DicNacionalidades, DadosEE.Fk_Naturalidade, "")
            Dim natMae = Dictionaries.Try(DicNacionalidades, _EE.IDNaturalidadeMae, "")
            Dim natAluno = Dictionaries.Try(DicNacionalidades, _EE.IDNaturalidade, "")

            Dim alunoFreg = New DALMISI.Freguesias_Misi With {.CodFreg = 0}
            Dim FregAluno = Dictionaries.Try(DicFregesias, _EE.IDFregesiaResidencia, alunoFreg)

            Dim CodigosAluno = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(FregAluno.CodFreg)
            Dim ConcelhoAluno = CodigosAluno.Item2
            Dim DistritoAluno = CodigosAluno.Item1

            Dim concelhoAlunoXX = Dictionaries.Try(DicConcelhos, FregAluno.CodFreg, "")

            Dim fregNat = Dictionaries.Try(DicFregesias, _EE.IDFregesiaNaturalidade, alunoFreg)

            Dim CodigosAlunoNat = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(fregNat.CodFreg)
            Dim ConcelhoAlunoNat = CodigosAlunoNat.Item2
            Dim DistritoAlunoNat = CodigosAlunoNat.Item1
            Dim concelhoNatXX = Dictionaries.Try(DicConcelhos, fregNat.CodFreg, "")

            Dim fregEE = Dictionaries.Try(DicFregesias, DadosEE.Fk_Freguesia, alunoFreg)

            Dim codigoPostalAluno = Dictionaries.Try(DicCodigosPostais, _EE.IDCodigoPostal, New DALMISI.T_Codigos_Postai With {.CP3 = "0", .Codigo = "0"})
            Dim codigoPostaEE = Dictionaries.Try(DicCodigosPostais, DadosEE.Fk_CodigoPostal, New DALMISI.T_Codigos_Postai With {.CP3 = "0", .Codigo = "0"})

            ' Here the postal code parts go straight to StringToIntSafe, without the IsNumeric
            ' guard of the regular loop.
            Dim student As New DW.Entities.Student(_EE.PK_Aluno, _EE.Processo.ToString(), _EE.Aluno, LoaderMapper.GetGenero(_EE.Genero), NacAluno,
                                                  fregNat.Freguesia, concelhoNatXX, FregAluno.Freguesia, concelhoAlunoXX,
                                                   _EE.Residencia, StringToIntSafe(codigoPostalAluno.Codigo), StringToIntSafe(codigoPostalAluno.CP3), _EE.NIF, _EE.Processo.ToString(),
                                                   _EE.DataNascimento, natAluno, codigoPostalAluno.Localidade, _EE.NElementosAgregado, _EE.OutroDocIdent, _EE.Id_TipoDocIdent, FregAluno.CodFreg)

            'REMOVE VALORES NEGATIVOS
            If _EE.FormacaoAcademicaPai < 0 Then _EE.FormacaoAcademicaPai = 0
            If _EE.FormacaoAcademicaMae < 0 Then _EE.FormacaoAcademicaMae = 0

            student.AddFather(_EE.Pai, DW.GenderEnum.Male, LoaderMapper.GetFormacaoAcademica(_EE.FormacaoAcademicaPai), nacionalidadePai, CStr(Dictionaries.Try(DicProfissoes, _EE.ProfissaoPai, 9998)), "", "", "", "", "", StringToIntSafe(_EE.CP4Pai), StringToIntSafe(_EE.CP3Pai), 0, _EE.Id_SituacaoEmp_Pai, natPai, _EE.CPLocalidadePai, _EE.DataNascimento_Pai, "")

            student.AddMother(_EE.Mae, DW.GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(_EE.FormacaoAcademicaMae), nacionalidadeMae, CStr(Dictionaries.Try(DicProfissoes, _EE.ProfissaoMae, 9998)), "", "", "", "", "", StringToIntSafe(_EE.CP4Mae), StringToIntSafe(_EE.CP3Mae), 0, _EE.Id_SituacaoEmp_Mae, natMae, _EE.CPLocalidadeMae, _EE.DataNascimento_Mae, "")

            student.AddEncarregadoDeEducacao(DadosEE.Nome, DW.GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(DadosEE.Fk_FormacaoProfissional), NacEE, Dictionaries.Try(DicProfissoes, DadosEE.Fk_Profissao, 9998), "", "", fregEE.Freguesia, "",
                                             "", StringToIntSafe(codigoPostaEE.Codigo), StringToIntSafe(codigoPostaEE.CP3), DadosEE.Nif, DadosEE.Fk_SituacaoEmprego, nateEE, codigoPostaEE.Localidade, Dictionaries.Try(DicTiposEncarregados, DadosEE.Tipo, Nothing), DadosEE.DataNascimento, fregEE.CodFreg)

            ' As in the basic branch, a Late registration uses the enrolment date as its situation
            ' date.
            Dim dataSituacao = If(LoaderMapper.GetSituacaoMatricula(_EE.PK_SituacaoMatricula) = DW.RegistrationSituationEnum.Late, _EE.DataMatricula, _EE.DataSituacao)
            student.AddRegistration(LoaderMapper.GetSituacaoMatricula(_EE.PK_SituacaoMatricula), dataSituacao, _EE.DataMatricula, DW.LevelEnum.EFA.ID, _EE.PK_Turma, _EE.Turma, _mapper.GetEscola(_EE.PK_Escola), DW.LevelEnum.EFA.ID, _EE.IDCurriculo, _EE.Curriculo, _EE.Transita, _EE.TemComputador, _EE.TemInternet, _EE.GetEscalaoAse, DW.TipoEnsino.EFA, _EE.NEE, False, _EE.MISI, _EE.PIEF, _EE.PCA, False, _EE.UsaTransporte, _EE.EscalaoAbonoFamilia, _EE.EnsinoArticulado, _EE.AEC, _EE.OrdemNaTurma)

            WareHouse.AddStudent(student)
        Next

        ' Recorrente rows repeat once per discipline. pkAlunosRecorrentes records the students
        ' already built, so each student is created once, from their first row in
        ' alunosRecorrente.
        Dim pkAlunosRecorrentes = New List(Of Integer)
        For Each _EE In alunosRecorrente
            If (pkAlunosRecorrentes.Contains(_EE.PK_Aluno)) Then Continue For
            Dim DisciplinasAluno = alunosRecorrente.FindAll(Function(x) x.PK_Aluno = _EE.PK_Aluno)

            ' The registration situation is overridden only when every row of the student has the
            ' same Removed, Cancelled or Annulled discipline situation. Three rows all Cancelled
            ' give Cancelled, while two Cancelled and one Removed leave PK_SituacaoMatricula
            ' unchanged. The new value is written into the first row itself.
            If (DisciplinasAluno.Where(Function(x) x.Fk_SituacaoMatriculaDisciplina = CInt(DW.RegistrationDisciplineSituationEnum.Removed)).Count = DisciplinasAluno.Count) Then _EE.PK_SituacaoMatricula = CInt(DW.RegistrationSituationEnum.Removed)
            If (DisciplinasAluno.Where(Function(x) x.Fk_SituacaoMatriculaDisciplina = CInt(DW.RegistrationDisciplineSituationEnum.Cancelled)).Count = DisciplinasAluno.Count) Then _EE.PK_SituacaoMatricula = CInt(DW.RegistrationSituationEnum.Cancelled)
            If (DisciplinasAluno.Where(Function(x) x.Fk_SituacaoMatriculaDisciplina = CInt(DW.RegistrationDisciplineSituationEnum.Annulled)).Count = DisciplinasAluno.Count) Then _EE.PK_SituacaoMatricula = CInt(DW.RegistrationSituationEnum.Annulled)

            pkAlunosRecorrentes.Add(_EE.PK_Aluno)
            Dim DadosEE = Dictionaries.Try(DicEncarregadosBasico, _EE.IDEncarregadoEducacao, New DALIDENT.EncarregadoEducacao With {.Nome = "", .Nif = 0, .Residencia = "", .Fk_Profissao = 0, .Telefone = "0", .Fk_Naturalidade = 0, .Telemovel = "0", .Tipo = 0, .Email = "", .Fk_Nacionalidade = 0, .Fax = "0", .Fk_Concelho = 0, .Fk_CodigoPostal = 0})

            ' A missing nationality or naturalidade id gives an empty string.
            Dim NacEE = Dictionaries.Try(DicNacionalidades, DadosEE.Fk_Nacionalidade, "")
            Dim nacionalidadePai = Dictionaries.Try(DicNacionalidades, _EE.IDNacionalidadePai, "")
            Dim nacionalidadeMae = Dictionaries.Try(DicNacionalidades, _EE.IDNacionalidadeMae, "")
            Dim NacAluno = Dictionaries.Try(DicNacionalidades, _EE.IDNacionalidade, "")

            Dim natPai = Dictionaries.Try(DicNacionalidades, _EE.IDNaturalidadePai, "")
            Dim nateEE = Dictionaries.Try(DicNacionalidades, DadosEE.Fk_Naturalidade, "")
            Dim natMae = Dictionaries.Try(DicNacionalidades, _EE.IDNaturalidadeMae, "")
            Dim natAluno = Dictionaries.Try(DicNacionalidades, _EE.IDNaturalidade, "")

            Dim alunoFreg = New DALMISI.Freguesias_Misi With {.CodFreg = "0"}
            Dim FregAluno = Dictionaries.Try(DicFregesias, _EE.IDFregesiaResidencia, alunoFreg)


            Dim CodigosAluno = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(FregAluno.CodFreg)
            Dim ConcelhoAluno = CodigosAluno.Item2
            Dim DistritoAluno = CodigosAluno.Item1

            Dim concelhoAlunoXX = Dictionaries.Try(DicConcelhos, FregAluno.CodFreg, "")

            Dim fregNat = Dictionaries.Try(DicFregesias, _EE.IDFregesiaNaturalidade, alunoFreg)

            Dim CodigosAlunoNat = LoaderHelpers.GetCodigsoDistritoConcelhoFregesia(fregNat.CodFreg)
            Dim ConcelhoAlunoNat = CodigosAlunoNat.Item2
            Dim DistritoAlunoNat = CodigosAlunoNat.Item1
            Dim concelhoNatXX = Dictionaries.Try(DicConcelhos, fregNat.CodFreg, "")

            Dim fregEE = Dictionaries.Try(DicFregesias, DadosEE.Fk_Freguesia, alunoFreg)

            Dim codigoPostalAluno = Dictionaries.Try(DicCodigosPostais, _EE.IDCodigoPostal, New DALMISI.T_Codigos_Postai With {.CP3 = "0", .Codigo = "0"})
            Dim codigoPostaEE = Dictionaries.Try(DicCodigosPostais, DadosEE.Fk_CodigoPostal, New DALMISI.T_Codigos_Postai With {.CP3 = "0", .Codigo = "0"})

            Dim student As New DW.Entities.Student(_EE.PK_Aluno, _EE.Processo.ToString(), _EE.Aluno, LoaderMapper.GetGenero(_EE.Genero), NacAluno,
                                                  fregNat.Freguesia, concelhoNatXX, FregAluno.Freguesia, concelhoAlunoXX,
                                                   _EE.Residencia, StringToIntSafe(codigoPostalAluno.Codigo), StringToIntSafe(codigoPostalAluno.CP3), _EE.NIF, _EE.Processo.ToString(),
                                                   _EE.DataNascimento, natAluno, codigoPostalAluno.Localidade, _EE.NElementosAgregado, _EE.OutroDocIdent, _EE.Id_TipoDocIdent, FregAluno.CodFreg)

            'REMOVE VALORES NEGATIVOS
            If _EE.FormacaoAcademicaPai < 0 Then _EE.FormacaoAcademicaPai = 0
            If _EE.FormacaoAcademicaMae < 0 Then _EE.FormacaoAcademicaMae = 0

            student.AddFather(_EE.Pai, DW.GenderEnum.Male, LoaderMapper.GetFormacaoAcademica(_EE.FormacaoAcademicaPai), nacionalidadePai, CStr(Dictionaries.Try(DicProfissoes, _EE.ProfissaoPai, 9998)), "", "", "", "", "", StringToIntSafe(_EE.CP4Pai), StringToIntSafe(_EE.CP3Pai), 0, _EE.Id_SituacaoEmp_Pai, natPai, _EE.CPLocalidadePai, _EE.DataNascimento_Pai, "")

            student.AddMother(_EE.Mae, DW.GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(_EE.FormacaoAcademicaMae), nacionalidadeMae, CStr(Dictionaries.Try(DicProfissoes, _EE.ProfissaoMae, 9998)), "", "", "", "", "", StringToIntSafe(_EE.CP4Mae), StringToIntSafe(_EE.CP3Mae), 0, _EE.Id_SituacaoEmp_Mae, natMae, _EE.CPLocalidadeMae, _EE.DataNascimento_Mae, "")

            student.AddEncarregadoDeEducacao(DadosEE.Nome, DW.GenderEnum.Female, LoaderMapper.GetFormacaoAcademica(DadosEE.Fk_FormacaoProfissional), NacEE, Dictionaries.Try(DicProfissoes, DadosEE.Fk_Profissao, 9998), "", "", fregEE.Freguesia, "",
                                           "", StringToIntSafe(codigoPostaEE.Codigo), StringToIntSafe(codigoPostaEE.CP3), DadosEE.Nif, DadosEE.Fk_SituacaoEmprego, nateEE, codigoPostaEE.Localidade, Dictionaries.Try(DicTiposEncarregados, DadosEE.Tipo, Nothing), DadosEE.DataNascimento, fregEE.CodFreg)

            Dim dataSituacao = If(LoaderMapper.GetSituacaoMatricula(_EE.PK_SituacaoMatricula) = DW.RegistrationSituationEnum.Late, _EE.DataMatricula, _EE.DataSituacao)
            ' Both level arguments are resolved from FK_Nivel through GetLevelByOrderRecorrente.
            DataWareHouseLoaderCommon.AddRegistration(student, _EE, DW.TipoEnsino.Recorrente, DW.LevelEnum.GetLevelByOrderRecorrente(_EE.FK_Nivel).ID, DW.LevelEnum.GetLevelByOrderRecorrente(_EE.FK_Nivel).ID, LoaderMapper.GetSituacaoMatricula(_EE.PK_SituacaoMatricula), dataSituacao, _mapper)
            WareHouse.AddStudent(student)
        Next

        ' Class lists come from four queries. Union removes repeated entries using the element
        ' type's equality, so a class returned by two queries appears once.
        Dim basicoDisciplinas = DaDisciplinasTurmasProfissional()

        Dim proDisciplinas = DaTurmasEFA()
        Dim recDisciplinas = DaDisciplinasTurmasRec()

        Dim regularTurmas = DaDisciplinasTurmas()

        WareHouse.Turmas = regularTurmas.Union(basicoDisciplinas).Union(proDisciplinas).Union(recDisciplinas).ToList


        If (calculaPDAs) Then
            ' Planned and given lesson counts are computed only when calculaPDAs is set, from the
            ' distinct ids of the regular classes converted with CInteger. The professional counts
            ' also require notasProfissionalModulos and come from the shared calculator, fed with
            ' the class list from DaDisciplinasTurmasProfissional.
            WareHouse.ListaAulasPrevistasDadas.AddRange(DaNumeroAulasPrevistasDadas2((From x In regularTurmas Select TalroZo.EnsinoBasico.UtilService.CInteger(x.ID)).Distinct.ToList))

            If (notasProfissionalModulos) Then WareHouse.ListaAulasPrevistasDadasProfissional = calculo.GetAulasPrevistasDadas(basicoDisciplinas)
        End If

        ' WH is assigned only after all students and classes are in place. DataRecalculo is then
        ' set on that same object from the current time, formatted by To_ddmmyyyyhhmmss.
        WareHouse.Year = GetAcademicYear
        WareHouse.NifAgrupamento = NIFEscola
        WH = WareHouse
        WH.DataRecalculo = DateAndTime.Now.To_ddmmyyyyhhmmss

    End Sub

End Class
