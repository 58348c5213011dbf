' Builds the DataTables behind three printed reports. Two of them are exit-authorisation maps for
' one class that place two pupils side by side on each line. The Azores variant also adds each
' weekday's first and last lesson times, the ASE bracket and the class number. The third lists
' lesson-summary punctuality records within a date range. Each method queries rows, loads name and
' school-year lookups once from the distinct keys, then copies values into fixed columns whose
' order must match the order in which values are added.
Imports InovarDal.DALENSINOBASICO
Imports InovarDAL
Imports InovarDAL.DALIMAGENS
Imports InovarDal.DALIDENT
Imports TalroZo.EnsinoBasico.SumariosService
Imports System.ServiceModel
Imports TalroZo.EnsinoBasico.HorariosService
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.SQL
Imports SubSonic

Namespace EnsinoBasico
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Returns one row per pair of pupils in the class, with columns suffixed _1 and _2. Pupils
        ''' are ordered by NumeroOrdemTurma, or by name when OrdemAlfabetica is set.
        ''' </summary>
        Public Function GetMapaEB081(pkTurma As Integer, OrdemAlfabetica As Boolean) As DataTable
            Dim res As New DataTable()
            ' Both the column loop and the pairing loop use this count. Only the odd-count padding
            ' below assumes it is 2.
            Dim PorLinha = 2
            For i = 1 To PorLinha
                res.Columns.Add("Foto_" + i.ToString(), GetType(Byte()))
                res.Columns.Add("NomeAluno_" + i.ToString(), GetType(String))
                res.Columns.Add("NumProc_" + i.ToString(), GetType(Integer))
                res.Columns.Add("Autorizacao_" + i.ToString(), GetType(String))
                res.Columns.Add("Turma_" + i.ToString(), GetType(String))
                res.Columns.Add("Fk_Aluno_" + i.ToString(), GetType(Integer))
            Next
            res.AcceptChanges()
            ' The SQL aliases are the names read by row.Try. The blank row's value array must
            ' follow this same select order.
            Using dados As DataTable = InovarDal.DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno & " Fk_Aluno", Matricula.Columns.Fk_Nivel & " Fk_Ano", Matricula.Columns.AutorizaSairAlmoco & " SairAlmoco", Matricula.Columns.AutorizaSairLivre & " SairLivre", Matricula.Columns.AutorizaSairTempo & " SairTempo", Matricula.Columns.AutorizaSairAcompanhado & " SairAcomp", Matricula.Columns.AutorizaSairFuros & " SairFuros", Matricula.Columns.AutorizaSairIntervalos & " SairIntervalos", Turma.Columns.Designacao + " Designacao", Matricula.Columns.NumeroOrdemTurma + " Ordem").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0)
                Dim linhaVazia As DataRow = Nothing
                If dados.Rows.Count Mod 2 <> 0 Then
                    'Colocar um aluno vazio para fechar a linha 
                    linhaVazia = dados.Rows.Add(New Object() {0, 0, False, False, False, False, False, False, "", 0})
                    dados.AcceptChanges()
                End If
                ' Each lookup is loaded in one batch from the distinct keys. The dictionary
                ' indexer used later throws if a key is absent, including the blank row's key 0.
                Dim identAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(dados.Distinct("Fk_Aluno"))
                Dim anosEscolares As Dictionary(Of Integer, NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dados.Distinct("Fk_Ano"))

                ' Ordem is replaced by each pupil's position in name order, so Ana, Bruno and
                ' Carla get 1, 2 and 3 whatever their class numbers were. The index advances for
                ' every dictionary entry, even one without a matching row, and only the first
                ' matching row is updated.
                If OrdemAlfabetica Then
                    Dim index As Integer = 1
                    For Each keyVal In identAlunos.OrderBy(Function(x) x.Value.Nome)
                        Dim rows() As DataRow = dados.Select("FK_Aluno = " & keyVal.Key)
                        If rows IsNot Nothing AndAlso rows.Count > 0 Then
                            rows(0)("Ordem") = index
                        End If
                        index += 1
                    Next
                End If

                ' Pairs are formed from this order, so the first two rows share the first printed
                ' line.
                ' The blank pupil always closes the last line.
                If linhaVazia IsNot Nothing Then
                    ' With five pupils numbered 1 to 5, the blank row gets 6. After sorting, the
                    ' pairs are (1,2), (3,4) and (5, blank).
                    linhaVazia("Ordem") = CInt(dados.Compute("MAX(Ordem)", "")) + 1
                End If
                Dim dadosOrdenados As DataTable = dados.Sort("Ordem").ToTable()

                ' Each outer step covers PorLinha consecutive sorted rows. The padding above keeps
                ' j within range.
                For i = 0 To dadosOrdenados.Rows.Count - 1 Step PorLinha
                    Dim items As New List(Of Object)
                    For j = i To i + PorLinha - 1
                        Dim row As DataRow = dadosOrdenados.Rows(j)
                        Dim aluno As IdentAluno = identAlunos(row.Try("Fk_Aluno", 0))
                        Dim anoEscolar As NomeAnoEscolar = anosEscolares(row.Try("Fk_Ano", 0))
                        ' The photo is looked up by the pupil's key. It is replaced by Nothing
                        ' when the identity record is new, which is the case for a pupil that was
                        ' not found.
                        Dim img As New Imagem(Imagem.Columns.Fk_Aluno, aluno.Pk_IdentAluno)
                        Dim autorizacaoSaidaLista As New List(Of String)
                        ' Each set flag adds one label in this fixed order, and the labels are
                        ' joined one per line. For example, lunch and free-period flags give "Hora
                        ' de almoço" then "Furos". No flags give an empty string.
                        If row.Try("SairAlmoco", False) Then
                            autorizacaoSaidaLista.Add("Hora de almoço")
                        End If
                        If row.Try("SairLivre", False) Then
                            autorizacaoSaidaLista.Add("Livre")
                        End If
                        If row.Try("SairTempo", False) Then
                            autorizacaoSaidaLista.Add("Último tempo")
                        End If
                        If row.Try("SairAcomp", False) Then
                            autorizacaoSaidaLista.Add("Acompanhado")
                        End If
                        If row.Try("SairFuros", False) Then
                            autorizacaoSaidaLista.Add("Furos")
                        End If
                        If row.Try("SairIntervalos", False) Then
                            autorizacaoSaidaLista.Add("Intervalos")
                        End If
                        ' Each pupil adds six values in the same order as the columns. Two pupils
                        ' give the twelve values that Rows.Add assigns by position.
                        items.Add(If(aluno.IsNew, Nothing, img.ImagemX))
                        items.Add(aluno.Nome)
                        items.Add(aluno.NumeroProcesso)
                        items.Add(String.Join(vbNewLine, autorizacaoSaidaLista))
                        items.Add(anoEscolar.NomeAbreviadoParaTurma & " " + row.Try("Designacao", ""))
                        items.Add(aluno.Pk_IdentAluno)
                    Next

                    res.Rows.Add(items.ToArray())
                Next
            End Using
            res.AcceptChanges()
            Return res
        End Function

        ''' <summary>
        ''' Like GetMapaEB081, but the rows stay in query order and no alphabetical option exists.
        ''' Every pupil also receives the same class timetable bounds for Monday to Friday.
        ''' </summary>
        Public Function GetMapaEB081_Acores(pkTurma As Integer, inicioPrimeiroPeriodo As DateTime, fimTerceiroPeriodo As DateTime) As DataTable
            Dim uServ As New GLOBAL_.UtilService
            Dim res As New DataTable()
            Dim PorLinha = 2
            Dim inicioSemana = 1
            Dim fimSemana = 5
            Dim horariosServ As New HorariosService
            ' The timetable is read for the first date returned. If the list is empty,
            ' FirstOrDefault passes the default Date.
            Dim datasSemana = horariosServ.DaDatasSemanaPosteriorMaisProximaSemFeriadosEComHorarios(inicioPrimeiroPeriodo, inicioPrimeiroPeriodo, fimTerceiroPeriodo)
            Dim horariosPorDia As New Dictionary(Of DayOfWeek, Tuple(Of String, String))
            Dim horariosLectivos = horariosServ.Get_HorarioTurma(pkTurma, datasSemana.FirstOrDefault(), ModalidadeDeEnsino.Regular)

            ' Values 1 to 5 are Monday to Friday in DayOfWeek. Min and Max compare the hours as
            ' strings, so the result is chronological only when the times share one zero-padded
            ' format. A day with no lessons gets Nothing, because Min and Max return null for an
            ' empty sequence of strings.
            For i = inicioSemana To fimSemana
                Dim horariosDoDia = horariosLectivos.Where(Function(h) h.Dia.DayOfWeek = i)
                Dim horaInicioMin = horariosDoDia.Min(Function(h) h.HoraInicio)
                Dim horaTermoMax = horariosDoDia.Max(Function(h) h.HoraTermo)
                ' DaDayOfWeek converts the loop value into the dictionary key. The same conversion
                ' is used when reading, so keys match.
                horariosPorDia(uServ.DaDayOfWeek(i)) = Tuple.Create(horaInicioMin, horaTermoMax)
            Next

            ' Each pupil slot has seventeen columns: five identity and authorisation fields, ten
            ' entry and exit times, the ASE bracket and the class number.
            For i = 1 To PorLinha
                res.Columns.Add("Foto_" + i.ToString(), GetType(Byte()))
                res.Columns.Add("NomeAluno_" + i.ToString(), GetType(String))
                res.Columns.Add("NumProc_" + i.ToString(), GetType(Integer))
                res.Columns.Add("Autorizacao_" + i.ToString(), GetType(String))
                res.Columns.Add("Turma_" + i.ToString(), GetType(String))
                res.Columns.Add("SegundaEntrada_" + i.ToString(), GetType(String))
                res.Columns.Add("SegundaSaida_" + i.ToString(), GetType(String))
                res.Columns.Add("TercaEntrada_" + i.ToString(), GetType(String))
                res.Columns.Add("TercaSaida_" + i.ToString(), GetType(String))
                res.Columns.Add("QuartaEntrada_" + i.ToString(), GetType(String))
                res.Columns.Add("QuartaSaida_" + i.ToString(), GetType(String))
                res.Columns.Add("QuintaEntrada_" + i.ToString(), GetType(String))
                res.Columns.Add("QuintaSaida_" + i.ToString(), GetType(String))
                res.Columns.Add("SextaEntrada_" + i.ToString(), GetType(String))
                res.Columns.Add("SextaSaida_" + i.ToString(), GetType(String))
                res.Columns.Add("Ase_" + i.ToString(), GetType(String))
                res.Columns.Add("NumeroTurma_" + i.ToString(), GetType(String))

            Next
            res.AcceptChanges()
            Using dados As DataTable = InovarDal.DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno & " Fk_Aluno", Matricula.Columns.Fk_Nivel & " Fk_Ano", Matricula.Columns.EscalaoAse & " Ase ", Matricula.Columns.NumeroOrdemTurma & " NumeroTurma ", Matricula.Columns.AutorizaSairAlmoco & " SairAlmoco", Matricula.Columns.AutorizaSairLivre & " SairLivre", Matricula.Columns.AutorizaSairTempo & " SairTempo", Turma.Columns.Designacao + " Designacao").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.Pk_Turma).IsEqualTo(pkTurma).ExecuteDataSet().Tables(0)
                If dados.Rows.Count Mod 2 <> 0 Then
                    'Colocar um aluno vazio para fechar a linha 
                    dados.Rows.Add(New Object() {0, 0, "", 0, False, False, False, ""})
                    dados.AcceptChanges()
                End If
                Dim identAlunos As Dictionary(Of Integer, IdentAluno) = UtilService.DaIdentAlunos(dados.Distinct("Fk_Aluno"))
                Dim anosEscolares As Dictionary(Of Integer, NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dados.Distinct("Fk_Ano"))
                For i = 0 To dados.Rows.Count - 1 Step PorLinha
                    Dim items As New List(Of Object)
                    For j = i To i + PorLinha - 1
                        Dim row As DataRow = dados.Rows(j)
                        ' As in GetMapaEB081, the lookups must contain key 0 for the padding row.
                        Dim aluno As IdentAluno = identAlunos(row.Try("Fk_Aluno", 0))
                        Dim anoEscolar As NomeAnoEscolar = anosEscolares(row.Try("Fk_Ano", 0))
                        Dim img As New Imagem(Imagem.Columns.Fk_Aluno, aluno.Pk_IdentAluno)
                        Dim autorizacaoSaidaLista As New List(Of String)
                        ' Only three of the six authorisation flags are selected here, so only
                        ' these three labels can appear.
                        If row.Try("SairAlmoco", False) Then
                            autorizacaoSaidaLista.Add("Hora de almoço")
                        End If
                        If row.Try("SairLivre", False) Then
                            autorizacaoSaidaLista.Add("Livre")
                        End If
                        If row.Try("SairTempo", False) Then
                            autorizacaoSaidaLista.Add("Último tempo")
                        End If

                        items.Add(img.ImagemX)
                        items.Add(aluno.Nome)
                        items.Add(aluno.NumeroProcesso)
                        items.Add(String.Join(vbNewLine, autorizacaoSaidaLista))
                        items.Add(anoEscolar.NomeAbreviadoParaTurma & " " + row.Try("Designacao", ""))
                        ' This adds the entry and exit pair for each weekday from Monday to
                        ' Friday. The values come from the class timetable, so they are identical
                        ' for every pupil.
                        For k = inicioSemana To fimSemana
                            items.Add(horariosPorDia(uServ.DaDayOfWeek(k)).Item1)
                            items.Add(horariosPorDia(uServ.DaDayOfWeek(k)).Item2)
                        Next
                        ' The last two values fill Ase_n and NumeroTurma_n, completing the
                        ' seventeen values for this slot.
                        items.Add(row.Try("Ase", ""))
                        items.Add(row.Try("NumeroTurma", ""))


                    Next
                    res.Rows.Add(items.ToArray())
                Next
            End Using
            res.AcceptChanges()
            Return res
        End Function

        ''' <summary>
        ''' Lists punctuality records for summaries dated within the range, limited to the given
        ''' punctuality types. Passing a pkDocente above 0 also limits the list to that teacher.
        ''' </summary>
        Public Function GetMapaEB145(dataInicio As Date, dataTermo As Date, tipospontualidade As List(Of Integer), Optional pkDocente As Integer = 0) As DataTable
            Dim res As New DataTable()
            res.Columns.Add("Dia", GetType(String))
            res.Columns.Add("Tempo", GetType(String))
            res.Columns.Add("Criacao", GetType(DateTime))
            res.Columns.Add("Turma", GetType(String))
            res.Columns.Add("Disciplina", GetType(String))
            res.Columns.Add("Professor", GetType(String))
            res.AcceptChanges()

            ' An empty list would produce an empty IN clause. -1 is added to the caller's own list
            ' instead, so the query still runs.
            If tipospontualidade.Count = 0 Then
                tipospontualidade.Add(-1)
            End If

            ' The select and joins are built by the query builder, and the WHERE clause is
            ' appended as text. Both dates are truncated to midnight and passed as parameters, and
            ' BETWEEN includes both ends. The type list is written inline by BuildIN. The teacher
            ' filter is added only when pkDocente is above 0, although the parameter is always
            ' supplied. ISNULL uses the summary's end time when the punctuality record has none.
            ' Rows come back in summary creation order.
            Using dados As DataTable = Q(BdItem.BdEnsinoBasico, DB.Select(ProfessorSumario.Columns.DataSumario & " DataSumario",
                                                      ProfessorSumarioPontualidade.HoraInicioColumn.QualifiedName & " HoraInicio",
                                                      "ISNULL(" + ProfessorSumarioPontualidade.HoraTermoColumn.QualifiedName & ", " + ProfessorSumario.HoraTermoColumn.QualifiedName + ") HoraTermo",
                                                      ProfessorSumario.CreatedOnColumn.QualifiedName & " CriadoEm",
                                                      ProfessorSumario.Columns.Fk_Professor & " Fk_Professor",
                                                      Disciplina.Columns.NomeExtenso & " NomeExtenso",
                                                      Turma.Columns.Designacao & " Designacao",
                                                      Turma.Columns.Fk_Ano & " Fk_Ano",
                                                      ProfessorSumarioPontualidade.Columns.Fk_TipoPontualidadeSumario & " Fk_Tipo").From(ProfessorSumario.Schema).InnerJoin(ProfessorSumarioPontualidade.Fk_ProfessorSumarioColumn, ProfessorSumario.Pk_ProfessorSumarioColumn).InnerJoin(Turma.Pk_TurmaColumn, ProfessorSumario.Fk_TurmaColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, ProfessorSumario.Fk_DisciplinaColumn).BuildSqlStatement & " WHERE " & ProfessorSumario.Columns.DataSumario & " BETWEEN @dataInicio AND @dataTermo  AND " & ProfessorSumarioPontualidade.Columns.Fk_TipoPontualidadeSumario & " IN " & GLOBAL_.UtilService.BuildIN(tipospontualidade, "") & If(pkDocente > 0, " AND " & ProfessorSumario.Columns.Fk_Professor & " = @pkDocente ", "") & " ORDER BY " & ProfessorSumario.CreatedOnColumn.QualifiedName, Parameter(Of Date)("dataInicio", dataInicio.Date), {Parameter(Of Date)("dataTermo", dataTermo.Date), Parameter(Of Integer)("pkDocente", pkDocente)})
                ' Teacher and school-year lookups are loaded once from the distinct keys. The
                ' indexers below throw if a key is missing.
                Dim docentes As Dictionary(Of Integer, Professor) = UtilService.DaIdentProfs(dados.Distinct("Fk_Professor"))
                Dim anosEscolares As Dictionary(Of Integer, NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dados.Distinct("Fk_Ano"))
                For Each row As DataRow In dados.Rows
                    Dim Tipo As Integer = row.Try("Fk_Tipo", 0)
                    Dim anoEscolar As NomeAnoEscolar = anosEscolares(row.Try("Fk_Ano", 0))
                    Dim docente As Professor = docentes(row.Try("Fk_Professor", 0))
                    ' Tempo reads as "HoraInicio - HoraTermo". Missing dates fall back to 1
                    ' January 1900. Records of type 2 have " (Exceção)" appended to the teacher's
                    ' name.
                    res.Rows.Add(New Object() {row.Try("DataSumario", New Date(1900, 1, 1)).To_ddmmyyyy_ZeroPadded(), String.Concat(row.Try("HoraInicio", ""), " - ", row.Try("HoraTermo", "")), row.Try("CriadoEm", New Date(1900, 1, 1)),
                                               anoEscolar.NomeAbreviadoParaTurma & " " & row.Try("Designacao", ""), row.Try("NomeExtenso", ""), docente.Nome & If(Tipo = 2, " (Exceção)", "")})
                Next
            End Using
            Return res
        End Function
    End Class

End Namespace
