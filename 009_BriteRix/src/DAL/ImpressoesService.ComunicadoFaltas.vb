' Builds the absence report table for one student enrollment over a date range, with one row per
' subject and optional extra rows. Absences come from a single SQL query whose rows are grouped in
' memory by subject name, and a " - F. Técnica" suffix is added to that name before any grouping.
' Optional parts, each switched by a flag, add per-module detail rows from ServicoFaltas,
' recovered-absence totals from ServicoEstatutoAluno, and rows from ApoiosService. The subject
' name, suffix included, is the key that links the SQL rows, the module dictionary and the report
' rows, so all of them must build it the same way.
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
    Partial Public Class ImpressoesService


#Region "Comunicado Apoios"

        ''' <summary>
        ''' Returns rows in this order: each subject in name order, each followed by its module rows
        ''' when SeparaPorModulos is set; then subjects that have only recovered absences; then
        ''' subjects from ApoiosService. Columns are Disciplina, TotalFaltas, FaltasInjustificadas,
        ''' DiasFaltas and FaltasRecuperaTotal.
        ''' </summary>
        Function ImprimirComunicadoFaltasAluno(IDAluno As Integer, IDMatricula As Integer, DataInicio As DateTime, DataFim As DateTime, IncluirFaltasRecupera As Boolean, IncluirDiscApoio As Boolean, SeparaPorModulos As Boolean) As DataTable
            Dim dtlista As New DataTable
            Dim ds As New DataSet

            dtlista.Columns.Add("Disciplina", GetType(System.String))
            dtlista.Columns.Add("TotalFaltas", GetType(System.Int32))
            dtlista.Columns.Add("FaltasInjustificadas", GetType(System.Int32))
            dtlista.Columns.Add("DiasFaltas", GetType(System.String))
            dtlista.Columns.Add("FaltasRecuperaTotal", GetType(System.Int32))
            dtlista.AcceptChanges()
            Dim SQLFaltas As String, DisciplinaNome As String
            ' Selects one row per absence time record, with its date, type letter, subject name
            ' and the curriculum ids used later: component, option group, curriculum matrix, class
            ' and subject.
            SQLFaltas = DB.Select(LinhaMatriculaFaltum.Columns.DataFalta & " AS Data",
                                    TipoFaltum.Columns.Letra & " AS Falta",
                                    Disciplina.Columns.NomeExtenso & " AS Disciplina",
                                    TempoTipoFaltum.Columns.Pk_TempoTipoFalta & " AS IDTempo",
                                    MatrizCurricular.Columns.Fk_ComponenteFormacao & " AS IDComponenteFormacao",
                                    MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " AS IDGrupoOpcaoDisciplinar",
                                    MatrizCurricular.Columns.Pk_MatrizCurricular,
                                        OfertaCurricular.Fk_TurmaColumn.QualifiedName, MatrizCurricular.Columns.Fk_Disciplina).From(LinhaMatriculaFaltum.Schema).InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaFaltum.Fk_LinhaMatriculaColumn).InnerJoin(TempoTipoFaltum.Fk_LinhaMatriculaFaltaColumn, LinhaMatriculaFaltum.Pk_LinhaMatriculaFaltaColumn).InnerJoin(TipoFaltum.Pk_TipoFaltaColumn, TempoTipoFaltum.Fk_TipoFaltaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement()
            ' IDMatricula is an Integer, so it is concatenated straight into the SQL; DataInicio
            ' and DataFim pass through .Date, so any time part of the inputs is dropped before the
            ' range test.
            SQLFaltas += "WHERE (" & LinhaMatricula.Columns.Fk_Matricula & " = " & IDMatricula & ") AND (" & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5) AND " & UtilService.SQLIsBetween(LinhaMatriculaFaltum.Columns.DataFalta, DataInicio.Date, DataFim.Date) & " "
            ' Every selected column is grouped, so duplicate joined rows collapse. Because the
            ' time record id is part of the group, each remaining row is one absence time, and the
            ' counts below count these rows.
            SQLFaltas += "GROUP BY " & LinhaMatriculaFaltum.Columns.DataFalta & ", " & TipoFaltum.Columns.Letra & ", " & Disciplina.Columns.NomeExtenso & ", " & TempoTipoFaltum.Columns.Pk_TempoTipoFalta & ", " & MatrizCurricular.Columns.Fk_ComponenteFormacao & ", " & MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar
            SQLFaltas += ", " & MatrizCurricular.Columns.Pk_MatrizCurricular & ", " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & ", " & MatrizCurricular.Columns.Fk_Disciplina & " "
            SQLFaltas += "ORDER BY " & LinhaMatriculaFaltum.Columns.DataFalta & " "
            ds = (ServicoUtil.GetDataSet(SubSonic.DataService.GetInstance("SubSonicProvider").DefaultConnectionString, SQLFaltas))

            'Faltas para recupear serão separadas por disciplina
            Dim MatrizesRecupera As New List(Of Integer)
            ' When IncluirFaltasRecupera is False this table stays empty and has no columns; every
            ' Select on it below is guarded by the same flag.
            Dim FaltasRecuperaTotal As DataTable = New DataTable()
            If IncluirFaltasRecupera Then
                FaltasRecuperaTotal = ServicoEstatutoAluno.GetDataTableTotalFaltasRecuperadas(IDMatricula, DataInicio, DataFim)
            End If

            'Dicionário responsável por trazer as faltas detalhadas por disciplina
            Dim DadosModulosLimiteFaltas As New Dictionary(Of String, List(Of DTOFaltasAlunoDisciplinaDiscriminado))

            'Irá trazer as faltas separando por disciplina (módulos)
            For Each drFaltas As DataRow In ds.Tables(0).Rows
                DisciplinaNome = CStr(drFaltas("Disciplina"))

                ' The suffix is added only when the component id equals 14 and an option group is
                ' present; the same rule appears again for recovered-only rows further down.
                If Not drFaltas("IDComponenteFormacao") Is DBNull.Value AndAlso CInt(drFaltas("IDComponenteFormacao")) = 14 And Not drFaltas("IDGrupoOpcaoDisciplinar") Is DBNull.Value Then
                    DisciplinaNome += " - F. Técnica"
                End If

                ' The suffixed name is written back into the row, so the DefaultView, the Select
                ' filters and the dictionary keys below all see the same name.
                drFaltas("Disciplina") = DisciplinaNome

                If SeparaPorModulos Then
                    ' The module detail is fetched once per suffixed name, using the class,
                    ' subject and component of the first row that carries that name; later rows
                    ' with the same name do not trigger another fetch.
                    If Not DadosModulosLimiteFaltas.ContainsKey(DisciplinaNome) Then
                        'Traz as disciplinas separadas em diferentes módulos(Cód. disc) de uma mesma disciplina.
                        Dim idTurma = DataRows.Try(drFaltas, "FK_Turma", 0)
                        Dim idDisciplina = DataRows.Try(drFaltas, "FK_Disciplina", 0)
                        Dim idComponenteFormacao = DataRows.Try(drFaltas, "IDComponenteFormacao", 0)
                        DadosModulosLimiteFaltas.Add(DisciplinaNome, ServicoFaltas.DaListaFaltasAlunoDisciplinaDiscriminado(1, idTurma, {IDMatricula}.ToList(), idDisciplina, DataInicio, DataFim, True, idComponenteFormacao, True))
                    End If
                End If
            Next 'For Each drFaltas

            'Irá buscar apenas a descrição das disciplinas, e assim gerar a coluna disciplina do comunicado
            Dim lstDisciplinas As New List(Of String)
            ' Sorting the view by name and skipping names already collected gives lstDisciplinas
            ' as a distinct list in alphabetical order.
            Dim DVFaltas As DataView = ds.Tables(0).DefaultView
            DVFaltas.Sort = "Disciplina"
            For Each drvFaltas As DataRowView In DVFaltas
                If Not lstDisciplinas.Contains(CStr(drvFaltas("Disciplina"))) Then
                    lstDisciplinas.Add(CStr(drvFaltas("Disciplina")))
                End If
            Next

            'Percorre todas disciplinas encontradas para saber o total de faltas necessário para cada uma e recuperadas
            For j As Integer = 0 To lstDisciplinas.Count - 1
                ' Replace doubles single quotes so the filter expression stays valid; for example
                ' A'B becomes 'A''B'. If a subject has 3 rows and one has Falta = 'I', TotalFaltas
                ' is 3 and FaltasInjustificadas is 1.
                Dim TotalFaltasJunto As Integer = ds.Tables(0).Select("Disciplina = '" & lstDisciplinas(j).Replace("'", "''") & "'").Length
                Dim FaltasInjustificadas As Integer = ds.Tables(0).Select("Disciplina = '" & lstDisciplinas(j).Replace("'", "''") & "' AND Falta = 'I'").Length

                Dim FaltasRecupera As Integer = 0
                Dim DiasFaltas As String = ""
                If IncluirFaltasRecupera Then
                    Dim drsFaltas() As DataRow = ds.Tables(0).Select("Disciplina = '" & lstDisciplinas(j).Replace("'", "''") & "'")
                    If drsFaltas.Count > 0 Then
                        ' Recovered absences are matched on the curriculum matrix of the subject's
                        ' first row, with 0 passed as the fallback. That matrix is recorded in
                        ' MatrizesRecupera so that the block after the loop can skip it.
                        Dim MatrizCurricular As Integer = DataRows.Try(drsFaltas(0), "PK_MatrizCurricular", 0)
                        MatrizesRecupera.Add(MatrizCurricular)
                        For Each drFaltasRecupera As DataRow In FaltasRecuperaTotal.Select("IDMatriz = " & MatrizCurricular & " AND IDMatricula = " & IDMatricula & "")
                            FaltasRecupera += DataRows.Try(drFaltasRecupera, "TotalFaltas", 0)
                        Next
                    End If
                End If
                ' DiasFaltas joins each absence as date[letter], separated by " ; ", and is filled
                ' only without module split. With the split, the subject row carries an empty
                ' string and the dates appear on the module rows instead.
                If Not SeparaPorModulos Then
                    'Traz detalhe das faltas apenas se não houver divisão por disciplina/modulo
                    For Each drFaltas In ds.Tables(0).Select("Disciplina = '" & lstDisciplinas(j).Replace("'", "''") & "'")
                        If Trim(DiasFaltas) = "" Then
                            DiasFaltas = CStr(drFaltas("Data")) & "[" & CStr(drFaltas("Falta")) & "]"
                        Else
                            DiasFaltas &= " ; " & CStr(drFaltas("Data")) & "[" & CStr(drFaltas("Falta")) & "]"
                        End If
                    Next
                End If
                'Inclui a linha de disciplina no comunicado
                dtlista.Rows.Add(lstDisciplinas(j), TotalFaltasJunto, FaltasInjustificadas, DiasFaltas, FaltasRecupera)
                dtlista.AcceptChanges()

                '----------------------------------------------------------------------------------------
                'Inclui as faltas em cada um dos módulos da disciplina, em linhas separadas
                '----------------------------------------------------------------------------------------
                If SeparaPorModulos AndAlso DadosModulosLimiteFaltas.ContainsKey(lstDisciplinas(j)) Then
                    ' Module codes are taken from the detail list fetched for this subject name;
                    ' each distinct code produces one indented row after the subject row.
                    Dim lstCodModulos As List(Of Integer) = (From it In DadosModulosLimiteFaltas(lstDisciplinas(j))
                                                             Select CInt(it.Codigo_Modulo) Distinct).ToList()
                    For i As Integer = 0 To lstCodModulos.Count - 1
                        Dim CodModulo As Integer = lstCodModulos(i)
                        Dim DiasFaltasModulo As String = ""
                        Dim DescricaoModulo As String = ""
                        Dim CodigoModulo As String = ""

                        'IRá buscar apenas a descrição do modulo daquela disciplina
                        For Each dFaltas As DTOFaltasAlunoDisciplinaDiscriminado In (From it In DadosModulosLimiteFaltas(lstDisciplinas(j))
                                                                                     Where it.Codigo_Modulo = CodModulo
                                                                                     Order By it.Data_Falta)
                            ' Description and code are overwritten on every pass, so the row keeps
                            ' the values of the latest absence by date.
                            DescricaoModulo = dFaltas.Descricao_Modulo
                            CodigoModulo = dFaltas.Codigo_Modulo
                            If Trim(DiasFaltasModulo) = "" Then
                                DiasFaltasModulo = dFaltas.Data_Falta & "[" & dFaltas.Abreviatura_Falta & "]"
                            Else
                                DiasFaltasModulo &= " ; " & dFaltas.Data_Falta & "[" & dFaltas.Abreviatura_Falta & "]"
                            End If

                        Next

                        ' The module counts are taken from the ServicoFaltas detail list, not from
                        ' the SQL rows used for the subject row.
                        Dim totalFaltasModulo As Integer = (From it In DadosModulosLimiteFaltas(lstDisciplinas(j))
                                                            Where it.Codigo_Modulo = CodModulo
                                                            Select it).Count

                        'O restante apenas filtra as faltas do modulo em questão e inclui no comunicado
                        Dim FaltasInjsModulo As Integer = (From it In DadosModulosLimiteFaltas(lstDisciplinas(j))
                                                           Where it.Codigo_Modulo = CodModulo And it.Abreviatura_Falta = "I"
                                                           Select it).Count
                        ' Module rows are indented with three spaces, labelled code » description,
                        ' and carry 0 recovered absences.
                        dtlista.Rows.Add("   " & CodigoModulo & " » " & DescricaoModulo & "", totalFaltasModulo, FaltasInjsModulo, DiasFaltasModulo, 0)
                        dtlista.AcceptChanges()
                    Next
                    '----------------------------------------------------------------------------------------
                    'Fim Detalhes faltas em linhas separadas
                    '----------------------------------------------------------------------------------------

                End If


            Next

            If IncluirFaltasRecupera Then
                If FaltasRecuperaTotal.Rows.Count > 0 Then
                    ' Matrices that have recovered absences but no absences in the period get
                    ' their own rows, with zero totals, also when no subject had absences.
                    Dim drsFaltasRec() As DataRow = FaltasRecuperaTotal.Select("IDMatricula = " & IDMatricula & " AND IDMatriz NOT IN " & UtilService.BuildIN(MatrizesRecupera, "") & "")
                    Dim MatrizesRestantes As New List(Of Integer)
                    If drsFaltasRec.Count > 0 Then
                        MatrizesRestantes = DataTables.Distinct(drsFaltasRec, "IDMatriz").ToList()
                    End If
                    For k As Integer = 0 To MatrizesRestantes.Count - 1
                        Dim FaltasRecupera As Integer = 0
                        Dim Disciplina As String = ""
                        ' All rows of one matrix are summed, and the name is taken from the first
                        ' row that gives a non-blank one.
                        For Each drFaltasRecupera As DataRow In FaltasRecuperaTotal.Select("IDMatricula = " & IDMatricula & " AND IDMatriz = " & MatrizesRestantes(k) & "")
                            If Trim(Disciplina) = "" Then
                                Disciplina = DataRows.Try(Of String)(drFaltasRecupera, "Disciplina", "")
                                ' Here a missing option group reads as 0 and does not get the
                                ' suffix, which matches the DBNull test used for the SQL rows.
                                If DataRows.Try(drFaltasRecupera, "IDComponenteFormacao", 0) = 14 And Not DataRows.Try(drFaltasRecupera, "IDGrupoOpcaoDisciplinar", 0) = 0 Then
                                    Disciplina &= " - F. Técnica"
                                End If
                            End If
                            FaltasRecupera += DataRows.Try(drFaltasRecupera, "TotalFaltas", 0)
                        Next
                        ' A matrix whose recovered totals add up to 0 produces no row.
                        If Not FaltasRecupera = 0 Then
                            dtlista.Rows.Add(Disciplina, 0, 0, "", FaltasRecupera)
                            dtlista.AcceptChanges()
                        End If
                    Next
                End If
            End If
            If IncluirDiscApoio Then
                Dim Apoioservico = New ApoiosService()
                Dim DadosDisciplinas = Apoioservico.GetTotaisFaltasApoios(IDAluno, DataInicio, DataFim)
                Dim DiasFaltasAp As String
                For Each item In DadosDisciplinas
                    Dim FaltasDiscPorModulo = Apoioservico.GetFaltasApoioAlunoDisciplinaDiscriminado(IDAluno, item.IDDisciplina, item._GrupoFaltaApoio, DataInicio, DataFim)
                    DiasFaltasAp = ""
                    ' The total is the sum of the four counters FaltaD, FaltaI, FaltaJ and FaltaM;
                    ' for example 1, 2, 0 and 0 give 3, while the unjustified column takes FaltaI
                    ' alone.
                    Dim TTotalFaltas As Integer = item.FaltaD + item.FaltaI + item.FaltaJ + item.FaltaM
                    For Each drFaltasAp In FaltasDiscPorModulo
                        If Trim(DiasFaltasAp) = "" Then
                            DiasFaltasAp = drFaltasAp.Data_Falta & "[" & drFaltasAp.Abreviatura_Falta & "]"
                        Else
                            DiasFaltasAp &= " ; " & drFaltasAp.Data_Falta & "[" & drFaltasAp.Abreviatura_Falta & "]"
                        End If
                    Next
                    ' A subject from ApoiosService gets a row only when its detail list gave at
                    ' least one date, whatever its counters say.
                    If Not DiasFaltasAp = "" Then
                        dtlista.Rows.Add(item.Disciplina, TTotalFaltas, item.FaltaI, DiasFaltasAp, 0)
                        dtlista.AcceptChanges()
                    End If
                Next
            End If
            Return dtlista
        End Function

#End Region

    End Class
End Namespace
