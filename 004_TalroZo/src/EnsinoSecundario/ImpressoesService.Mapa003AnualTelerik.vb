' Builds the data for an annual grade map of one class. A grouped query lists the enrolments tied
' to the class's curricular offers, leaving out enrolment lines in situation 9. Each distinct
' enrolment becomes one student entry holding, for every given discipline, per-period grades plus
' the CIF and CF values. While it walks students and disciplines, the method fills two legends
' shared by the whole map: one for alinea codes and one for non-numeric grade values. At the end
' it sorts the student list by name, process number or order number.
Imports MilaLia.Avaliacoes
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.EnsinoSecundario.Enums
Imports ServiceStack
Imports SubSonic
Imports SubSonic.Sugar
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_.AlunoService
Imports TalroZo.Semestres

Namespace EnsinoSecundario
Partial Public Class ImpressoesService

    Public Function ImprimirMapa003AnualTelerik(pkTurma As Integer, lDisciplinas As List(Of DTODisciplinasTurma), ordemProcesso As Boolean, anoLectivo As Integer, ordenarAlfa As Boolean, lPeriodos As List(Of IdentOrmModel.OrganizacaoPeriodo), semestres As Boolean, formatoNome As FormatoNomeAluno) As DTOS03GTelerik
        Dim servico As New GLOBAL_.UtilService
        Dim servicoMatriculasNovoLayout As New MatriculasNovoLayoutService
        Dim servicoMatriculas As New MatriculasService
        Dim servicoEB As New EnsinoBasico.UtilService
        'ALINEAS VALIDAS PARA ESTE DESPACHO. OS OUTROS SERÃO DICONSIDERADOS
        Dim despachoAlineasPredio As New List(Of Integer)
        ' Alinea legend in the form "value » description", entries joined by "; ". It is copied to
        ' dto.alineas at the end.
        Dim despachoAlinea As String = ""
        ' Non-numeric grade values already written to despachoValor, so each appears once. Values
        ' are added even when already present, and that does not change the Contains test.
        Dim despachoLengeda As New List(Of String)
        Dim despachoValor As String = ""

        Dim dto As New DTOS03GTelerik
        dto.alunos = New List(Of DTOS03GTelerik.Aluno)

        ' Every selected column except the situation date and the enrolment's class is grouped.
        ' One enrolment can therefore yield several rows, for example one per differing Transita
        ' or line situation. DataSituacao takes the latest date and TurmaNaMatricula the lowest
        ' class id.
        Dim strSql As String = DB.Select([Aggregate].GroupBy(Matricula.Pk_MatriculaColumn, "PK_Matricula"),
                                         [Aggregate].GroupBy(Matricula.Fk_AlunoColumn, "IDAluno"),
                                         [Aggregate].GroupBy(Matricula.NumeroOrdemTurmaColumn, "NumeroOrdem"),
                                         [Aggregate].GroupBy(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao"),
                                         [Aggregate].Max(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao"),
                                         [Aggregate].Min(Matricula.Fk_TurmaColumn, "TurmaNaMatricula"),
                                         [Aggregate].GroupBy(LinhaMatricula.TransitaAnoColumn, "Transita"),
                                         [Aggregate].GroupBy(LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacaoMatricula"),
                                         [Aggregate].GroupBy(Matricula.Fk_NivelColumn, "IDNivel"),
                                         [Aggregate].GroupBy(Matricula.Fk_AnoNaTurmaColumn, "IDAnoNaTurma"),
                                         [Aggregate].GroupBy(Matricula.NaoSujeitoAvaliacaoColumn, "NaoAvaliacao"),
                                         [Aggregate].GroupBy(OfertaCurricular.Fk_TurmaColumn),
                                         [Aggregate].GroupBy(Matricula.Fk_MotivoNaoSujeitoAvaliacaoColumn, "IDNaoAval")).From(Matricula.Schema) _
                                       .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
                                       .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
                                       .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                                       .BuildSqlStatement

        ' HAVING is appended to the built text and filters on the grouped offer class column,
        ' keeping only rows whose curricular offer belongs to pkTurma.
        strSql &= " HAVING " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " = @pkTurma"
        ' Enrolment lines in situation 9 are left out of the whole map, so those rows never reach
        ' the student loop.
        strSql &= " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 9"
        Dim dt As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, strSql, SQL.Parameter(Of Integer)("pkTurma", pkTurma))

        ' Distinct enrolment ids, used as the key set for the situation, grade and movement
        ' lookups below.
        Dim lMatriculas As List(Of Integer) = dt.Distinct("PK_Matricula")
        Dim lDisciplinasTurma = lDisciplinas.Select(Function(x) x.PK_Disciplina).ToList()
        Dim lOfertas = lDisciplinas.Select(Function(x) x.FK_OfertaCurricular).ToList()
        ' Student identity records keyed by student id. Each row's IDAluno is looked up here
        ' through the indexer.
        Dim dicAlunos As Dictionary(Of Integer, DALIDENT.IdentAluno) = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct("IDAluno"))
        ' Keyed by "enrolment#offer", for example "345#78". The value is read as a pair: index 0
        ' is the line situation, index 1 a possible date.
        Dim dicSituacoes = servicoMatriculasNovoLayout.DaListaSituacoesLinhaMatriculaPelasOfertasCurriculares(lMatriculas,
                                                                                                              lOfertas,
                                                                                                              1)
        ' Enrolment situations keyed by id, used later for the abbreviation in the student's
        ' situation label.
        Dim dicSituacoesMatricula As Dictionary(Of Integer, DALMISI.SituacaoMatricula) = EnsinoBasico.UtilService.HashSituacao(dt.Distinct("IDSituacao"))
        ' One grade row per enrolment, discipline, option group and discipline type. It holds CF,
        ' CIF and, per period 1 to 3, the value, the description and the alinea columns.
        Dim dtNotas As DataTable = servicoMatriculas.DaListaNotasEAlineasPorMatriculasEDisciplinasSecundarioAnual(lDisciplinasTurma, lMatriculas, pkTurma)

        ' Maps each student id to the name formatted by formatoNome. It becomes dtoAluno.nome.
        Dim dicNumeroProcesso As Dictionary(Of Integer, String) = GetNomeAlunoFormatado(Of Integer)(dicAlunos.ToDictionary(Function(k) k.Key, Function(v) v.Value.Nome), formatoNome)
        Dim listaMovimentos As New List(Of Integer)
        ' Movement records of these enrolments in this class. The student loop takes the first one
        ' per enrolment to find an AvaliacaoMatricula id.
        Dim dbMovimentosAlinea As List(Of AvaliacaoMatriculaTurma) = DB.Select().From(AvaliacaoMatriculaTurma.Schema).Where(AvaliacaoMatriculaTurma.Columns.Fk_Matricula).In(lMatriculas).And(AvaliacaoMatriculaTurma.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteAsCollection(Of AvaliacaoMatriculaTurmaCollection)().GetList()
        ' Loads every AvaliacaoMatricula row, not only those of this class, so any id found in a
        ' movement can be resolved in memory.
        Dim dbAvaliacoesMatricula As List(Of AvaliacaoMatricula) = New AvaliacaoMatriculaCollection().Load().GetList()
        For Each lin As DataRow In dt.Rows
            Dim pkMatricula As Integer = lin.Try("PK_Matricula", 0)
            Dim idSituacao As Integer = lin.Try("IDSituacao", 0)
            ' The grouped query can return several rows per enrolment. Only the first row seen
            ' builds a student entry, and later rows for the same enrolment are skipped.
            If listaMovimentos.Contains(pkMatricula) Then Continue For
            listaMovimentos.Add(pkMatricula)
            Dim aluno As DALIDENT.IdentAluno = dicAlunos(lin.Try("IDAluno", 0))
            Dim dtoAluno As New DTOS03GTelerik.Aluno
            Dim numProcesso As Integer = lin.Try("NumeroOrdem", 0)
            Dim turma As Integer = lin.Try("TurmaNaMatricula", 0)
            ' When the enrolment's lowest class id is another class, its order number in this
            ' class comes from the MatriculaSecundarioExtra numbering for pkTurma. Without such a
            ' record the number is 0.
            If pkTurma <> turma Then
                Dim matExtra As MatriculaSecundarioExtra = DB.Select().From(MatriculaSecundarioExtra.Schema).Where(MatriculaSecundarioExtra.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(MatriculaSecundarioExtra.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteSingle(Of MatriculaSecundarioExtra)()
                numProcesso = 0
                If matExtra IsNot Nothing Then
                    numProcesso = matExtra.Numeracao
                End If
            End If
            ' With ordemProcesso the student's process number replaces any order number found
            ' above.
            If ordemProcesso = True Then
                numProcesso = aluno.NumeroProcesso
            End If
            dtoAluno.numMatricula = numProcesso
            dtoAluno.nome = dicNumeroProcesso(aluno.Pk_IdentAluno)
            dtoAluno.disciplinas = New List(Of DTOS03GTelerik.Aluno.Disciplina)
            Dim averbamento As String = ""
            ' A motive is looked up only for enrolments flagged NaoAvaliacao. A non-empty motive
            ' later forces every CF of the student to "--" and becomes the student's situation
            ' label.
            If lin.Try(Of Boolean)("NaoAvaliacao", False) Then
                Dim motivoNaoAval As New MotivoNaoSujeitoAvaliacao(servico.TryGetValue(Of Integer)(lin("IDNaoAval"), 0))
                averbamento = motivoNaoAval.Motivo
            End If
            ' The API client and the list are built on every pass of the student loop. Each fetch
            ' returns all evaluations of the class of both resource types, and the lambdas below
            ' narrow them to this enrolment.
            Dim ApiAv = New V3.API("", CType(2, AppItem))
            Dim listaAvaliacoes = ApiAv.ListarAvaliacoesDaTurmaEActividades(pkTurma, {TiposDeAvaliacaoAPI.Avaliacao.ToString(), TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString()}).ToList()

            For Each disciplina As DTODisciplinasTurma In lDisciplinas
                Dim tipoDisciplina As Integer = 0
                ' The discipline type comes from the curricular matrix correspondence. When no
                ' record is found (key 0), tipoDisciplina stays 0 and the grade row lookup filters
                ' on type 0.
                Dim correspondenciaTipoDisciplina As New CorrespondenciaTipoDisciplinasSecundario(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_MatrizCurricular, disciplina.FK_MatrizCurricular)
                If correspondenciaTipoDisciplina IsNot Nothing AndAlso correspondenciaTipoDisciplina.Pk_CorrespondenciaTipoDisciplina <> 0 Then tipoDisciplina = correspondenciaTipoDisciplina.Fk_TipoDisciplina
                Dim disSituacao As Integer = 0

                Dim dtDisciplina As Date
                Dim cif As String = ""
                Dim cf As String = ""

                Dim idKey As String = pkMatricula & "#" & disciplina.FK_OfertaCurricular
                ' Without an entry for this enrolment and offer the situation stays 0, which falls
                ' to the grade lookup branch.
                If dicSituacoes.ContainsKey(idKey) Then
                    disSituacao = dicSituacoes(idKey)(0)
                    If IsDate(dicSituacoes(idKey)(1)) Then
                        dtDisciplina = dicSituacoes(idKey)(1)
                    End If
                End If

                Dim dtoDisciplina = New DTOS03GTelerik.Aluno.Disciplina() With {.dtoDisciplina = disciplina}
                dtoDisciplina.avaliacoes = New List(Of DTOS03GTelerik.Aluno.Disciplina.Avaliacao)

                ' These line situation codes set a fixed CF code and skip the grade lookup. No
                ' period grades are then added, and CIF stays empty.
                If disSituacao = 5 Then
                    cf = "NF"
                ElseIf disSituacao = 4 Then
                    cf = "EF"
                ElseIf disSituacao = 2 Then
                    cf = "AM"
                ElseIf disSituacao = 3 Then
                    cf = "TR"
                ElseIf disSituacao = 9 Then
                    cf = "AS"
                ElseIf disSituacao = 7 Then
                    cf = "MT"
                ElseIf disSituacao = 10 Then
                    cf = "AB"
                ElseIf disSituacao = 11 Then
                    cf = "F"
                Else
                    ' DataTable.Select with a filter text built from integer ids. It takes the
                    ' first matching row, or Nothing when the enrolment has no grade row for this
                    ' discipline, group and type.
                    Dim NotaDisc As DataRow = dtNotas.Select("Fk_Matricula = " & pkMatricula & " AND Fk_Disciplina = " & disciplina.PK_Disciplina & " AND Fk_GrupoOpcaoDisciplinar = " & disciplina.FK_GrupoOpcaoDisciplinar & " AND Fk_TipoDisciplina = " & tipoDisciplina).FirstOrDefault()
                    If NotaDisc IsNot Nothing Then
                        cf = NotaDisc.Try("CF")
                        cif = NotaDisc.Try("CIF")
                    End If
                    ' Semester mode reads the period grades from the API list. The match uses the
                    ' period id as text and disciplina.IDTipo, not the tipoDisciplina used for the
                    ' grade row above.
                    If semestres = True Then
                        For Each p In lPeriodos
                            Dim idPeriodo As String = p.Id.ToString()
                            Dim idDisciplina = disciplina.PK_Disciplina
                            Dim idGrupo = disciplina.FK_GrupoOpcaoDisciplinar
                            Dim idTipo = disciplina.IDTipo
                            Dim av As V3.Avaliacao = listaAvaliacoes.FirstOrDefault(Function(x) x.Matricula = pkMatricula AndAlso x.Periodo = idPeriodo AndAlso x.Disciplina = idDisciplina AndAlso x.Grupo = idGrupo AndAlso x.Tipo = idTipo AndAlso x.TipoRecurso = TiposDeAvaliacaoAPI.Avaliacao.ToString())
                            Dim alinea As V3.Avaliacao = listaAvaliacoes.FirstOrDefault(Function(x) x.Matricula = pkMatricula AndAlso x.Periodo = idPeriodo AndAlso x.Disciplina = idDisciplina AndAlso x.Grupo = idGrupo AndAlso x.Tipo = idTipo AndAlso x.TipoRecurso = TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString())

                            ' A missing or empty grade falls back to the alinea evaluation of the
                            ' same period. If neither has a value, the period gets no entry, so
                            ' this discipline's list can be shorter than lPeriodos.
                            If av Is Nothing OrElse String.IsNullOrEmpty(av.NotaValor) Then
                                If alinea IsNot Nothing AndAlso Not String.IsNullOrEmpty(alinea.NotaValor) Then
                                    ' NotaValor of an alinea evaluation holds an alinea table id.
                                    ' The row loaded by that id supplies the value shown and the
                                    ' legend text.
                                    Dim ta = New TabelaAvaliacaoAlinea(CInt(alinea.NotaValor))
                                    ' Id 0 never enters the legend, but the period entry below is
                                    ' still added with the value from the loaded row.
                                    If Not despachoAlineasPredio.Contains(CInt(alinea.NotaValor)) AndAlso CInt(alinea.NotaValor) <> 0 Then
                                        despachoAlineasPredio.Add(CInt(alinea.NotaValor))
                                        despachoAlinea &= If(Trim(despachoAlinea) = "", "", "; ") & ta.Valor & " » " & ta.Descricao
                                    End If
                                    dtoDisciplina.avaliacoes.Add(New DTOS03GTelerik.Aluno.Disciplina.Avaliacao() With {.idPeriodo = p.Id, .avaliacao = ta.Valor})
                                End If
                            Else
                                ' A non-numeric grade is shown as it is and gets one legend entry,
                                ' "value - description". Numeric grades need no legend.
                                If Not IsNumeric(av.NotaValor) Then
                                    If Not despachoLengeda.Contains(av.NotaValor) Then despachoValor &= If(despachoValor = "", "", "; ") & av.NotaValor & " - " & av.NotaDescricao
                                    despachoLengeda.Add(av.NotaValor)
                                End If
                                dtoDisciplina.avaliacoes.Add(New DTOS03GTelerik.Aluno.Disciplina.Avaliacao() With {.idPeriodo = p.Id, .avaliacao = av.NotaValor})
                            End If

                        Next
                    Else
                        ' Non-semester mode reads the three period columns of the grade row. Only
                        ' period ids 1, 2 and 3 are emitted, and any other id in lPeriodos is
                        ' ignored.
                        Dim avaliacao1 As String = ""
                        Dim avaliacao2 As String = ""
                        Dim avaliacao3 As String = ""
                        ' Without a grade row every period 1 to 3 is emitted with an empty grade,
                        ' so the map still has its columns.
                        If NotaDisc Is Nothing Then
                            For Each period In lPeriodos
                                Select Case period.Id
                                    Case 1
                                        dtoDisciplina.avaliacoes.Add(New DTOS03GTelerik.Aluno.Disciplina.Avaliacao() With {.idPeriodo = period.Id, .avaliacao = avaliacao1})
                                    Case 2
                                        dtoDisciplina.avaliacoes.Add(New DTOS03GTelerik.Aluno.Disciplina.Avaliacao() With {.idPeriodo = period.Id, .avaliacao = avaliacao2})
                                    Case 3
                                        dtoDisciplina.avaliacoes.Add(New DTOS03GTelerik.Aluno.Disciplina.Avaliacao() With {.idPeriodo = period.Id, .avaliacao = avaliacao3})
                                End Select
                            Next
                        Else
                            '' Para cada periodo
                            avaliacao1 = NotaDisc.Try("ValorNota1P")
                            ' An alinea column is read as 0 when missing. It is used only when the
                            ' period's grade value is empty.
                            Dim fk_AlineaP1 As Integer = NotaDisc.Try("Fk_Alinea1P", 0)
                            avaliacao2 = NotaDisc.Try("ValorNota2P")
                            Dim fk_AlineaP2 As Integer = NotaDisc.Try("Fk_Alinea2P", 0)
                            avaliacao3 = NotaDisc.Try("ValorNota3P")
                            Dim fk_AlineaP3 As Integer = NotaDisc.Try("Fk_Alinea3P", 0)

                            ' A non-empty value is kept, and if non-numeric it is added to the
                            ' value legend. An empty value with an alinea id is replaced by the
                            ' alinea value, and that alinea enters the alinea legend once. An
                            ' empty value without an alinea stays empty.
                            If avaliacao1 <> "" Then
                                If Not IsNumeric(avaliacao1) Then
                                    If Not despachoLengeda.Contains(avaliacao1) Then despachoValor &= If(despachoValor = "", "", "; ") & avaliacao1 & " - " & NotaDisc.Try(Of String)("DescricaoNota1P", "")
                                    despachoLengeda.Add(avaliacao1)
                                End If
                            Else
                                If fk_AlineaP1 <> 0 Then
                                    avaliacao1 = NotaDisc.Try(Of String)("ValorAlinea1P", "")
                                    If Not despachoAlineasPredio.Contains(fk_AlineaP1) AndAlso fk_AlineaP1 <> 0 Then
                                        despachoAlineasPredio.Add(fk_AlineaP1)
                                        despachoAlinea &= If(Trim(despachoAlinea) = "", "", "; ") & avaliacao1 & " » " & NotaDisc.Try("DescricaoAlinea1P")
                                    End If
                                End If
                            End If
                            ' Same rules as period 1, applied to the second period's columns.
                            If avaliacao2 <> "" Then
                                If Not IsNumeric(avaliacao2) Then
                                    If Not despachoLengeda.Contains(avaliacao2) Then despachoValor &= If(despachoValor = "", "", "; ") & avaliacao2 & " - " & NotaDisc.Try("DescricaoNota2P")
                                    despachoLengeda.Add(avaliacao2)
                                End If
                            Else
                                If fk_AlineaP2 <> 0 Then
                                    avaliacao2 = NotaDisc.Try("ValorAlinea2P")
                                    If Not despachoAlineasPredio.Contains(fk_AlineaP2) AndAlso fk_AlineaP2 <> 0 Then
                                        despachoAlineasPredio.Add(fk_AlineaP2)
                                        despachoAlinea &= If(Trim(despachoAlinea) = "", "", "; ") & avaliacao2 & " » " & NotaDisc.Try("DescricaoAlinea2P")
                                    End If
                                End If
                            End If
                            ' Same rules as period 1, applied to the third period's columns.
                            If avaliacao3 <> "" Then
                                If Not IsNumeric(avaliacao3) Then
                                    If Not despachoLengeda.Contains(avaliacao3) Then despachoValor &= If(despachoValor = "", "", "; ") & avaliacao3 & " - " & NotaDisc.Try("DescricaoNota3P")
                                    despachoLengeda.Add(avaliacao3)
                                End If
                            Else
                                If fk_AlineaP3 <> 0 Then
                                    avaliacao3 = NotaDisc.Try("ValorAlinea3P")
                                    If Not despachoAlineasPredio.Contains(fk_AlineaP3) AndAlso fk_AlineaP3 <> 0 Then
                                        despachoAlineasPredio.Add(fk_AlineaP3)
                                        despachoAlinea &= If(Trim(despachoAlinea) = "", "", "; ") & avaliacao3 & " » " & NotaDisc.Try("DescricaoAlinea3P")
                                    End If
                                End If
                            End If


                            ' The values resolved above are emitted in lPeriodos order, one entry
                            ' per period id from 1 to 3.
                            For Each p In lPeriodos
                                Select Case p.Id
                                    Case 1
                                        dtoDisciplina.avaliacoes.Add(New DTOS03GTelerik.Aluno.Disciplina.Avaliacao() With {.idPeriodo = p.Id, .avaliacao = avaliacao1})
                                    Case 2
                                        dtoDisciplina.avaliacoes.Add(New DTOS03GTelerik.Aluno.Disciplina.Avaliacao() With {.idPeriodo = p.Id, .avaliacao = avaliacao2})
                                    Case 3
                                        dtoDisciplina.avaliacoes.Add(New DTOS03GTelerik.Aluno.Disciplina.Avaliacao() With {.idPeriodo = p.Id, .avaliacao = avaliacao3})
                                End Select
                            Next
                        End If
                    End If

                End If

                ' CIF is set only by the grade row branch. It stays empty for the fixed situation
                ' codes and when no row matched.
                dtoDisciplina.cif = cif
                ' A non-evaluation motive overrides any CF, including the fixed situation codes.
                If averbamento <> "" Then
                    cf = "--"
                End If
                dtoDisciplina.cf = cf
                dtoAluno.disciplinas.Add(dtoDisciplina)
            Next
            ' Only the first 10 characters of the situation date text are kept in the label.
            Dim data As String = lin.Try("DataSituacao")
            If data <> "" Then data = Mid(data, 1, 10)
            Dim nomeSituacao As String = ""
            Dim idSit = lin.Try(Of Integer)("IDSituacao", 0)
            ' Situations 1 and 8 get no label. Any other situation is looked up in
            ' dicSituacoesMatricula and shown as "abbreviation - date".
            If Not idSit.IsIn(1, 8) Then nomeSituacao = dicSituacoesMatricula(idSit).Abreviatura & " - " & data
            If averbamento <> "" Then nomeSituacao = averbamento
            Dim idMovimentoAlinea = 0
            ' Only the first movement of the enrolment in this class is used. Without one, the id
            ' stays 0.
            Dim movimentoAlinea As AvaliacaoMatriculaTurma = dbMovimentosAlinea.Find(Function(x) x.Fk_Matricula = pkMatricula)

            If movimentoAlinea IsNot Nothing Then
                idMovimentoAlinea = movimentoAlinea.Fk_AvaliacaoMatricula
            End If

            ' Outside situations 4, 3, 2 and 7, a resolved AvaliacaoMatricula text replaces the
            ' label, even one set from the non-evaluation motive.
            If Not ({4, 3, 2, 7}.Contains(idSituacao)) Then
                Dim avMatricula As AvaliacaoMatricula = dbAvaliacoesMatricula.Find(Function(x) x.Pk_AvaliacaoMatricula = idMovimentoAlinea)

                If avMatricula IsNot Nothing Then
                    nomeSituacao = avMatricula.Avaliacao
                End If

            End If

            dtoAluno.averbamento = nomeSituacao
            ' numProcesso is always the student's process number, while numMatricula may hold the
            ' order number in the class.
            dtoAluno.numProcesso = aluno.NumeroProcesso

            dto.alunos.Add(dtoAluno)
        Next

        ' The legends gathered over all students are stored once on the result, not per student.
        dto.alineas = despachoAlinea

        dto.lengedaNotas = despachoValor
        Dim orderKeyField As String = "Nome"
        ' ordenarAlfa sorts by formatted name. Otherwise the list is sorted by process number with
        ' ordemProcesso, or by order number without it; with ordemProcesso both fields hold the
        ' process number.
        If ordenarAlfa = False Then
            If ordemProcesso Then
                dto.alunos = dto.alunos.OrderBy(Function(x) x.numProcesso).ToList
            Else
                dto.alunos = dto.alunos.OrderBy(Function(x) x.numMatricula).ToList
            End If
        Else
            dto.alunos = dto.alunos.OrderBy(Function(x) x.nome).ToList
        End If
        Return dto

    End Function


End Class
End Namespace
