' Reads a class's goal-based (metas) planning data from the basic-education database and turns it
' into DTOs keyed by lesson slot. GetHorarioDiarioCadernetaMetas composes the other public
' readers: it loads the day's timetable, planned descriptors, resources and activities, then
' buckets all four by exact start and end time. The remaining public methods are queried on their
' own: month-level descriptors for a set of disciplines, and how many lesson slots each descriptor
' is linked to in a class. The queries mix SubSonic query builders with hand-appended WHERE
' clauses, run through SQL.Q with named parameters.
Imports ExcelManager
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.EnsinoBasico
Imports TalroZo.GLOBAL_

Namespace CadernetaDoAluno
    ''' <summary>
    ''' Holds no per-call state apart from the utility instance, so each method opens its own
    ''' services and queries.
    ''' </summary>
    Public Class PlanificacaoMetasService

        ''' <summary>
        ''' Used only by DaAtividadesLectivosMeta, to build its date BETWEEN clause.
        ''' </summary>
        Private sUtil As New TalroZo.GLOBAL_.UtilService

        ''' <summary>
        ''' Builds one DTO per timetable slot of the given day. Each slot carries the timetable
        ''' rows, planned descriptors, activities and resources whose HoraInicio and HoraTermo equal
        ''' the slot's exactly. Rows whose times match no slot are left out.
        ''' </summary>
        Public Function GetHorarioDiarioCadernetaMetas(idTurma As Integer, data As Date, periodo As Integer) As List(Of DALDTOs.Horarios.DTOHorarioPlanificacaoCadernetaMetas)
            Dim oRet = New List(Of DALDTOs.Horarios.DTOHorarioPlanificacaoCadernetaMetas)
            Dim oHorarioService = New HorariosService

            ' The start and end dates are both the requested day, and only the regular teaching
            ' modality is read, so the slot list reflects that single day's timetable.
            Dim lHorarioTurma = oHorarioService.Get_HorarioTurma(idTurma, data, data, ModalidadeDeEnsino.Regular)

            ' Loads the descriptors planned for this class and day with their slot times, ready to
            ' be split by slot below.
            Dim lMetasDiarias = GetMetasPlanificacaoTempo(data, idTurma, True)

            Dim lRecursosDia = GetListRecursosDoDiaMetas(idTurma, data)

            Dim lAtividades = DaAtividadesLectivosMeta(data, idTurma)

            ' DaListaDeHoras derives the distinct slots from the timetable rows. The loop follows
            ' its order, so the result is ordered the same way.
            For Each tempo In HorasService.DaListaDeHoras(lHorarioTurma)
                Dim horaInicio = tempo.HoraInicio
                Dim horaTermo = tempo.HoraTermo
                ' Time matching is plain equality on the values as stored. A slot "08:30"–"09:20"
                ' only picks up rows stored with those same two values.
                Dim lHorariotempo = lHorarioTurma.Where(Function(x) x.HoraInicio = horaInicio _
                                                                AndAlso x.HoraTermo = horaTermo).ToList()

                Dim lDisciplinasOcorrencia = lHorariotempo.Select(Function(x) x.FK_Disciplina).ToList()

                ' The three filters below repeat the timetable filter against the day's metas,
                ' resources and activities. A row whose times differ from every slot therefore
                ' never reaches the result.
                Dim lMetasTempo = lMetasDiarias.Where(Function(x) x.HoraInicio = horaInicio _
                                                                  AndAlso x.HoraTermo = horaTermo).ToList()

                Dim lRecursosTempo = lRecursosDia.Where(Function(x) x.HoraInicio = horaInicio _
                                                                    AndAlso x.HoraTermo = horaTermo).ToList()

                Dim lAtividadesTempo = lAtividades.Where(Function(x) x.HoraInicio = horaInicio _
                                                                     AndAlso x.HoraTermo = horaTermo).ToList()

                ' The DTO gets the month taken from the requested date plus the caller's periodo.
                ' For a date of 15 March, 3 is passed as the month.
                oRet.Add(New DALDTOs.Horarios.DTOHorarioPlanificacaoCadernetaMetas(lHorariotempo, lMetasTempo, lAtividadesTempo, lRecursosTempo,
                                                                                 horaInicio, horaTermo, tempo.DataInicio, tempo.DataTermo, data.Month, periodo))
            Next
            Return oRet
        End Function

        ''' <summary>
        ''' Lists every active month-level descriptor planned for the month of data, limited to the
        ''' class's year levels and the given disciplines within anoLetivo. Day, slot and discipline
        ''' ids are filled with zero, because no day or slot is involved. Only the discipline name
        ''' and short name are resolved, through the distribution-to-discipline map.
        ''' </summary>
        Public Function GetMetasPlanificacaoDiariaMetas(data As Date, idTurma As Integer, horaInicio As String, horaTermo As String, lDisciplinas As List(Of Integer), anoLetivo As Integer) As List(Of DALDTOs.DtoTemposPlanificacaoDiariaMetas)
            Dim oMetasService = New MetasService
            ' The class's year levels select which curricular distributions belong to it.
            Dim lAnosTurma = oMetasService.GetLAnosTurma(idTurma)

            Dim oCurrService = New CurriculosServiceNovoLayout
            Dim oTurma = New Turma(idTurma)
            Dim anoT = New NomeAnoEscolar(oTurma.Fk_Ano)
            Dim oCadernService = New CadernetaService()
            Dim oMetasSevice As New MetasService
            ' Maps curricular distribution id to discipline id. Its keys drive the IN filter and
            ' its values are used for the name lookups.
            Dim dicIDDistribuicaoCurricularIDDisciplina = oCurrService.DaDicIDDistriucaoCurricularIDDiciplina(lAnosTurma, lDisciplinas.Intersect(lDisciplinas).ToList())

            Dim lDistribuicoesCurriculares = dicIDDistribuicaoCurricularIDDisciplina.Keys.ToList()
            ' Both lookup tables below are keyed by discipline id, matching the map's values.
            Dim lNomeDisciplinasPorId = GetDicNomesDisciplinas(lDisciplinas)
            Dim lSiglasDisciplinasPorId = GetDicSiglasDisciplinas(lDisciplinas)

            ' The joins run domain, objective, descriptor, then the descriptor's month entry. The
            ' WHERE clause keeps only that month number, non-zero Ativo, the school year and the
            ' class's distributions. Only the month number of data is compared, so the school year
            ' is what tells apart the same month in different years.
            Dim query As String = DB.Select(DominioMetum.Columns.Pk_DominioMeta, ObjectivoMetum.Columns.Pk_ObjectivoMeta, DescritorMetum.Columns.Pk_DescritorMeta, DominioMetum.DesignacaoColumn.QualifiedName + " DesDominio", ObjectivoMetum.DesignacaoColumn.QualifiedName + " DesObjetivo", _
                                DescritorMetum.DesignacaoColumn.QualifiedName + " DesDescritor", DescritorMetaMe.AtivoColumn.QualifiedName, _
                                DominioMetum.Columns.Fk_DistribuicaoCurricular, DescritorMetaMe.Columns.Pk_DescritorMetaMes, DescritorMetaMe.Columns.Mes).From(DominioMetum.Schema) _
                .InnerJoin(ObjectivoMetum.Fk_DominioMetaColumn, DominioMetum.Pk_DominioMetaColumn) _
                .InnerJoin(DescritorMetum.Fk_ObjectivoMetaColumn, ObjectivoMetum.Pk_ObjectivoMetaColumn) _
                .InnerJoin(DescritorMetaMe.Fk_DescritorMetaColumn, DescritorMetum.Pk_DescritorMetaColumn) _
                .BuildSqlStatement + " Where " _
                + DescritorMetaMe.Columns.Mes + " = @Month" _
                + " And " _
                + DescritorMetaMe.AtivoColumn.QualifiedName + " <> 0 " _
                + " And " + DominioMetum.Columns.AnoLectivo + " = @anoLetivo" _
                + " And " + DominioMetum.Columns.Fk_DistribuicaoCurricular + " in " _
                + UtilService.BuildIN(lDistribuicoesCurriculares, "")

            ' Month and school year are bound as parameters. The distribution list is concatenated
            ' into the SQL text by BuildIN.
            Dim dt = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("Month", data.Month), SQL.Parameter("anoLetivo", anoLetivo))

            Dim oRet = New List(Of DALDTOs.DtoTemposPlanificacaoDiariaMetas)
            For Each dr As DataRow In dt.Rows()
                ' The row's distribution id is looked up in the map, so idDist holds the
                ' discipline id. That id is then used to fetch the discipline's name and short
                ' name.
                Dim idDist = dicIDDistribuicaoCurricularIDDisciplina(DataRows.Try(dr, DominioMetum.Columns.Fk_DistribuicaoCurricular, 0))
                ' The three hard-coded zeros fill the day, slot and discipline positions that the
                ' slot-level reader in GetMetasPlanificacaoTempo fills from its joins.
                oRet.Add(New DALDTOs.DtoTemposPlanificacaoDiariaMetas(
                         DataRows.Try(dr, DominioMetum.Columns.Pk_DominioMeta, 0),
                         DataRows.Try(dr, ObjectivoMetum.Columns.Pk_ObjectivoMeta, 0),
                         DataRows.Try(dr, DescritorMetum.Columns.Pk_DescritorMeta, 0),
                         DataRows.Try(dr, "DesDominio"),
                         DataRows.Try(dr, "DesObjetivo"),
                         DataRows.Try(dr, "DesDescritor"),
                         DataRows.Try(dr, DominioMetum.Columns.Fk_DistribuicaoCurricular, 0),
                         idTurma,
                         0,
                         DataRows.Try(dr, DescritorMetaMe.Columns.Ativo, False),
                         horaInicio,
                         horaTermo,
                         0,
                         DataRows.Try(dr, DescritorMetaMe.Columns.Pk_DescritorMetaMes, 0),
                         0,
                         Dictionaries.Try(lNomeDisciplinasPorId, idDist, ""),
                         Dictionaries.Try(lSiglasDisciplinasPorId, idDist, "")))
            Next

            Return oRet
        End Function

        ''' <summary>
        ''' Returns discipline id to NomeExtenso for the given ids. Ids with no matching row are
        ''' simply absent.
        ''' </summary>
        Private Function GetDicNomesDisciplinas(l As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim oRet = New Dictionary(Of Integer, String)

            Dim lDisciplinas = DB.Select() _
                                .From(Disciplina.Schema) _
                                .Where(Disciplina.Columns.Pk_Disciplina) _
                                .In(l).ExecuteAsCollection(Of DisciplinaCollection)()

            ' Replaces the empty dictionary created above. ToDictionary would throw on a repeated
            ' key, but Pk_Disciplina values are distinct.
            oRet = lDisciplinas.ToDictionary(Function(x) x.Pk_Disciplina, Function(y) y.NomeExtenso)

            Return oRet
        End Function

        ''' <summary>
        ''' Same lookup as GetDicNomesDisciplinas, but each id is mapped to NomeReduzido.
        ''' </summary>
        Private Function GetDicSiglasDisciplinas(l As IEnumerable(Of Integer)) As Dictionary(Of Integer, String)
            Dim oRet = New Dictionary(Of Integer, String)

            Dim lDisciplinas = DB.Select() _
                                .From(Disciplina.Schema) _
                                .Where(Disciplina.Columns.Pk_Disciplina) _
                                .In(l).ExecuteAsCollection(Of DisciplinaCollection)()

            oRet = lDisciplinas.ToDictionary(Function(x) x.Pk_Disciplina, Function(y) y.NomeReduzido)

            Return oRet
        End Function

        ''' <summary>
        ''' Returns the resources attached to the class's lesson slots on one day. Each row is
        ''' paired with its resource object from the cache kept by CadernetaService.
        ''' </summary>
        Public Function GetListRecursosDoDiaMetas(idTurma As Integer, diaDoAno As Date) As List(Of DALDTOs.DtoRecursoDiaMetas)
            Dim lRet = New List(Of DALDTOs.DtoRecursoDiaMetas)

            Dim oCadernService = New CadernetaService
            ' The resource map is loaded once per call and indexed by each row's Fk_Recurso.
            Dim hmRecursos = oCadernService.DaHashMapDeRecursos

            Dim query As String
            ' The day filter compares DiaDoAno for equality with the bound date, so only rows
            ' stored for that exact day value match.
            query = DB.Select("*").From(DescritorMetaTempoLetivoRecurso.Schema).BuildSqlStatement + " Where " _
                            + DescritorMetaTempoLetivoRecurso.Columns.Fk_Turma + " = @idTurma And " _
                            + DescritorMetaTempoLetivoRecurso.Columns.DiaDoAno _
                            + " =  CONVERT(DATETIME,@diaDoAno,105) "

            Dim dt = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("idTurma", idTurma), SQL.Parameter("diaDoAno", diaDoAno))

            For Each dr As DataRow In dt.Rows()
                ' Missing ids fall back to 0 and a missing DiaDoAno falls back to the current
                ' time. The resource lookup uses the same Fk_Recurso value as the id field.
                lRet.Add(
                 New DALDTOs.DtoRecursoDiaMetas(DataRows.Try(dr, DescritorMetaTempoLetivoRecurso.Columns.Pk_DescritorMetaTempoLetivoRecurso, 0),
                                       DataRows.Try(dr, DescritorMetaTempoLetivoRecurso.Columns.HoraInicio),
                                       DataRows.Try(dr, DescritorMetaTempoLetivoRecurso.Columns.HoraTermo),
                                       DataRows.Try(dr, DescritorMetaTempoLetivoRecurso.Columns.Fk_Recurso, 0),
                                       DataRows.Try(dr, DescritorMetaTempoLetivoRecurso.Columns.Fk_Turma, 0),
                                       DataRows.Try(dr, DescritorMetaTempoLetivoRecurso.Columns.DiaDoAno, Now),
                                       hmRecursos(DataRows.Try(dr, DescritorMetaTempoLetivoRecurso.Columns.Fk_Recurso, 0))))
            Next
            Return lRet
        End Function

        ''' <summary>
        ''' Returns one DTO per active lesson slot (DescritorMetaTempoLetivo) planned for the class
        ''' on the given day. Each DTO carries the descriptor hierarchy, its month and day entries,
        ''' the slot times and the discipline reached through distribution and curricular matrix.
        ''' </summary>
        Public Function GetMetasPlanificacaoTempo(dia As Date, idTurma As Integer, porDiaETempo As Boolean) As List(Of DALDTOs.DtoTemposPlanificacaoDiariaMetas)
            Dim oCurrService = New CurriculosServiceNovoLayout
            Dim oTurma = New Turma(idTurma)
            Dim anoT = New NomeAnoEscolar(oTurma.Fk_Ano)
            Dim oCadernService = New CadernetaService()
            Dim oMetasSevice As New MetasService
            Dim lAnosTurma = oMetasSevice.GetLAnosTurma(idTurma)

            Dim query As String
            ' The inner joins mean a descriptor appears only if it has a month entry, a day entry
            ' for the class, a discipline path and at least one slot. A descriptor planned for the
            ' day but with no slot is not returned.
            query = DB.Select(DominioMetum.Columns.Pk_DominioMeta, ObjectivoMetum.Columns.Pk_ObjectivoMeta, DescritorMetum.Columns.Pk_DescritorMeta, DominioMetum.DesignacaoColumn.QualifiedName + " DesDominio", ObjectivoMetum.DesignacaoColumn.QualifiedName + " DesObjetivo", _
                                DescritorMetum.DesignacaoColumn.QualifiedName + " DesDescritor", DescritorMetaMe.AtivoColumn.QualifiedName, _
                                DescritorMetaTempoLetivo.Columns.HoraInicio, Disciplina.Columns.Sigla, DescritorMetaTempoLetivo.Columns.HoraTermo, _
                                DominioMetum.Columns.Fk_DistribuicaoCurricular, DescritorMetaMe.Columns.Pk_DescritorMetaMes, DescritorMetaMe.Columns.Mes, _
                                DescritorMetaDium.Columns.Pk_DescritorMetaDia, Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeReduzido, _
                                DescritorMetaTempoLetivo.Columns.Pk_DescritorMetaTempoLetivo, DescritorMetaDium.Columns.DiaDoAno).From(DominioMetum.Schema) _
                .InnerJoin(ObjectivoMetum.Fk_DominioMetaColumn, DominioMetum.Pk_DominioMetaColumn) _
                .InnerJoin(DescritorMetum.Fk_ObjectivoMetaColumn, ObjectivoMetum.Pk_ObjectivoMetaColumn) _
                .InnerJoin(DescritorMetaMe.Fk_DescritorMetaColumn, DescritorMetum.Pk_DescritorMetaColumn) _
                .InnerJoin(DescritorMetaDium.Fk_DescritorMetaMesColumn, DescritorMetaMe.Pk_DescritorMetaMesColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, DominioMetum.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .InnerJoin(DescritorMetaTempoLetivo.Fk_DescritorMetaDiaColumn, DescritorMetaDium.Pk_DescritorMetaDiaColumn) _
                .BuildSqlStatement + " Where " _
                + DescritorMetaDium.Columns.DiaDoAno _
                + " =  CONVERT(DATETIME,@dia,105) " _
                + " And " _
                + DescritorMetaTempoLetivo.AtivoColumn.QualifiedName + " <> 0 " _
                + " And " + DescritorMetaDium.Columns.Fk_Turma + " = @idTurma" _
                + " And " + DescritorMetaDium.AtivoColumn.QualifiedName + " <> " + CStr(CInt(False))

            ' The date and class are bound as parameters. The Ativo condition on the day entry is
            ' inlined as text because CInt(False) is 0, which makes it "<> 0".
            Dim dt = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("dia", dia), SQL.Parameter("idTurma", idTurma))
            Dim oRet = New List(Of DALDTOs.DtoTemposPlanificacaoDiariaMetas)
            For Each dr As DataRow In dt.Rows()
                ' Unlike the month-level reader, every position is taken from the row here,
                ' including the day id, slot id and discipline id.
                Dim oDto = New DALDTOs.DtoTemposPlanificacaoDiariaMetas(DataRows.Try(dr, DominioMetum.Columns.Pk_DominioMeta, 0),
                                                DataRows.Try(dr, ObjectivoMetum.Columns.Pk_ObjectivoMeta, 0),
                                                DataRows.Try(dr, DescritorMetum.Columns.Pk_DescritorMeta, 0),
                                                DataRows.Try(dr, "DesDominio"),
                                                DataRows.Try(dr, "DesObjetivo"),
                                                DataRows.Try(dr, "DesDescritor"),
                                                DataRows.Try(dr, DominioMetum.Columns.Fk_DistribuicaoCurricular, 0),
                                                idTurma,
                                                DataRows.Try(dr, DescritorMetaDium.Columns.Pk_DescritorMetaDia, 0),
                                                DataRows.Try(dr, DescritorMetaMe.Columns.Ativo, False),
                                                DataRows.Try(dr, DescritorMetaTempoLetivo.Columns.HoraInicio),
                                                DataRows.Try(dr, DescritorMetaTempoLetivo.Columns.HoraTermo),
                                                DataRows.Try(dr, DescritorMetaTempoLetivo.Columns.Pk_DescritorMetaTempoLetivo, 0),
                                                DataRows.Try(dr, DescritorMetaMe.Columns.Pk_DescritorMetaMes, 0),
                                                DataRows.Try(dr, Disciplina.Columns.Pk_Disciplina, 0),
                                                DataRows.Try(dr, Disciplina.Columns.NomeReduzido),
                                                DataRows.Try(dr, Disciplina.Columns.Sigla))

                oRet.Add(oDto)
            Next

            Return oRet
        End Function

        ''' <summary>
        ''' Chama a partir da Caderneta do professor
        ''' </summary>
        Public Function DaAtividadesLectivosMeta(diaDoAno As Date, idTurma As Integer) As List(Of DALDTOs.DTOAtividadesMetas)
            ' Returns the activities recorded for the class on one day, one DTO per row, to be
            ' matched to slots by start and end time.
            Dim oRet As New List(Of DALDTOs.DTOAtividadesMetas)
            Dim query As String

            ' The class id is concatenated into the SQL text as an integer. The stored DiaDoAno is
            ' converted to datetime, and the same parameter is passed as both bounds of the
            ' BETWEEN.
            query = DB.Select().From(AtividadesMeta.Schema).BuildSqlStatement + " Where  " + AtividadesMeta.Columns.Fk_Turma + " = " + CStr(idTurma) + " AND " + _
                                                                    sUtil.SQLIsBetweenParam("convert(datetime," + AtividadesMeta.Columns.DiaDoAno + ",105)", "@diaDoAno", "@diaDoAno")
            ' .Date drops the time part, so a caller passing a date with a time still compares
            ' against midnight of that day.
            Dim ds = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("diaDoAno", diaDoAno.Date))
            ' Called before the rows are read, so the loop below works on the processed table.
            Extensions.Data.DataTables.UnNullify(ds)

            For Each dr As DataRow In ds.Rows()
                ' A missing id or class falls back to 0 and a missing DiaDoAno falls back to the
                ' current time.
                oRet.Add(New DALDTOs.DTOAtividadesMetas(DataRows.Try(dr, AtividadesMeta.Columns.Pk_AtividadesMetas, 0),
                                                         DataRows.Try(dr, AtividadesMeta.Columns.HoraInicio),
                                                         DataRows.Try(dr, AtividadesMeta.Columns.HoraTermo),
                                                         DataRows.Try(dr, AtividadesMeta.Columns.DiaDoAno, Now),
                                                         DataRows.Try(dr, AtividadesMeta.Columns.Fk_Turma, 0),
                                                         DataRows.Try(dr, AtividadesMeta.Columns.Actividades),
                                                         DataRows.Try(dr, AtividadesMeta.Columns.Fk_Sumario, 0)))
            Next

            Return oRet
        End Function


        ''' <summary>
        ''' Dada a turma e uma lista de descritoresMetas, retorna a quantas tempos letivos o descritor ocorre.
        ''' E usado para calculo de percentagem da lecionação de descritores.
        ''' </summary>
        Public Shared Function GetOcurrenciasDescritorTurmaMetas(lIDDescritores As List(Of Integer), idTurma As Integer) As Dictionary(Of Integer, Integer)
            ' Descriptor ids with no linked slot for the class get no key at all, rather than a
            ' count of zero, so callers must treat a missing key as zero.
            Dim oRet = New Dictionary(Of Integer, Integer)
            ' Each result row is one slot linked through a month and day entry to a requested
            ' descriptor, for this class. No date or Ativo condition is applied, so the count
            ' covers all of the class's planned slots.
            Dim dt As DataTable = DB.Select(DescritorMetaMe.Columns.Fk_DescritorMeta) _
                                                  .From(DescritorMetaMe.Schema) _
                                                  .InnerJoin(DescritorMetaDium.Fk_DescritorMetaMesColumn, DescritorMetaMe.Pk_DescritorMetaMesColumn) _
                                                  .InnerJoin(DescritorMetaTempoLetivo.Fk_DescritorMetaDiaColumn, DescritorMetaDium.Pk_DescritorMetaDiaColumn) _
                                                  .Where(DescritorMetaMe.Columns.Fk_DescritorMeta) _
                                                  .In(lIDDescritores) _
                                                  .And(DescritorMetaDium.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet().Tables(0)

            For Each dr As DataRow In dt.Rows
                Dim idDM = DataRows.Try(dr, DescritorMetaMe.Columns.Fk_DescritorMeta, 0)
                ' Counts rows per descriptor. Rows with descriptor ids 5, 5, 9 give {5: 2, 9: 1}.
                oRet(idDM) = Dictionaries.Try(oRet, idDM, 0) + 1
            Next

            Return oRet
        End Function
    End Class

End Namespace
