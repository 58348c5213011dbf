' Builds one exportable report document with a page per distinct class (turma), where each subject
' contributes four kinds of rows: module numbers, planned hours, hours taught per shift, and the
' deviation between planned and taught. Each row is a Formula object whose numbered "ModuloN"
' properties are filled through the property map taken from Formula, so each module lands in its
' own column. Per-row totals are then summed back out of those same properties.
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports MilaLia.Reporting
Imports TalroZo.EnsinoBasico.Vocacional

Namespace EnsinoBasico.Impressao
    Partial Public Class EB175


        Function Listar(data As Input) As Byte()

            Dim _os As New TalroZo.EnsinoBasico.Vocacional.CursoService
            Dim _ss As New SumarioService.Contagem
            Dim _ts As New TurmaService
            Dim _us As New UtilService

            ' _map is keyed by Formula property name and is used both to write cells (SetValue)
            ' and to read them back for totals (GetValue), so the key text must match the
            ' "Modulo{n}" pattern built below.
            Dim _map = New Relatorios.Alunos.EB175.Formula().ExtractProps
            ' The largest number found in the property names is how many module columns a row has;
            ' for example, properties up to Modulo12 give 12.
            Dim _maxModulos = _map.Select(Function(x) x.Key.ExtractDigits).GetMax

            Dim book As New Telerik.Reporting.ReportBook
            For Each _tid In data.TurmasId.Distinct

                Dim _ano = _ts.Get_AnoLectivo(_tid)
                Dim _report As New Relatorios.Alunos.EB175(New Relatorios.Alunos.EB175.Construtor With
                                         {.IDRelatorio = data.Id,
                                          .AnoLetivo = _ano.AnoLectivoX,
                                           .NomeTurma = _ts.DaNomeTurmaComAno(_tid)})

                ' Rows for every subject of this class pile up here and become the single data
                ' source of the class's page.
                Dim _list As New List(Of Relatorios.Alunos.EB175.Formula)
                For Each daDisciplina In _ts.ListarDisciplinasDaTurma(_tid)
                    ' The shift count decides how many "Dadas" rows the subject gets.
                    Dim _numeroMaximoTurnos = _ts.DaNumeroMaximoTurnosPelaOfertaCurricular(daDisciplina.PK_OfertaCurricular)

                    Dim _mods = _os.ListarModulosDaMatriz(daDisciplina.PK_Disciplina, _tid, daDisciplina.PK_GrupoOpcaoDisciplinar, True)


                    Dim _itemMod As New Relatorios.Alunos.EB175.Formula With {.Descricao = "Módulo", .Disciplina = daDisciplina.Disciplina}
                    Dim _itemPrev As New Relatorios.Alunos.EB175.Formula With {.Descricao = "Previstas", .Disciplina = daDisciplina.Disciplina}
                    Dim _itemDadas As New List(Of Relatorios.Alunos.EB175.Formula)
                    Dim _itemDesvio As New Relatorios.Alunos.EB175.Formula With {.Descricao = "Desvio", .Disciplina = daDisciplina.Disciplina}

                    ' Modules are placed by position: the first module goes to Modulo1, the second
                    ' to Modulo2, and so on.
                    For index = 0 To _mods.Count - 1

                        ' Modules beyond the available columns are dropped from the row, not
                        ' wrapped onto another line.
                        If index + 1 > _maxModulos Then Exit For

                        Dim _mapIndex = "Modulo{0}".FormatWith(index + 1)

                        Dim _modulo = _mods(index)

                        ' Planned hours are the sum of the module's distribution loads; zero shows
                        ' as a blank cell.
                        Dim _chPrev = _modulo.Distribuicao.Sum(Function(x) x.CargaHoraria)

                        Dim _dadasValues As New List(Of Double)

                        _map(_mapIndex).SetValue(_itemMod, _modulo.NumeroParaMostrar)
                        _map(_mapIndex).SetValue(_itemPrev, If(_chPrev = 0, "", CStr(Math.Round(_chPrev, 2))))

                        ' Shifts are numbered from 1, and index i - 1 picks the matching "Dadas"
                        ' row.
                        For i = 1 To _numeroMaximoTurnos
                            Dim _textDescr = "Dadas"
                            ' The "(T1)", "(T2)" suffix is added only when the subject has more
                            ' than one shift, so a single-shift subject shows a plain "Dadas".
                            If _numeroMaximoTurnos > 1 Then
                                _textDescr &= " (T{0})".FormatWith(i)
                            End If

                            ' Shift rows are created during the first module pass, so a subject
                            ' with no modules gets no "Dadas" rows at all.
                            If _itemDadas.Count < i Then
                                _itemDadas.Add(New Relatorios.Alunos.EB175.Formula With {.Descricao = _textDescr, .Disciplina = daDisciplina.Disciplina})
                            End If


                            Dim _chservido = _ss.GetCountHorasLecionadas(_modulo.Pk_MatrizModuloVocacional, _tid, i)
                            _dadasValues.Add(_chservido)

                            _map(_mapIndex).SetValue(_itemDadas(i - 1), If(_chservido = 0, "", CStr(_chservido)))
                        Next

                        ' The deviation compares the planned hours with the best-served shift. For
                        ' example, 30 planned with shifts at 28 and 25 gives 30 - 28 = 2.
                        Dim _desvio = Math.Round(_chPrev - _dadasValues.GetMax, 2)

                        _map(_mapIndex).SetValue(_itemDesvio, If(_desvio = 0, "", CStr(_desvio)))

                    Next

                    ' Totals read every "Modulo" property of each row, including columns that no
                    ' module of this subject filled.
                    Dim totalPrev As Double = 0I
                    Dim totalDadas(_itemDadas.Count - 1) As Double
                    Dim totalDesvio As Double = 0
                    For Each _valueOfMap In _map.Where(Function(x) x.Key.Contains("Modulo"))
                        totalPrev += _us.CDouble(_valueOfMap.Value.GetValue(_itemPrev))
                        totalDesvio += _us.CDouble(_valueOfMap.Value.GetValue(_itemDesvio))

                        For index = 0 To _itemDadas.Count - 1
                            totalDadas(index) += _us.CDouble(_valueOfMap.Value.GetValue(_itemDadas(index)))
                        Next
                    Next

                    For index = 0 To _itemDadas.Count - 1
                        ' As with the cells, a zero total is shown as an empty string.
                        _itemDadas(index).TotalHoras = If(totalDadas(index) = 0, "", CStr(totalDadas(index)))
                    Next
                    _itemPrev.TotalHoras = If(totalPrev = 0, "", CStr(totalPrev))
                    _itemDesvio.TotalHoras = If(totalDesvio = 0, "", CStr(totalDesvio))


                    ' The row order on the page is fixed: Módulo, Previstas, one Dadas row per
                    ' shift, then Desvio.
                    _list.Add(_itemMod)
                    _list.Add(_itemPrev)
                    _list.AddRange(_itemDadas)
                    _list.Add(_itemDesvio)
                Next

                _report.AddSource(_list)
                book.AddPage(_report)
            Next

            Return book.Export(data.ContentType)

        End Function


        Partial Public Class Input
            Public Property Id As String
            Public Property ContentType As DownloadContentType
            Public Property TurmasId As IEnumerable(Of Integer)
        End Class

    End Class
End Namespace
