' Builds cascading filter lists over SASE applications (Candidatura rows) for one school and one
' school year: first turma IDs, then curricular-year or education-level choices for those turmas,
' then the turmas that fit a chosen year or level. Each method runs a SubSonic grouped select and
' walks the DataSet rows in memory. It resolves each turma against either the basic-education
' Turma or the BriteRix.DAL Turma, depending on the row's matrícula flags. It removes duplicates
' by keeping a side list of every ID already seen. The turma IDs returned by the first method
' match the ListaIDsTurmas parameter of the next two. The level labels built by
' DaListaAnosCandidaturasDaEscola, such as "OP-I", are the same strings the NomeAno overload
' switches on, so changing one set means changing the other.
Imports InovarDal
Imports InovarDal.DALSASE
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico

Namespace SASE
    Partial Public Class CandidaturasService


#Region "Novo"

        ''' <summary>
        ''' Returns the distinct turma IDs from this school's applications for AnoLectivo, narrowed
        ''' by IDEscolaFiltro. -99 accepts a turma of any school. Any other value is compared
        ''' literally with the turma's school field, so 0 rejects every found turma unless that
        ''' field is 0. Rows with no flag (for filter 0 or -99), and rows whose turma record is
        ''' missing (for filter 0), give a single 0 entry. Rejected rows become -1 and never reach
        ''' the result, whose order follows first appearance in the DataSet.
        ''' </summary>
        Public Function DaListaTurmasCandidaturasDaEscola(ByVal IDEscola As Integer, ByVal IDEscolaFiltro As Integer, ByVal AnoLectivo As Integer) As List(Of Integer)
            Dim returnList As New List(Of Integer)

            Dim ListaFiltrame As DataSet
            ' Grouping by turma plus both flags lets one turma appear in several rows when its
            ' applications differ in flags. School and year are fixed by the Where clause, so
            ' grouping on them adds no extra rows.
            ListaFiltrame = DB.Select(New SubSonic.Aggregate(Candidatura.Fk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.MatriculaInovarAlunosColumn, "MatriculaAlunos", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.MatriculaInovarProfissionalColumn, "MatriculaProfissional", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.Fk_EscolaColumn, SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                                             .From(Candidatura.Schema) _
                                             .Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                             .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                             .ExecuteDataSet()

            ' Every computed value, including -1 and 0, is appended here. It is read only to keep
            ' returnList free of repeats.
            Dim list As New List(Of Integer)
            ' ciclo rapido
            For Each dr As DataRow In ListaFiltrame.Tables(0).Rows
                Dim IDTurma As Integer = 0
                ' Holds the accepted turma ID, 0, or -1 for a rejected row. It starts at 0, so a
                ' row passes as 0 unless a branch below changes it.
                Dim IDEscolaAcertada As Integer = 0

                ' A NULL flag counts as False, so a row with both columns NULL takes the no-flag
                ' branch.
                Dim matricula As Boolean = False
                Dim matriculaProf As Boolean = False
                ' de acordo com a source
                If (dr("MatriculaAlunos") Is DBNull.Value) = False Then
                    matricula = CBool(dr("MatriculaAlunos"))
                End If
                If (dr("MatriculaProfissional") Is DBNull.Value) = False Then
                    matriculaProf = CBool(dr("MatriculaProfissional"))
                End If

                ' A row with neither flag has no turma to check. It is dropped (-1) for a concrete
                ' school filter and kept as 0 when the filter is 0 or -99.
                If matricula = False And matriculaProf = False Then
                    If IDEscolaFiltro <> 0 Then
                        If IDEscolaFiltro <> -99 Then
                            IDEscolaAcertada = -1
                        End If
                    End If
                End If

                If matricula = True Then
                    ' IsNew False means the basic-education turma record was loaded. Its Fk_Escola
                    ' is then compared with the filter.
                    Dim turma As New InovarDal.DALENSINOBASICO.Turma(CInt(dr("IDTurma")))
                    If turma.IsNew = False Then
                        If (turma.Fk_Escola = IDEscolaFiltro) OrElse IDEscolaFiltro = -99 Then
                            IDEscolaAcertada = CInt(dr("IDTurma"))
                        Else
                            IDEscolaAcertada = -1
                        End If
                    Else
                        ' Without a turma record, only the 0 filter accepts the row, and it does
                        ' so as ID 0 rather than the stored turma ID.
                        If IDEscolaFiltro = 0 Then
                            IDEscolaAcertada = 0
                        Else
                            IDEscolaAcertada = -1
                        End If
                    End If

                End If

                ' This runs after the basic-education block, so when both flags are set the
                ' professional lookup decides the outcome. It compares Fk_EscolaAgrupamento
                ' instead of Fk_Escola.
                If matriculaProf = True Then
                    Dim turma As New BriteRix.DAL.Turma(CInt(dr("IDTurma")))
                    If turma.IsNew = False Then
                        If turma.Fk_EscolaAgrupamento = IDEscolaFiltro _
                            OrElse IDEscolaFiltro = -99 Then
                            IDEscolaAcertada = CInt(dr("IDTurma"))
                        Else
                            IDEscolaAcertada = -1
                        End If
                    Else
                        If IDEscolaFiltro = 0 Then
                            IDEscolaAcertada = 0
                        Else
                            IDEscolaAcertada = -1
                        End If
                    End If

                End If

                ' Example with filter -99: rows for turma 12 (alunos flag), turma 12 (both flags)
                ' and a row with no flags give 12, 12, 0. The result is [12, 0], because the
                ' second 12 is already in list.
                If list.Contains(IDEscolaAcertada) = False And IDEscolaAcertada <> -1 Then
                    returnList.Add(IDEscolaAcertada)
                End If

                list.Add(IDEscolaAcertada)
            Next

            Return returnList

        End Function

        ''' <summary>
        ''' Returns combo-box entries (ID, label) for the curricular years of applications in the
        ''' given turmas, followed by entries for education levels 6 to 13 found among those turmas.
        ''' Year entries follow ascending Fk_Ano. Before AnoLectivo 2017, years 1–4 collapse into
        ''' one "PRÉ" entry (-1) and years 5–8 into one "1º CICLO" entry (-2). From 2017 on, each
        ''' year uses its NomeAnoEscolar key and short name.
        ''' </summary>
        Public Function DaListaAnosCandidaturasDaEscola(ByVal IDEscola As Integer, ByVal IDEscolaFiltro As Integer, ByVal ListaIDsTurmas As List(Of Integer), ByVal AnoLectivo As Integer) As List(Of DTOGenericoComboBoxListas)
            Dim valoresAnosCurricular As New List(Of DTOGenericoComboBoxListas)
            Dim servicoTurma As New TurmaService

            Dim ListaFiltrame As DataSet
            ' MatriculaProfissional is grouped so each row says which Turma table its FKTurma
            ' should be looked up in.
            ListaFiltrame = DB.Select(New SubSonic.Aggregate(Candidatura.Fk_AnoColumn, "IDAno", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.Fk_TurmaColumn, "FKTurma", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.MatriculaInovarProfissionalColumn, "MatriculaProfissional", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                                             .From(Candidatura.Schema) _
                                             .Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                             .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                             .And(Candidatura.Columns.Fk_Turma).In(ListaIDsTurmas) _
                                             .OrderAsc(Candidatura.Columns.Fk_Ano) _
                                             .ExecuteDataSet()

            Dim listaIDs As New List(Of Integer)
            'FiltrarP
            For Each dr As DataRow In ListaFiltrame.Tables(0).Rows
                Dim IDAjustado As Integer = 0
                Dim StringAjustada As String = ""
                ' This is loaded for every row, including rows the school filter later skips and
                ' rows with IDAno 0.
                Dim DefaultNomeAno As New InovarDal.DALIDENT.NomeAnoEscolar(CInt(dr("IDAno")))

                ' Here any nonzero filter, -99 included, must equal the turma's school field
                ' exactly; 0 turns the check off. Professional rows are compared on
                ' Fk_EscolaAgrupamento of the BriteRix turma, and other rows on Fk_Escola of the
                ' basic-education turma.
                If IDEscolaFiltro <> 0 Then
                    If MilaLia.Core.Extensions.Data.DataRows.Try(Of Boolean)(dr, "MatriculaProfissional", False) Then
                        Dim turma As New BriteRix.DAL.Turma(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(dr, "FKTurma", 0))
                        If turma.Fk_EscolaAgrupamento <> IDEscolaFiltro Then
                            Continue For
                        End If
                    Else
                        Dim turmaEB As New InovarDal.DALENSINOBASICO.Turma(MilaLia.Core.Extensions.Data.DataRows.Try(Of Integer)(dr, "FKTurma", 0))
                        If turmaEB.Fk_Escola <> IDEscolaFiltro Then
                            Continue For
                        End If
                    End If
                End If


                ' Example: in AnoLectivo 2016, rows with IDAno 2 and 3 both give -1 "PRÉ", and
                ' only the first is added. In 2018 the same rows give two entries keyed by their
                ' NomeAnoEscolar IDs.
                Select Case CInt(dr("IDAno"))
                    Case 0
                        IDAjustado = 0
                        StringAjustada = "<Sem Ano>"
                    Case 1, 2, 3, 4
                        IDAjustado = -1
                        If AnoLectivo < 2017 Then
                            StringAjustada = "PRÉ"
                        Else
                            IDAjustado = DefaultNomeAno.Pk_NomeAnoEscolar
                            StringAjustada = DefaultNomeAno.NomeAbreviadoParaTurma
                        End If

                    Case 5, 6, 7, 8
                        IDAjustado = -2
                        If AnoLectivo < 2017 Then
                            StringAjustada = "1º CICLO"
                        Else
                            IDAjustado = DefaultNomeAno.Pk_NomeAnoEscolar
                            StringAjustada = DefaultNomeAno.NomeAbreviadoParaTurma
                        End If
                    ' Years past 8 always keep their NomeAnoEscolar key. Only the label changes:
                    ' the short name from 2017 on, and Designacao plus "º" before that.
                    Case Else
                        IDAjustado = DefaultNomeAno.Pk_NomeAnoEscolar

                        If AnoLectivo >= 2017 Then
                            StringAjustada = DefaultNomeAno.NomeAbreviadoParaTurma
                        Else
                            StringAjustada = DefaultNomeAno.Designacao & "º"
                        End If
                End Select

                ' Duplicates are found by ID alone, so two rows with the same ID but different
                ' labels keep the first label.
                If listaIDs.Contains(IDAjustado) = False Then
                    valoresAnosCurricular.Add(New DTOGenericoComboBoxListas(IDAjustado, StringAjustada))
                End If

                listaIDs.Add(IDAjustado)
            Next

            ' This loop walks the whole ListaIDsTurmas, not the query rows, so neither
            ' IDEscolaFiltro nor the presence of applications limits the level entries.
            For i As Integer = 0 To ListaIDsTurmas.Count - 1
                Dim IDAjustadoCiclo1 As Integer = 0
                Dim StringAjustada11 As String = ""
                ' Select Case True takes the first level from 6 to 13 that
                ' VerificaTurmaDoNivelEnsino confirms. Each level maps to its negated number and
                ' to the label the NomeAno overload expects.
                Select Case True
                    Case servicoTurma.VerificaTurmaDoNivelEnsino(ListaIDsTurmas(i), 6) ' CIDOPI (OP-I)
                        IDAjustadoCiclo1 = -6
                        StringAjustada11 = "OP-I"
                    Case servicoTurma.VerificaTurmaDoNivelEnsino(ListaIDsTurmas(i), 7)
                        IDAjustadoCiclo1 = -7
                        StringAjustada11 = "P-CIDSE"
                    Case servicoTurma.VerificaTurmaDoNivelEnsino(ListaIDsTurmas(i), 8)
                        IDAjustadoCiclo1 = -8
                        StringAjustada11 = "P-CIDDOV"
                    Case servicoTurma.VerificaTurmaDoNivelEnsino(ListaIDsTurmas(i), 9)
                        IDAjustadoCiclo1 = -9
                        StringAjustada11 = "P-CIDPP"
                    Case servicoTurma.VerificaTurmaDoNivelEnsino(ListaIDsTurmas(i), 10)
                        IDAjustadoCiclo1 = -10
                        StringAjustada11 = "P-CIDOCUP"
                    Case servicoTurma.VerificaTurmaDoNivelEnsino(ListaIDsTurmas(i), 11)
                        IDAjustadoCiclo1 = -11
                        StringAjustada11 = "OP-II"
                    Case servicoTurma.VerificaTurmaDoNivelEnsino(ListaIDsTurmas(i), 12)
                        IDAjustadoCiclo1 = -12
                        StringAjustada11 = "OP-III"
                    Case servicoTurma.VerificaTurmaDoNivelEnsino(ListaIDsTurmas(i), 13)
                        IDAjustadoCiclo1 = -13
                        StringAjustada11 = "OP-PROF"
                End Select

                ' Nothing converts to 0 here, so a turma matching no level (ID left at 0) adds
                ' nothing. A level entry is added only if neither its ID nor its label is present
                ' yet.
                If IDAjustadoCiclo1 <> Nothing Then
                    If listaIDs.Contains(IDAjustadoCiclo1) = False Then
                        If valoresAnosCurricular.Exists(Function(a) a.Descricao_Valor = StringAjustada11) = False Then
                            valoresAnosCurricular.Add(New DTOGenericoComboBoxListas(IDAjustadoCiclo1, StringAjustada11))
                        End If
                    End If
                End If
                ' Recording the level ID makes later turmas of the same level skip it.
                listaIDs.Add(IDAjustadoCiclo1)
            Next

            Return valoresAnosCurricular

        End Function

        ''' <summary>
        ''' Returns distinct turmas, as (ID, designation) entries, among applications in
        ''' ListaIDsTurmas that fit the chosen year. When NomeAno is one of the level labels from
        ''' DaListaAnosCandidaturasDaEscola, a turma must belong to that level; otherwise the row's
        ''' Fk_Ano must be in ListaAnos. The result is sorted with
        ''' ComparadorDTOGenericoComboBoxListas.
        ''' </summary>
        Public Function DaListaTurmasCandidaturasDaEscolaPeloAno(ByVal IDEscola As Integer, ByVal ListaIDsTurmas As List(Of Integer), ByVal ListaAnos As List(Of Integer), ByVal NomeAno As String, ByVal AnoLectivo As Integer) As List(Of DTOGenericoComboBoxListas)
            Dim ValoresTurmas As New List(Of DTOGenericoComboBoxListas)
            Dim servicoTurma As New TurmaService

            Dim ListaFiltrame As DataSet
            ' Fk_Ano has no alias and stays column 0, which Case Else reads as dr(0). The
            ' "MAtriculaAlunos" alias is later read as "MatriculaAlunos", which resolves because
            ' DataTable column lookup by name falls back to a case-insensitive match.
            ListaFiltrame = DB.Select(New SubSonic.Aggregate(Candidatura.Fk_AnoColumn, SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.Fk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.MatriculaInovarAlunosColumn, "MAtriculaAlunos", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.MatriculaInovarProfissionalColumn, "MatriculaProfissional", SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.Fk_EscolaColumn, SubSonic.AggregateFunction.GroupBy),
                                      New SubSonic.Aggregate(Candidatura.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                                             .From(Candidatura.Schema) _
                                             .Where(Candidatura.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                             .And(Candidatura.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                             .And(Candidatura.Columns.Fk_Turma).In(ListaIDsTurmas) _
                                             .OrderAsc(Candidatura.Columns.Fk_Ano) _
                                             .ExecuteDataSet()

            Dim list As New List(Of Integer)
            ' ciclo rapido
            For Each dr As DataRow In ListaFiltrame.Tables(0).Rows

                ' Failing rows are deleted in place rather than skipped, and the table is cleaned
                ' up before the second pass.
                Select Case NomeAno
                    Case "OP-I"
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr("IDTurma"), 6) = False Then
                            dr.Delete()
                        End If
                    Case "OP-II"
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr("IDTurma"), 11) = False Then
                            dr.Delete()
                        End If
                    Case "OP-III"
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr("IDTurma"), 12) = False Then
                            dr.Delete()
                        End If
                    Case "OP-PROF"
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr("IDTurma"), 13) = False Then
                            dr.Delete()
                        End If
                    Case "P-CIDDOV"
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr("IDTurma"), 8) = False Then
                            dr.Delete()
                        End If
                    Case "P-CIDSE"
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr("IDTurma"), 7) = False Then
                            dr.Delete()
                        End If
                    Case "P-CIDPP"
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr("IDTurma"), 9) = False Then
                            dr.Delete()
                        End If
                    Case "P-CIDOCUP"
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr("IDTurma"), 10) = False Then
                            dr.Delete()
                        End If
                    Case Else
                        ' Any NomeAno that is not a level label falls here and filters by year ID
                        ' instead.
                        If ListaAnos.Contains(dr(0)) = False Then
                            dr.Delete()
                        End If
                End Select
            Next

            ' AcceptChanges commits the deletions so the second loop sees only kept rows. Reading
            ' fields of a row still marked deleted would throw.
            ListaFiltrame.Tables(0).AcceptChanges()
            ' Flags are handled as in DaListaTurmasCandidaturasDaEscola, but with no school
            ' filter. A row with no flag, or whose turma record is missing, gives ID 0; only the
            ' missing case is labeled "<Sem Turma>".
            For Each dr As DataRow In ListaFiltrame.Tables(0).Rows
                Dim IDTurma As Integer = 0
                Dim NomeTurma As String = ""
                Dim matricula As Boolean = False
                Dim matriculaProf As Boolean = False
                If (dr("MatriculaAlunos") Is DBNull.Value) = False Then
                    matricula = CBool(dr("MatriculaAlunos"))
                End If
                If (dr("MatriculaProfissional") Is DBNull.Value) = False Then
                    matriculaProf = CBool(dr("MatriculaProfissional"))
                End If
                If matricula = True Then
                    Dim turma As New InovarDal.DALENSINOBASICO.Turma(CInt(dr("IDTurma")))
                    If turma.IsNew = False Then
                        IDTurma = CInt(dr("IDTurma"))
                        NomeTurma = turma.Designacao
                    Else
                        IDTurma = 0
                        NomeTurma = "<Sem Turma>"
                    End If
                End If

                ' This check comes after the basic-education lookup, so with both flags set the
                ' BriteRix turma's designation wins.
                If matriculaProf = True Then
                    Dim turma As New BriteRix.DAL.Turma(CInt(dr("IDTurma")))
                    If turma.IsNew = False Then
                        IDTurma = CInt(dr("IDTurma"))
                        NomeTurma = turma.Designacao
                    Else
                        IDTurma = 0
                        NomeTurma = "<Sem Turma>"
                    End If
                End If

                ' Duplicates are found by ID, so whichever 0 row comes first decides whether the 0
                ' entry's label is empty or "<Sem Turma>".
                If list.Contains(IDTurma) = False Then
                    ValoresTurmas.Add(New DTOGenericoComboBoxListas(IDTurma, NomeTurma))
                End If

                list.Add(IDTurma)
            Next

            ValoresTurmas.Sort(New DALDTOsSASE.ComparadorDTOGenericoComboBoxListas)
            Return ValoresTurmas

        End Function

        ''' <summary>
        ''' This overload starts from the school's basic-education turmas for AnoLectivo rather than
        ''' from a caller's list. IdAnoCurricular 1006 to 1013 selects turmas of level
        ''' IdAnoCurricular minus 1000, and any other value selects turmas whose Fk_Ano equals it.
        ''' The chosen IDs then drive a candidatura query, so only turmas with applications reach
        ''' the sorted result.
        ''' </summary>
        Public Function DaListaTurmasCandidaturasDaEscolaPeloAno(ByVal IDEscola As Integer, ByVal IdAnoCurricular As Integer, ByVal AnoLectivo As Integer) As List(Of DTOGenericoComboBoxListas)
            Dim ListaFiltrame As New DataSet
            Dim servicoTurma As New TurmaService

            ' Only Pk_Turma and Fk_Ano are selected, and below they are read by position as dr(0)
            ' and dr(1).
            ListaFiltrame = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.Fk_Ano) _
                                   .From(DALENSINOBASICO.Tables.Turma) _
                                   .Where(DALENSINOBASICO.Turma.Columns.Fk_Escola).IsEqualTo(IDEscola) _
                                   .And(DALENSINOBASICO.Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo) _
                                   .ExecuteDataSet()


            Dim list As New List(Of Integer)
            'FIltrarRapido
            For Each dr As DataRow In ListaFiltrame.Tables(0).Rows

                ' Example: IdAnoCurricular 1006 adds every turma of level 6 whatever its year.
                ' IdAnoCurricular 8 adds a turma only if its Fk_Ano is 8 and it belongs to neither
                ' level 8 nor level 6.
                Select Case IdAnoCurricular
                    Case 1006
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 6) = True Then
                            list.Add(dr(0))
                        End If
                    Case 1007
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 7) = True Then
                            list.Add(dr(0))
                        End If
                    Case 1008
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 8) = True Then
                            list.Add(dr(0))
                        End If
                    Case 1009
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 9) = True Then
                            list.Add(dr(0))
                        End If
                    Case 1010
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 10) = True Then
                            list.Add(dr(0))
                        End If
                    Case 1011
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 11) = True Then
                            list.Add(dr(0))
                        End If
                    Case 1012
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 12) = True Then
                            list.Add(dr(0))
                        End If
                    Case 1013
                        If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 13) = True Then
                            list.Add(dr(0))
                        End If
                    ' This Case is not a constant: it matches when IdAnoCurricular equals this
                    ' turma's Fk_Ano. Turmas of any other year match no Case and are left out.
                    Case CInt(dr(1))
                        ' For years 8, 10 and 13, turmas that also belong to certain levels are
                        ' kept out of the plain year list. They remain reachable through the
                        ' matching 1006–1013 codes.
                        Select Case IdAnoCurricular
                            Case 8
                                If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 8) = False _
                                  And servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 6) = False Then
                                    list.Add(dr(0))
                                End If
                            Case 10
                                If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 11) = False Then
                                    list.Add(dr(0))
                                End If
                            Case 13
                                If servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 12) = False _
                                    And servicoTurma.VerificaTurmaDoNivelEnsino(dr(0), 13) = False Then
                                    list.Add(dr(0))
                                End If
                            Case Else
                                list.Add(dr(0))
                        End Select
                End Select
            Next

            Dim ValoresTurmas As New List(Of DTOGenericoComboBoxListas)

            Dim ListaFiltrame1 As DataSet
            ' Only turma ID filters this query, because school and year already came from the
            ' turma query above. Grouping by Fk_Ano can still return one turma several times, and
            ' the duplicate check below absorbs that.
            ListaFiltrame1 = DB.Select(New SubSonic.Aggregate(Candidatura.Fk_AnoColumn, SubSonic.AggregateFunction.GroupBy),
                                       New SubSonic.Aggregate(Candidatura.Fk_TurmaColumn, "IDTurma", SubSonic.AggregateFunction.GroupBy),
                                       New SubSonic.Aggregate(Candidatura.Fk_EscolaColumn, SubSonic.AggregateFunction.GroupBy),
                                       New SubSonic.Aggregate(Candidatura.AnoLectivoColumn, SubSonic.AggregateFunction.GroupBy)) _
                                             .From(Candidatura.Schema) _
                                             .Where(Candidatura.Columns.Fk_Turma).In(list) _
                                             .OrderAsc(Candidatura.Columns.Fk_Ano) _
                                             .ExecuteDataSet()

            Dim list1 As New List(Of Integer)
            ' ciclo rapido
            For Each dr As DataRow In ListaFiltrame1.Tables(0).Rows
                Dim IDTurma As Integer = 0
                Dim NomeTurma As String = ""

                ' Names always come from the basic-education Turma, the same table the IDs were
                ' selected from. An ID with no record becomes 0 with "<Sem Turma>".
                Dim turma As New InovarDal.DALENSINOBASICO.Turma(CInt(dr("IDTurma")))
                If turma.IsNew = False Then
                    IDTurma = CInt(dr("IDTurma"))
                    NomeTurma = turma.Designacao
                Else
                    IDTurma = 0
                    NomeTurma = "<Sem Turma>"
                End If


                If list1.Contains(IDTurma) = False Then
                    ValoresTurmas.Add(New DTOGenericoComboBoxListas(IDTurma, NomeTurma))
                End If

                list1.Add(IDTurma)
            Next

            ValoresTurmas.Sort(New DALDTOsSASE.ComparadorDTOGenericoComboBoxListas)
            Return ValoresTurmas
        End Function

#End Region

    End Class
End Namespace
