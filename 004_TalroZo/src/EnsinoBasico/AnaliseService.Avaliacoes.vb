' Computes the share of positive grades in each of three grading periods and stores the results in
' chart tables. It also reads stored chart data back for one school year. DaAvaliacoesDoAno
' empties the storage tables and then works through each school year and each grade level (Fk_Ano)
' in the data that DadosAno returns. Within a level it goes through each subject and each
' coordinator, saving whole-number percentages at every step. Each save first looks up a matching
' record, so a key met again in the same run updates its row instead of adding one.
' DaAvaliacoesDoAnoLectivo reads a separate chart table and can narrow it to one school.
#Region " Imports "

Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Imports System.Security.AccessControl
Imports InovarDal.DALABASTECIMENTO
Imports InovarDal.DALALUNOS
Imports InovarDal.DALCONSOLIDACAODADOS
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALEXTERNAL
Imports InovarDal.DALGERALOUTRAS
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMAGENS
Imports InovarDal.DAVINCI
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.ADI
Imports TalroZo.ADI.DALDTOs

#End Region

Namespace EnsinoBasico

    Partial Public Class AnaliseService

#Region " Public Methods "


        ''' <summary>
        ''' Rebuilds the chart tables from scratch on every call. Fk_EscolaSelecionaParaGraficos is
        ''' only passed to DadosAno, and every percentage saved below comes from the rows that call
        ''' returns.
        ''' </summary>
        Public Sub DaAvaliacoesDoAno(ByVal PeriodoActivo As Integer, ByVal Fk_EscolaSelecionaParaGraficos As Integer)
            Dim lst As New List(Of DTOAnaliseDosAnos)

            ' Loads every school year record; each one drives one pass of the outer loop.
            Dim anos As AnoLectivoCollection = New AnoLectivoCollection().Load

            Dim DTListadeEscolas As DataTable = New CursosService().DaEscolasComDadosDeAvaliacao
            Dim ListadeEscolas = MilaLia.Core.Extensions.Data.DataTables.ToList(Of Integer)(DTListadeEscolas, "Pk_Escola")
            ' Empties five storage tables before any writes. After this, the lookups further down
            ' can only find rows written earlier in this same call.
            ' ArmazenamentoDadosPorAnalogoAgrupamento is emptied here but not written by this
            ' method.
            DB.Delete().From(ArmazenamentoDadosPorAnalogoEscolaAgrup.Schema).Execute()
            DB.Delete().From(ArmazenamentoDadosAnalogoAno.Schema).Execute()
            DB.Delete().From(ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Schema).Execute()
            DB.Delete().From(ArmazenamentoDadosAnalogoDisciplina.Schema).Execute()
            DB.Delete().From(ArmazenamentoDadosPorAnalogoAgrupamento.Schema).Execute()

            ' Loaded once outside the loops because the same coordinator list is used for every
            ' year and grade level.
            Dim coordenadores As CoordenadorEscolaAgrupamentoCollection = New CoordenadorEscolaAgrupamentoCollection().Load
            Dim utilService As New UtilService
            ' Sorts the collection by its Ano column so the years are processed in a fixed order.
            anos.Sort(InovarDal.DALIDENT.AnoLectivo.Columns.Ano, True)
            For Each Anolectivo As InovarDal.DALIDENT.AnoLectivo In anos
                ' The code below reads these columns from the returned table by name: Fk_Ano,
                ' Fk_Disciplina, Nota1P to Nota3P, and Nota1PPositiva to Nota3PPositiva. A DBNull
                ' in a Positiva column would make CBool throw.
                Dim dt As DataTable = DadosAno(Anolectivo.Ano, Fk_EscolaSelecionaParaGraficos)

                ' Lists the distinct grade levels present for this year, so each level gets
                ' exactly one pass.
                Dim lstAnos As List(Of Integer) = MilaLia.Core.Extensions.Data.DataTables.Distinct(Of Integer)(dt, "Fk_Ano")

                For Each fkAno As Integer In lstAnos
                    ' Rows for one grade level. The subject loop and the coordinator loop both
                    ' reuse this set.
                    Dim rows() As DataRow = dt.Select(Turma.Columns.Fk_Ano & " = " & fkAno)
                    ' Each denominator counts the rows whose grade field for that period is not
                    ' empty.
                    Dim totnota1 As Integer = dt.Select(Turma.Columns.Fk_Ano & " = " & fkAno & " AND Nota1P <> ''").Count
                    Dim totnota2 As Integer = dt.Select(Turma.Columns.Fk_Ano & " = " & fkAno & " AND Nota2P <> ''").Count
                    Dim totnota3 As Integer = dt.Select(Turma.Columns.Fk_Ano & " = " & fkAno & " AND Nota3P <> ''").Count
                    ' A level with no grade in any period is skipped entirely, so no record is
                    ' saved for it.
                    If totnota1 + totnota2 + totnota3 = 0 Then Continue For

                    ' The numerator counts flagged rows across the whole level, not only rows that
                    ' have a grade in that period.
                    Dim valorNota1PPos As Integer = rows.Where(Function(r) CBool(r("Nota1PPositiva"))).Count
                    ' The / operator gives a Double, and assigning it to Integer rounds to the
                    ' nearest value with ties going to even. For example, 2 positives of 3 gives
                    ' 200/3 = 66.67, stored as 67. 1 of 8 gives 12.5, stored as 12.
                    Dim pnota1 As Integer = If(totnota1 = 0, 0, (valorNota1PPos * 100) / totnota1)
                    Dim valorNota2PPos As Integer = rows.Where(Function(r) CBool(r("Nota2PPositiva"))).Count
                    Dim pnota2 As Integer = If(totnota2 = 0, 0, (valorNota2PPos * 100) / totnota2)
                    Dim valorNota3PPos As Integer = rows.Where(Function(r) CBool(r("Nota3PPositiva"))).Count
                    Dim pnota3 As Integer = If(totnota3 = 0, 0, (valorNota3PPos * 100) / totnota3)
                    If totnota1 = 0 Then pnota1 = 0
                    If totnota2 = 0 Then pnota2 = 0
                    If totnota3 = 0 Then pnota3 = 0



                    ' Looks up the record for this grade level and school year. It returns Nothing
                    ' when no such row exists yet.
                    Dim valAnoPorGrafico As ArmazenamentoDadosAnalogoAno = DB.Select.From(ArmazenamentoDadosAnalogoAno.Schema).
                        Where(ArmazenamentoDadosAnalogoAno.Columns.Fk_Ano).IsEqualTo(fkAno).And(ArmazenamentoDadosAnalogoAno.Columns.AnoLectivo).IsEqualTo(Anolectivo.Ano).
                        ExecuteSingle(Of ArmazenamentoDadosAnalogoAno)

                    If valAnoPorGrafico Is Nothing Then
                        valAnoPorGrafico = New ArmazenamentoDadosAnalogoAno
                    End If
                    valAnoPorGrafico.AnoLectivo = Anolectivo.Ano
                    valAnoPorGrafico.Fk_Ano = fkAno
                    ' A period value is written only when that period has grades. Otherwise the
                    ' field keeps whatever the record already held, which for a new record is its
                    ' default.
                    If totnota1 <> 0 Then valAnoPorGrafico.Valor1P = pnota1
                    If totnota2 <> 0 Then valAnoPorGrafico.Valor2P = pnota2
                    If totnota3 <> 0 Then valAnoPorGrafico.Valor3P = pnota3
                    valAnoPorGrafico.Save()

                    ' Distinct subject ids among this grade level's rows.
                    Dim linq = (From x As DataRow In rows
                                Select CInt(x(MatrizCurricular.Columns.Fk_Disciplina))).Distinct
                    For Each FkDisciplina As Integer In linq
                        ' The cell comes back as Object, so the comparison is late-bound.
                        Dim rowsDisc As IEnumerable(Of DataRow) = rows.Where(Function(r) r("Fk_Disciplina") = FkDisciplina)
                        ' ToString turns DBNull into an empty string, so a missing grade counts
                        ' the same as an empty one.
                        Dim totnota1Disc As Integer = rowsDisc.Where(Function(r) r("Nota1P").ToString() <> "").Count
                        Dim totnota2Disc As Integer = rowsDisc.Where(Function(r) r("Nota2P").ToString() <> "").Count
                        Dim totnota3Disc As Integer = rowsDisc.Where(Function(r) r("Nota3P").ToString() <> "").Count

                        ' Subjects with no grade in any period are skipped and get no record.
                        If totnota1Disc + totnota2Disc + totnota3Disc = 0 Then Continue For

                        Dim valorNota1PPosDisc As Integer = rowsDisc.Where(Function(r) CBool(r("Nota1PPositiva"))).Count
                        Dim valorNota2PPosDisc As Integer = rowsDisc.Where(Function(r) CBool(r("Nota2PPositiva"))).Count
                        Dim valorNota3PPosDisc As Integer = rowsDisc.Where(Function(r) CBool(r("Nota3PPositiva"))).Count
                        Dim pnota1Disc As Integer = If(totnota1Disc = 0, 0, (valorNota1PPosDisc * 100) / totnota1Disc)
                        Dim pnota2Disc As Integer = If(totnota2Disc = 0, 0, (valorNota2PPosDisc * 100) / totnota2Disc)
                        Dim pnota3Disc As Integer = If(totnota3Disc = 0, 0, (valorNota3PPosDisc * 100) / totnota3Disc)

                        Dim valPorGraficoDisciplina As ArmazenamentoDadosAnalogoDisciplina =
                            DB.Select.From(ArmazenamentoDadosAnalogoDisciplina.Schema).
                                Where(ArmazenamentoDadosAnalogoDisciplina.Columns.Fk_Ano).IsEqualTo(fkAno).
                                And(ArmazenamentoDadosAnalogoDisciplina.Columns.AnoLectivo).IsEqualTo(Anolectivo.Ano).
                                And(ArmazenamentoDadosAnalogoDisciplina.Columns.Fk_Disciplina).IsEqualTo(FkDisciplina).
                            ExecuteSingle(Of ArmazenamentoDadosAnalogoDisciplina)

                        If valPorGraficoDisciplina Is Nothing Then valPorGraficoDisciplina = New ArmazenamentoDadosAnalogoDisciplina

                        If totnota1Disc = 0 Then pnota1Disc = 0
                        If totnota2Disc = 0 Then pnota2Disc = 0
                        If totnota3Disc = 0 Then pnota3Disc = 0

                        valPorGraficoDisciplina.AnoLectivo = Anolectivo.Ano
                        valPorGraficoDisciplina.Fk_Ano = fkAno
                        ' Unlike the grade-level record, all three values are always written here,
                        ' so a period with no grades is stored as 0.
                        valPorGraficoDisciplina.Valor1P = pnota1Disc
                        valPorGraficoDisciplina.Valor2P = pnota2Disc
                        valPorGraficoDisciplina.Valor3P = pnota3Disc
                        valPorGraficoDisciplina.Fk_Disciplina = FkDisciplina
                        valPorGraficoDisciplina.Save()
                    Next


                    ' Repeats the grade-level and per-subject figures once for every coordinator,
                    ' tagging each saved row with that coordinator's key.
                    For Each coordenador In coordenadores
                        ' This selection depends only on fkAno. Every coordinator therefore gets
                        ' the same percentages, and only the Fk_Escola value differs between the
                        ' saved rows.
                        Dim rowsCoord() As DataRow = dt.Select(Turma.Columns.Fk_Ano & " = " & fkAno)
                        Dim totnota1Depart As Integer = rowsCoord.Where(Function(r) r("Nota1P").ToString() <> "").Count
                        Dim totnota2Depart As Integer = rowsCoord.Where(Function(r) r("Nota2P").ToString() <> "").Count
                        Dim totnota3Depart As Integer = rowsCoord.Where(Function(r) r("Nota3P").ToString() <> "").Count

                        ' A level with no grades stops the work for this coordinator, including
                        ' its subject breakdown below.
                        If totnota1Depart + totnota2Depart + totnota3Depart = 0 Then Continue For

                        Dim valorNota1PPosDepart As Integer = rowsCoord.Where(Function(r) CBool(r("Nota1PPositiva"))).Count
                        Dim valorNota2PPosDepart As Integer = rowsCoord.Where(Function(r) CBool(r("Nota2PPositiva"))).Count
                        Dim valorNota3PPosDepart As Integer = rowsCoord.Where(Function(r) CBool(r("Nota3PPositiva"))).Count

                        Dim pnota1Depart As Integer = If(totnota1Depart = 0, 0, (valorNota1PPosDepart * 100) / totnota1Depart)
                        Dim pnota2Depart As Integer = If(totnota2Depart = 0, 0, (valorNota2PPosDepart * 100) / totnota2Depart)
                        Dim pnota3Depart As Integer = If(totnota3Depart = 0, 0, (valorNota3PPosDepart * 100) / totnota3Depart)


                        If totnota1Depart = 0 Then pnota1Depart = 0
                        If totnota2Depart = 0 Then pnota2Depart = 0
                        If totnota3Depart = 0 Then pnota3Depart = 0

                        ' Looks up an existing record to update. When none is found, the next step
                        ' creates one.
                        Dim valAnoGraficoInterno As ArmazenamentoDadosPorAnalogoEscolaAgrup = DB.Select.From(ArmazenamentoDadosPorAnalogoEscolaAgrup.Schema).
                            Where(ArmazenamentoDadosPorAnalogoEscolaAgrup.Columns.Fk_Ano).IsEqualTo(fkAno).
                            And(ArmazenamentoDadosPorAnalogoEscolaAgrup.Columns.Fk_Ano).IsEqualTo(Anolectivo.Ano).
                        ExecuteSingle(Of ArmazenamentoDadosPorAnalogoEscolaAgrup)


                        If valAnoGraficoInterno Is Nothing Then valAnoGraficoInterno = New ArmazenamentoDadosPorAnalogoEscolaAgrup

                        valAnoGraficoInterno.AnoLectivo = Anolectivo.Ano
                        valAnoGraficoInterno.Fk_Ano = fkAno
                        valAnoGraficoInterno.Valor1P = pnota1Depart
                        valAnoGraficoInterno.Valor2P = pnota2Depart
                        valAnoGraficoInterno.Valor3P = pnota3Depart
                        ' Fk_Escola receives the coordinator record's primary key.
                        valAnoGraficoInterno.Fk_Escola = coordenador.Pk_CoordenadorEscolaAgrupamento
                        valAnoGraficoInterno.Save()

                        ' Subject ids come from rows, which holds the same rows as rowsCoord.
                        Dim linqDisci = (From x As DataRow In rows
                                Select CInt(x(MatrizCurricular.Columns.Fk_Disciplina))).Distinct
                        For Each FkDisciplinaDep As Integer In linqDisci
                            ' Narrows this coordinator's rows to one subject, again with a
                            ' late-bound comparison of the cell value.
                            Dim rowsCoordDisciplina As IEnumerable(Of DataRow) = rowsCoord.Where(Function(r) r("Fk_Disciplina") = FkDisciplinaDep)
                            Dim totnota1DisciplinaDep As Integer = rowsCoordDisciplina.Where(Function(r) r("Nota1P").ToString() <> "").Count
                            Dim totnota2DisciplinaDep As Integer = rowsCoordDisciplina.Where(Function(r) r("Nota2P").ToString() <> "").Count
                            Dim totnota3DisciplinaDep As Integer = rowsCoordDisciplina.Where(Function(r) r("Nota3P").ToString() <> "").Count

                            ' A subject without grades in any period gets no row for this
                            ' coordinator.
                            If totnota1DisciplinaDep + totnota2DisciplinaDep + totnota3DisciplinaDep = 0 Then Continue For

                            Dim valorNota1PPosDepartDisciplina As Integer = rowsCoordDisciplina.Where(Function(r) CBool(r("Nota1PPositiva"))).Count
                            Dim valorNota2PPosDepartDisciplina As Integer = rowsCoordDisciplina.Where(Function(r) CBool(r("Nota2PPositiva"))).Count
                            Dim valorNota3PPosDepartDisciplina As Integer = rowsCoordDisciplina.Where(Function(r) CBool(r("Nota3PPositiva"))).Count

                            Dim pnota1DepartDisciplina As Integer = If(totnota1DisciplinaDep = 0, 0, (valorNota1PPosDepartDisciplina * 100) / totnota1DisciplinaDep)
                            Dim pnota2DepartDisciplina As Integer = If(totnota2DisciplinaDep = 0, 0, (valorNota2PPosDepartDisciplina * 100) / totnota2DisciplinaDep)
                            Dim pnota3DepartDisciplina As Integer = If(totnota3DisciplinaDep = 0, 0, (valorNota3PPosDepartDisciplina * 100) / totnota3DisciplinaDep)


                            If totnota1DisciplinaDep = 0 Then pnota1DepartDisciplina = 0
                            If totnota2DisciplinaDep = 0 Then pnota2DepartDisciplina = 0
                            If totnota3DisciplinaDep = 0 Then pnota3DepartDisciplina = 0

                            ' Looks up by grade level, school year, subject and coordinator key,
                            ' so each coordinator keeps its own per-subject row.
                            Dim valDepartDisciplina As ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup = DB.Select.From(ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Schema).
                                Where(ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Columns.Fk_Ano).IsEqualTo(fkAno).
                                And(ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Columns.AnoLectivo).IsEqualTo(Anolectivo.Ano).
                                And(ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Columns.Fk_Disciplina).IsEqualTo(FkDisciplinaDep).
                                And(ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Columns.Fk_Escola).IsEqualTo(coordenador.Pk_CoordenadorEscolaAgrupamento).
                            ExecuteSingle(Of ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup)


                            If valDepartDisciplina Is Nothing Then valDepartDisciplina = New ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup

                            valDepartDisciplina.AnoLectivo = Anolectivo.Ano
                            valDepartDisciplina.Fk_Ano = fkAno
                            valDepartDisciplina.Valor1P = pnota1DepartDisciplina
                            valDepartDisciplina.Valor2P = pnota2DepartDisciplina
                            valDepartDisciplina.Valor3P = pnota3DepartDisciplina
                            valDepartDisciplina.Fk_Disciplina = FkDisciplinaDep
                            valDepartDisciplina.Fk_Escola = coordenador.Pk_CoordenadorEscolaAgrupamento
                            ' Every period value is written unconditionally, so a period with no
                            ' grades is stored as 0.
                            valDepartDisciplina.Save()
                        Next
                    Next
                Next
            Next

        End Sub

        ''' <summary>
        ''' Returns the stored chart rows for one school year from
        ''' ArmazenamentoDadosAvaliacoesGrafico. That table is not among those DaAvaliacoesDoAno
        ''' rebuilds. The result is the first table of the executed DataSet.
        ''' </summary>
        Public Function DaAvaliacoesDoAnoLectivo(ByVal AnoLectivo As Integer, ByVal Fk_Escola As Integer) As DataTable
            Dim q As SqlQuery = DB.Select.From(ArmazenamentoDadosAvaliacoesGrafico.Schema).
                Where(ArmazenamentoDadosAvaliacoesGrafico.Columns.AnoLectivo).IsEqualTo(AnoLectivo)
            ' Passing -1 as Fk_Escola drops the school filter and returns rows for all schools in
            ' that year.
            If Fk_Escola <> -1 Then q.And(ArmazenamentoDadosAvaliacoesGrafico.Columns.Fk_Escola).IsEqualTo(Fk_Escola)

            Return q.ExecuteDataSet.Tables(0)
        End Function

#End Region

    End Class

End Namespace
