' Saves and reads a course's curricular matrix rows and their per-school-year distribution rows,
' which hold hours, evaluation type and ordering. The two save methods write through the
' DALENSINOBASICO record objects. One updates existing rows from DTOs in batch and can then hand
' the new hours to ActualizaCargaHorariaNasTurmas. The other creates new matrix rows with two
' distribution rows each, then passes all new matrix keys to ActualizaDisciplinasTurmas. The read
' methods query a course's matrix rows joined to their disciplines, then fetch those rows'
' distributions and fold them into one DTO per discipline, or into a flat typed list for the
' Licenciatura variant.
Imports System.Web.UI.WebControls
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOs
Imports TalroZo.DALDTOs.V11
Imports TalroZo.GLOBAL_
Imports TalroZo.UtilService

Namespace EnsinoBasico
    Partial Public Class CurriculosServiceNovoLayout
        ''' <summary>
        ''' Each DTO describes one discipline and carries two distribution keys, one per year slot
        ''' (QuiAno and SexAno), plus the matrix key. Both distributions get their own hours but
        ''' share one evaluation type. All records are collected first and written with one
        ''' BatchSave per collection.
        ''' </summary>
        Public Sub GravaDistribuicaoCurricularSegCiclo(ByVal distribuicao As List(Of DTODisciplinasTurmas2Ciclo),
                                                       ByVal anoLectivo As Integer,
                                                       ByVal alteraTempos As Boolean)

            Dim colecao As New DALENSINOBASICO.DistribuicaoCurricularCollection()
            Dim colecaoMatriz As New DALENSINOBASICO.MatrizCurricularCollection()
            ' Keys have the form "matrix#year", so matrix 12 in year 5 gives "12#5". Assigning
            ' through the indexer means a later DTO with the same matrix and year replaces the
            ' earlier hours instead of throwing.
            Dim cargaHorariaByMatrizCurricularEAno As New Dictionary(Of String, Double)()


            ' An empty list still runs both batch saves on empty collections. It also still calls
            ' ActualizaCargaHorariaNasTurmas with an empty map when alteraTempos is True.
            For Each dto In distribuicao

                ' The record is built from the DTO's key and only hours and evaluation type are
                ' assigned. Fk_MatrizCurricular and Fk_Ano, used for the map key below, therefore
                ' come from whatever the object holds after construction.
                Dim distribuicaoQuiAno As New DALENSINOBASICO.DistribuicaoCurricular(dto.Pk_DistribuicaoCurricularQuiAno)
                Dim distribuicaoSexAno As New DALENSINOBASICO.DistribuicaoCurricular(dto.Pk_DistribuicaoCurricularSexAno)

                distribuicaoQuiAno.CargaHoraria = dto.CargaHorariaQuiAno
                distribuicaoSexAno.CargaHoraria = dto.CargaHorariaSexAno

                distribuicaoQuiAno.Fk_TipoAvaliacao = dto.FK_TipoAvaliacao
                distribuicaoSexAno.Fk_TipoAvaliacao = dto.FK_TipoAvaliacao


                colecao.Add(distribuicaoQuiAno)
                colecao.Add(distribuicaoSexAno)

                ' Only the display flag and the order are set on the matrix. Its other columns are
                ' left as the object holds them after being built from its key.
                Dim matriz As New DALENSINOBASICO.MatrizCurricular(dto.Pk_MatrizCurricular)
                matriz.MostraDisciplinaNaPauta = dto.MostraDisciplinaNaPauta
                matriz.Ordem = dto.Ordem
                colecaoMatriz.Add(matriz)

                cargaHorariaByMatrizCurricularEAno(distribuicaoQuiAno.Fk_MatrizCurricular & "#" & distribuicaoQuiAno.Fk_Ano) = dto.CargaHorariaQuiAno
                cargaHorariaByMatrizCurricularEAno(distribuicaoSexAno.Fk_MatrizCurricular & "#" & distribuicaoSexAno.Fk_Ano) = dto.CargaHorariaSexAno
            Next

            ' Distributions are saved before matrices, and both saves happen before the
            ' alteraTempos check, so stored values change even when classes are not updated.
            colecao.BatchSave()
            colecaoMatriz.BatchSave()

            ' With alteraTempos False the new hours live only on the distribution rows and the
            ' collected map is discarded.
            If Not alteraTempos Then Return

            ActualizaCargaHorariaNasTurmas(cargaHorariaByMatrizCurricularEAno, anoLectivo)
        End Sub

        ''' <summary>
        ''' Each entry of lista is one new discipline: the key is the discipline id stored on the
        ''' matrix row, and the value is the name copied into the returned DTO. The ordem argument
        ''' is the order given to the first new discipline and grows by one per entry, so ordem 4
        ''' with three entries yields orders 4, 5 and 6.
        ''' </summary>
        Public Function GravaMatrizEDistribuicaoNovasDisciplinasSegCiclo(
            ByVal lista As Dictionary(Of Integer, String),
            ByVal pkCurso As Integer,
            ByVal fkEscola As Integer,
            ByVal ordem As Integer,
            ByVal anoLectivo As Integer,
            ByVal user As String,
            ByVal ip As String) As List(Of DTODisciplinasTurmas2Ciclo)
            Dim lst As New List(Of DTODisciplinasTurmas2Ciclo)
            ' Evaluation type 1 is given to every new distribution row and to every returned DTO.
            Dim tp = 1
            ' Collects the keys of all matrix rows created here so the turmas update runs once at
            ' the end.
            Dim l As New List(Of Integer)
            For Each item In lista
                Dim m As New DALENSINOBASICO.MatrizCurricular
                ' New matrices start with zero total hours, a fixed category text, no option group
                ' (0), an empty subcategory, and all visibility and active flags on.
                m.CargaHorariaTotal = 0
                m.Categoria = "Educação para a Cidadania"
                m.Fk_Curso = pkCurso
                m.Fk_Disciplina = item.Key
                m.Fk_GrupoOpcaoDisciplinar = 0
                m.Ordem = ordem
                m.SubCategoria = ""
                m.MostraDisciplinaNaPauta = True
                m.DisciplinaActiva = True
                m.MostraEmRegistosAvaliacao = True
                ' The matrix is saved before its distributions because each distribution reads
                ' m.Pk_MatrizCurricular as its foreign key.
                m.Save(UtilService.BuildBySubSonic(user, ip, 50))

                Dim fk_QuiAno = 0
                Dim fk_SexAno = 0
                Dim ordemDis = 0
                ' The year ids 9 and 10 are fixed here. ordemDis restarts at 0 for each
                ' discipline, so year 9 gets order 0 and year 10 gets order 1.
                For i = 9 To 10
                    Dim d As New DALENSINOBASICO.DistribuicaoCurricular
                    d.CargaHoraria = 0
                    d.Fk_Ano = i
                    d.Fk_Escola = fkEscola
                    d.Fk_MatrizCurricular = m.Pk_MatrizCurricular
                    d.Fk_TipoAvaliacao = tp
                    d.Ordem = ordemDis
                    d.Save(UtilService.BuildBySubSonic(user, ip, 50))
                    ' Keeps each new distribution key so the returned DTO can point at the row for
                    ' each year slot.
                    Select Case i
                        Case 9
                            fk_QuiAno = d.Pk_DistribuicaoCurricular
                        Case 10
                            fk_SexAno = d.Pk_DistribuicaoCurricular
                    End Select
                    ordemDis += 1
                Next
                ' The zeros passed next to the two distribution keys are the hours of each year,
                ' matching the zero CargaHoraria just saved.
                lst.Add(New DTODisciplinasTurmas2Ciclo(pkCurso, item.Key, item.Value, m.Fk_GrupoOpcaoDisciplinar, m.Pk_MatrizCurricular, 0, fk_QuiAno, 0, fk_SexAno, ordem, tp, m.MostraDisciplinaNaPauta, m.MostraEmRegistosAvaliacao))
                ordem = ordem + 1
                l.Add(m.Pk_MatrizCurricular)
            Next
            ' Runs after every discipline has its matrix and distributions saved, and receives all
            ' new matrix keys at once.
            ActualizaDisciplinasTurmas(l, anoLectivo, user, ip)

            Return lst
        End Function
        ''' <summary>
        ''' Works in two queries: active matrix rows of the course joined to their discipline names,
        ''' ordered by matrix order, then every distribution row of those matrices. Results are
        ''' matched in memory, giving one DTO per matrix row in the same order. Only rows with
        ''' DisciplinaActiva exactly 1 are included.
        ''' </summary>
        Public Function DaListaDisciplinasECargaHoraria3Ciclo(ByVal idCurso As Integer) As List(Of DTODisciplinasTurmas3Ciclo)
            Dim resultado As New List(Of DTODisciplinasTurmas3Ciclo)
            Dim dtPrincipal = DALENSINOBASICO.DB.
                Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                    DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular,
                    DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
                                          DALENSINOBASICO.MatrizCurricular.Columns.MostraDisciplinaNaPauta,
                                          DALENSINOBASICO.MatrizCurricular.Columns.MostraEmRegistosAvaliacao).
                From(DALENSINOBASICO.Disciplina.Schema).
                InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
                Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).
                And(DALENSINOBASICO.MatrizCurricular.Columns.DisciplinaActiva).IsEqualTo(1).
                OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem).
                ExecuteDataSet().Tables(0)
            ' Distinct matrix keys from the first query feed the IN clause of the second, so
            ' distributions are fetched once rather than per discipline.
            Dim pksMatrizCurricular = Data.DataTables.Distinct(Of Integer)(dtPrincipal, DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)
            ' The ordering by distribution Ordem decides which row is met last in the loop below,
            ' which matters for the evaluation type.
            Dim ds As DataSet = DALENSINOBASICO.DB.Select().
                From(DALENSINOBASICO.DistribuicaoCurricular.Schema).
                Where(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(pksMatrizCurricular).
                OrderAsc(DALENSINOBASICO.DistribuicaoCurricular.Columns.Ordem).
                ExecuteDataSet

            Dim util = New GLOBAL_.UtilService

            For Each r As DataRow In dtPrincipal.Rows
                ' A year with no distribution row keeps 0 hours and key 0 in the DTO.
                Dim cargaQuintoAno As Double = 0
                Dim cargaSextoAno As Double = 0
                Dim cargaSetimoAno As Double = 0
                Dim pk_DistribuicaoQuintoAno As Integer = 0
                Dim pk_DistribuicaoSextoAno As Integer = 0
                Dim pk_DistribuicaoSetimoAno As Integer = 0
                Dim fk_TipoAvaliacao As Integer = 0

                ' Filters the prefetched distributions with a DataTable expression such as
                ' "Fk_MatrizCurricular = 12" for matrix 12.
                For Each item As DataRow In ds.Tables(0).Select(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)))
                    ' CargaHoraria is read with 0.0 as the fallback value.
                    Dim carga = Data.DataRows.Try(item, DALENSINOBASICO.DistribuicaoCurricular.Columns.CargaHoraria, 0.0)
                    Dim pk_Dis As Integer = CInt(item(DALENSINOBASICO.DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular))
                    ' This is overwritten for each matching row, so the DTO gets the type of the
                    ' last row in Ordem order. Rows ordered 0 with type 2 and 1 with type 3 give
                    ' 3.
                    fk_TipoAvaliacao = CInt(item(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao))
                    ' The cases setimetoAno, oitavoAno and nonoAno fill the variables named
                    ' Quinto, Sexto and Setimo, in that order, which become the first, second and
                    ' third hour and key slots of the DTO. A row for any other year is skipped,
                    ' and a second row for the same year replaces the first.
                    Select Case CInt(item(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano))
                        Case EnumAnosEscolares.setimetoAno
                            cargaQuintoAno = carga
                            pk_DistribuicaoQuintoAno = pk_Dis
                        Case EnumAnosEscolares.oitavoAno
                            cargaSextoAno = carga
                            pk_DistribuicaoSextoAno = pk_Dis
                        Case EnumAnosEscolares.nonoAno
                            cargaSetimoAno = carga
                            pk_DistribuicaoSetimoAno = pk_Dis
                    End Select
                Next

                ' MostraDisciplinaNaPauta is read with False as the fallback and
                ' MostraEmRegistosAvaliacao with True.
                resultado.Add(New DTODisciplinasTurmas3Ciclo _
                         (CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso)), CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)),
                          CStr(r(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)), CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)),
                          CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)),
                          cargaQuintoAno, pk_DistribuicaoQuintoAno,
                          cargaSextoAno, pk_DistribuicaoSextoAno,
                          cargaSetimoAno, pk_DistribuicaoSetimoAno,
                          CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Ordem)),
                          fk_TipoAvaliacao,
                          util.TryGetValue(Of Boolean)(r(DALENSINOBASICO.MatrizCurricular.Columns.MostraDisciplinaNaPauta), False),
                          util.TryGetValue(Of Boolean)(r(DALENSINOBASICO.MatrizCurricular.Columns.MostraEmRegistosAvaliacao), True)))
            Next

            Return resultado
        End Function

        ''' <summary>
        ''' Follows the same two-query pattern as DaListaDisciplinasECargaHorariaSegCicloSecAngola
        ''' with the years quartaClasse, quintaClasse and sextaClasse. Activity is tested as
        ''' DisciplinaActiva not equal to 0, so any nonzero value counts. The DTO has no
        ''' MostraEmRegistosAvaliacao value.
        ''' </summary>
        Public Function DaListaDisciplinasECargaHorariaPriCicloSecAngola(ByVal idCurso As Integer) As List(Of DTODisciplinasTurmasPriCicloSecAngola)
            Dim resultado As New List(Of DTODisciplinasTurmasPriCicloSecAngola)
            Dim dtPrincipal = DALENSINOBASICO.DB.
                Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                    DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular,
                    DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
                                          DALENSINOBASICO.MatrizCurricular.Columns.MostraDisciplinaNaPauta).
                From(DALENSINOBASICO.Disciplina.Schema).
                InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
                Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).
                And(DALENSINOBASICO.MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0).
                OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem).
                ExecuteDataSet().Tables(0)
            ' Distinct matrix keys for the IN filter of the distribution query.
            Dim pksMatrizCurricular = Data.DataTables.Distinct(Of Integer)(dtPrincipal, DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)
            Dim ds As DataSet = DALENSINOBASICO.DB.Select().
                From(DALENSINOBASICO.DistribuicaoCurricular.Schema).
                Where(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(pksMatrizCurricular).
                OrderAsc(DALENSINOBASICO.DistribuicaoCurricular.Columns.Ordem).
                ExecuteDataSet

            Dim util = New GLOBAL_.UtilService

            For Each r As DataRow In dtPrincipal.Rows
                Dim cargaQuartaClasse As Double = 0
                Dim cargaQuintoAno As Double = 0
                Dim cargaSextoAno As Double = 0
                Dim pk_DistribuicaoQuartaClasse As Integer = 0
                Dim pk_DistribuicaoQuintoAno As Integer = 0
                Dim pk_DistribuicaoSextoAno As Integer = 0
                Dim fk_TipoAvaliacao As Integer = 0

                ' In-memory match of the prefetched distribution rows to the current matrix row.
                For Each item As DataRow In ds.Tables(0).Select(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)))
                    Dim carga = Data.DataRows.Try(item, DALENSINOBASICO.DistribuicaoCurricular.Columns.CargaHoraria, 0.0)
                    Dim pk_Dis As Integer = CInt(item(DALENSINOBASICO.DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular))
                    ' The last matching row in Ordem order supplies the evaluation type.
                    fk_TipoAvaliacao = CInt(item(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao))
                    ' quintaClasse and sextaClasse land in the variables named QuintoAno and
                    ' SextoAno. Years other than the three handled are ignored.
                    Select Case CInt(item(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano))
                        Case EnumAnosEscolares.quartaClasse
                            cargaQuartaClasse = carga
                            pk_DistribuicaoQuartaClasse = pk_Dis
                        Case EnumAnosEscolares.quintaClasse
                            cargaQuintoAno = carga
                            pk_DistribuicaoQuintoAno = pk_Dis
                        Case EnumAnosEscolares.sextaClasse
                            cargaSextoAno = carga
                            pk_DistribuicaoSextoAno = pk_Dis
                    End Select
                Next

                ' Years without a distribution row reach the DTO with 0 hours and key 0. The
                ' display flag falls back to False.
                resultado.Add(New DTODisciplinasTurmasPriCicloSecAngola _
                         (CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso)), CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)),
                          CStr(r(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)), CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)),
                          CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)),
                          cargaQuartaClasse, pk_DistribuicaoQuartaClasse,
                          cargaQuintoAno, pk_DistribuicaoQuintoAno,
                          cargaSextoAno, pk_DistribuicaoSextoAno,
                          CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Ordem)),
                          fk_TipoAvaliacao,
                          util.TryGetValue(Of Boolean)(r(DALENSINOBASICO.MatrizCurricular.Columns.MostraDisciplinaNaPauta), False)))
            Next

            Return resultado
        End Function

        ''' <summary>
        ''' Same pattern as the primary-cycle method, for setimaClasse, oitavaClasse and nonaClasse.
        ''' Matrix rows with DisciplinaActiva not equal to 0 are kept.
        ''' </summary>
        Public Function DaListaDisciplinasECargaHorariaSegCicloSecAngola(ByVal idCurso As Integer) As List(Of DTODisciplinasTurmasSegCicloSecAngola)
            Dim resultado As New List(Of DTODisciplinasTurmasSegCicloSecAngola)
            Dim dtPrincipal = DALENSINOBASICO.DB.
                Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina,
                    DALENSINOBASICO.Disciplina.Columns.NomeExtenso,
                    DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar,
                    DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular,
                    DALENSINOBASICO.MatrizCurricular.Columns.Ordem,
                                          DALENSINOBASICO.MatrizCurricular.Columns.MostraDisciplinaNaPauta).
                From(DALENSINOBASICO.Disciplina.Schema).
                InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn, DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn).
                Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(idCurso).
                And(DALENSINOBASICO.MatrizCurricular.Columns.DisciplinaActiva).IsNotEqualTo(0).
                OrderAsc(DALENSINOBASICO.MatrizCurricular.Columns.Ordem).
                ExecuteDataSet().Tables(0)
            ' Distinct matrix keys limit the distribution query to this course's active
            ' disciplines.
            Dim pksMatrizCurricular = Data.DataTables.Distinct(Of Integer)(dtPrincipal, DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)
            Dim ds As DataSet = DALENSINOBASICO.DB.Select().
                From(DALENSINOBASICO.DistribuicaoCurricular.Schema).
                Where(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(pksMatrizCurricular).
                OrderAsc(DALENSINOBASICO.DistribuicaoCurricular.Columns.Ordem).
                ExecuteDataSet

            Dim util = New GLOBAL_.UtilService

            For Each r As DataRow In dtPrincipal.Rows
                Dim cargaSetimaClasse As Double = 0
                Dim cargaOitavaClasse As Double = 0
                Dim cargaNonaClasse As Double = 0
                Dim pk_DistribuicaoSetimaClasse As Integer = 0
                Dim pk_DistribuicaoOitavaClasse As Integer = 0
                Dim pk_DistribuicaoNonaClasse As Integer = 0
                Dim fk_TipoAvaliacao As Integer = 0

                ' Filters the prefetched distribution rows to the current matrix key.
                For Each item As DataRow In ds.Tables(0).Select(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)))
                    Dim carga = Data.DataRows.Try(item, DALENSINOBASICO.DistribuicaoCurricular.Columns.CargaHoraria, 0.0)
                    Dim pk_Dis As Integer = CInt(item(DALENSINOBASICO.DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular))
                    ' Overwritten per row, so the value comes from the highest-ordered
                    ' distribution row.
                    fk_TipoAvaliacao = CInt(item(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao))
                    ' A second row for the same class replaces the first, and classes other than
                    ' these three are skipped.
                    Select Case CInt(item(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano))
                        Case EnumAnosEscolares.setimaClasse
                            cargaSetimaClasse = carga
                            pk_DistribuicaoSetimaClasse = pk_Dis
                        Case EnumAnosEscolares.oitavaClasse
                            cargaOitavaClasse = carga
                            pk_DistribuicaoOitavaClasse = pk_Dis
                        Case EnumAnosEscolares.nonaClasse
                            cargaNonaClasse = carga
                            pk_DistribuicaoNonaClasse = pk_Dis
                    End Select
                Next

                ' Hours and keys left at 0 mark a class that has no distribution row for this
                ' discipline.
                resultado.Add(New DTODisciplinasTurmasSegCicloSecAngola _
                         (CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso)), CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)),
                          CStr(r(DALENSINOBASICO.Disciplina.Columns.NomeExtenso)), CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar)),
                          CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular)),
                          cargaSetimaClasse, pk_DistribuicaoSetimaClasse,
                          cargaOitavaClasse, pk_DistribuicaoOitavaClasse,
                          cargaNonaClasse, pk_DistribuicaoNonaClasse,
                          CInt(r(DALENSINOBASICO.MatrizCurricular.Columns.Ordem)),
                          fk_TipoAvaliacao,
                          util.TryGetValue(Of Boolean)(r(DALENSINOBASICO.MatrizCurricular.Columns.MostraDisciplinaNaPauta), False)))
            Next

            Return resultado
        End Function

        ''' <summary>
        ''' Unlike the per-cycle methods, this returns one item per distribution row, not per
        ''' discipline, from a single query. The inner joins drop matrices without distribution rows
        ''' and rows without a discipline, and no DisciplinaActiva filter is applied. Each column is
        ''' aliased to the matching property of MatrizCurricularLicenciatura so ExecuteTypedList can
        ''' fill it. Rows are ordered by matrix order, then by distribution order.
        ''' </summary>
        Public Function DaListaDisciplinasECargaHorariaLicenciatura(cursoId As Integer) As List(Of MatrizCurricularLicenciatura)
            Dim resultado = DALENSINOBASICO.DB _
            .Select(DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " MatrizCurricularId",
                    DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " DisciplinaId",
                    DALENSINOBASICO.DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn.QualifiedName & " DistribuicaoCurricularId",
                    DALENSINOBASICO.DistribuicaoCurricular.Fk_AnoColumn.QualifiedName & " AnoId",
                    DALENSINOBASICO.DistribuicaoCurricular.CargaHorariaColumn.QualifiedName & " CargaHoraria",
                    DALENSINOBASICO.Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina",
                    DALENSINOBASICO.MatrizCurricular.CategoriaColumn.QualifiedName & " Tipo",
                    DALENSINOBASICO.MatrizCurricular.SubCategoriaColumn.QualifiedName & " Caracteristicas",
                    DALENSINOBASICO.DistribuicaoCurricular.Fk_TipoAvaliacaoColumn.QualifiedName & " TipoAvaliacaoId",
                    DALENSINOBASICO.DistribuicaoCurricular.SemestreColumn.QualifiedName & " Semestre",
                    DALENSINOBASICO.DistribuicaoCurricular.EctsColumn.QualifiedName & " ECTS") _
            .From(DALENSINOBASICO.MatrizCurricular.Schema) _
            .InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, DALENSINOBASICO.MatrizCurricular.Fk_DisciplinaColumn) _
            .Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(cursoId) _
            .OrderAsc(DALENSINOBASICO.MatrizCurricular.OrdemColumn.QualifiedName,
                      DALENSINOBASICO.DistribuicaoCurricular.OrdemColumn.QualifiedName) _
            .ExecuteTypedList(Of MatrizCurricularLicenciatura)()

            ' Receives the year id of every row, repeats included. The result is indexed by AnoId
            ' and carries a Designacao for each year.
            Dim resultadoAgrupado = UtilService.HashNomeAnoEscolar(resultado.Select(Function(x) x.AnoId))
            ' Fills the year name on each item in place, so the list returned is the same one the
            ' query produced.
            resultado.ForEach(Sub(x) x.Ano = resultadoAgrupado(x.AnoId).Designacao)

            Return resultado
        End Function

    End Class
End Namespace
