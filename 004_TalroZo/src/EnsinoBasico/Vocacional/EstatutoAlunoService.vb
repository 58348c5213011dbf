' Reads and writes recovery measures for a student in a vocational curricular matrix, and the
' absence moments recovered under each measure, against BdVocacional. The listing methods build
' SQL over EstatutoAlunoMedidasVocacional and EstatutoAlunoMomentoRecuperadoVocacional, joined to
' the enrolment and curriculum tables, and map the rows into the nested classes. The multi-year
' variants work out the course from the matrix, gather the student's enrolments through
' MatriculaService and call the single-enrolment methods once per enrolment, concatenating the
' results. The recovery-candidate listing matches absences recorded against lesson summaries with
' saved moments to mark which ones are already recovered. The save and delete methods hand each
' record to LogService.SetLog before changing it, and a measure's moments are deleted before the
' measure itself.
Imports System.Data.SqlClient
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.GLOBAL_
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico.Vocacional
    Public Class EstatutoAlunoService
        ''' <summary>
        ''' One recovery measure as returned by ListarEstatutoAluno, including how many distinct
        ''' moments of absence types 1 and 4 have been recovered under it, both counted in SQL.
        ''' </summary>
        Class EstatutoAluno
            Public Property PK_EstatutoAlunoMedidasVocacional As Integer
            Public Property Data As Date
            Public Property Disciplina As String
            Public Property Modalidade As String
            Public Property Avaliacao As String
            Public Property FaltasInjustificadasRecuperadas As Integer
            Public Property FaltasJustificadasRecuperadas As Integer
            ''' <summary>
            ''' Set straight from the integer FK_TipoMedida column of the query.
            ''' </summary>
            Public Property Tipo As Enums.TipoEstatutoAluno

            Public Property FK_Matricula As Integer
            ''' <summary>
            ''' Not read from the query; ListarEstatutoAluno copies in the matrix key it was called
            ''' with.
            ''' </summary>
            Public Property FK_MatrizCurricular As Integer
        End Class

        ''' <summary>
        ''' One lesson summary at which the enrolment has a recorded absence, built by
        ''' ListarSumariosQueOAlunoFaltou; TipoFalta holds the absence type's letter and
        ''' FK_TipoFalta its key.
        ''' </summary>
        Class Sumario
            Public Property Data As Date
            Public Property NumModulo As Integer
            Public Property Descricao As String
            Public Property TipoFalta As String
            Public Property HoraInicio As String
            Public Property HoraTermo As String
            Public Property FK_TipoFalta As Integer
            Public Property FK_MatrizModuloVocacional As Integer
            ''' <summary>
            ''' Taken from the pkMatricula argument, not from a query column.
            ''' </summary>
            Public Property FK_Matricula As Integer
        End Class

        ''' <summary>
        ''' Filled by ExecuteTypedList in ListarMomentosRecuperados, so these property names must
        ''' stay equal to that query's column aliases.
        ''' </summary>
        Class MomentoRecuperado
            Public Property Data As Date
            Public Property HoraInicio As String
            Public Property HoraTermo As String
            Public Property FK_TipoFalta As Integer
            Public Property FK_EstatutoAlunoMedidasVocacional As Integer
            Public Property PK_EstatutoAlunoMomentoRecuperadoVocacional As Integer
        End Class

        ''' <summary>
        ''' A recovery candidate: the absence's Sumario fields plus the key of a saved moment that
        ''' matches it, or 0 when no match was found.
        ''' </summary>
        Class SumarioRecuperacao
            Inherits Sumario
            Public Property PK_EstatutoAlunoMomentoRecuperadoVocacional As Integer
            ''' <summary>
            ''' Derived only from the key, e.g. 0 gives False and any positive key such as 57 gives
            ''' True.
            ''' </summary>
            ReadOnly Property Recuperado As Boolean
                Get
                    Return PK_EstatutoAlunoMomentoRecuperadoVocacional > 0
                End Get
            End Property
        End Class

        ''' <summary>
        ''' Input to GravarMedidaRecuperacao; its key picks the record that is saved and is replaced
        ''' by the stored record's key afterwards.
        ''' </summary>
        Class MedidaRecuperacao
            Public Property PK_EstatutoAlunoMedidasVocacional As Integer
            Public Property FK_Matricula As Integer
            Public Property FK_MatrizCurricular As Integer
            Public Property Data As Date
            Public Property Modalidade As String
            Public Property Avaliacao As String

            Public Property FK_TipoMedida As Integer
        End Class

        ''' <summary>
        ''' Input to GravarMomentosRecuperacao; after each save its PK holds the key of the stored
        ''' moment.
        ''' </summary>
        Class RecuperacaoMomento
            Public Property PK_EstatutoAlunoMomentoRecuperadoVocacional As Integer
            Public Property FK_EstatutoAlunoMedidasVocacional As Integer
            Public Property Data As Date
            Public Property HoraInicio As String
            Public Property HoraTermo As String
            Public Property FK_TipoFalta As Integer
            Public Property FK_MatrizModuloVocacional As Integer
        End Class

        ''' <summary>
        ''' Per-module recovery totals produced by ListarRecuperacaoFaltasPorModulo: moment counts
        ''' and hours rounded to two decimals, with type 1 rows filling the Injustificadas fields
        ''' and type 4 rows the Justificadas fields.
        ''' </summary>
        Class RecuperacaoFalta
            Public Property PK_MatrizModuloVocacional As Integer
            Public Property FaltasJustificadas As Integer
            Public Property FaltasInjustificadas As Integer
            Public Property HorasFaltasJustificadas As Double
            Public Property HorasFaltasInjustificadas As Double
        End Class

        ''' <summary>
        ''' Wraps the single enrolment in a one-item list and uses the list overload.
        ''' </summary>
        Public Function ListarEstatutoAluno(pkMatricula As Integer, pkMatrizCurricular As Integer) As List(Of EstatutoAluno)
            Return ListarEstatutoAluno({pkMatricula}.ToList, pkMatrizCurricular)
        End Function

        ''' <summary>
        ''' Lists the non-deleted measures of the given enrolments for one matrix, one item per
        ''' measure, with recovered-moment counts per absence type; the ids are inlined into an IN
        ''' list while the matrix key goes in as a parameter.
        ''' </summary>
        Public Function ListarEstatutoAluno(pkMatriculas As List(Of Integer), pkMatrizCurricular As Integer) As List(Of EstatutoAluno)
            Dim res = New List(Of EstatutoAluno)
            ' Correlated count template: the first FormatWith fills table and column names, and
            ' the escaped {{0}} survives as {0} so each later FormatWith can supply the absence
            ' type. It counts distinct values of Data + HoraInicio among the measure's non-deleted
            ' moments, so duplicate rows for the same moment count once.
            Dim filtroNumFaltasRecuperadas = "SELECT COUNT(DISTINCT(MO.{0} + MO.{1})) FROM {2} MO WHERE MO.{3} = {4} AND MO.{5} = {{0}} AND MO.{6} IS NULL".FormatWith(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Data, EstatutoAlunoMomentoRecuperadoVocacional.Columns.HoraInicio, Tables.EstatutoAlunoMomentoRecuperadoVocacional, EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_EstatutoAlunoMedidasVocacional, EstatutoAlunoMedidasVocacional.Pk_EstatutoAlunoMedidasVocacionalColumn.QualifiedName, EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_TipoFalta, EstatutoAlunoMomentoRecuperadoVocacional.Columns.DeletedOn)
            ' The joins walk matrix, offer, shift and enrolment line so a measure only appears
            ' when its enrolment has a line in that matrix; the LEFT JOINs to module rows can
            ' repeat a measure once per module line, and the GROUP BY over every selected measure
            ' column folds those repeats back to one row. The FI and FJ subqueries depend only on
            ' the measure key, so grouping leaves them valid.
            Dim sqlText As String = "SELECT " & EstatutoAlunoMedidasVocacional.Pk_EstatutoAlunoMedidasVocacionalColumn.QualifiedName & " PK, " &
                                    EstatutoAlunoMedidasVocacional.DataColumn.QualifiedName & " Data, " &
                                    Disciplina.NomeExtensoColumn.QualifiedName & " Disciplina, " &
                                    MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName & " FK_GrupoOpcaoDisciplinar, " &
                                    EstatutoAlunoMedidasVocacional.ModalidadeColumn.QualifiedName & " Modalidade, " &
                                    EstatutoAlunoMedidasVocacional.AvaliacaoColumn.QualifiedName & " Avaliacao, " &
                                    EstatutoAlunoMedidasVocacional.Fk_TipoMedidaColumn.QualifiedName & " FK_TipoMedida, " &
                                    EstatutoAlunoMedidasVocacional.Fk_MatriculaColumn.QualifiedName & " IdMatricula,(" &
                                    filtroNumFaltasRecuperadas.FormatWith(1) & ") FI, (" &
                                    filtroNumFaltasRecuperadas.FormatWith(4) & ") FJ" &
                                    " FROM " & Tables.EstatutoAlunoMedidasVocacional &
                                    " JOIN " & Tables.MatrizCurricular & " ON " & EstatutoAlunoMedidasVocacional.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName &
                                    " JOIN " & Tables.OfertaCurricular & " ON " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName &
                                    " JOIN " & Tables.OfertaTurno & " ON " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName & " = " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName &
                                    " JOIN " & Tables.LinhaMatricula & " ON " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName & " = " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName &
                                    " AND " & EstatutoAlunoMedidasVocacional.Fk_MatriculaColumn.QualifiedName & " = " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName &
                                    " LEFT JOIN " & Tables.LinhaMatriculaModuloVocacional & " ON " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatriculaModuloVocacional.Fk_LinhaMatriculaColumn.QualifiedName &
                                    " LEFT JOIN " & Tables.MatrizModuloVocacional & " ON " & LinhaMatriculaModuloVocacional.Fk_MatrizModuloVocacionalColumn.QualifiedName & " = " & MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn.QualifiedName &
                                    " AND " & LinhaMatriculaModuloVocacional.Fk_MatrizModuloVocacionalColumn.QualifiedName & " = " & MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn.QualifiedName &
                                    " AND " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = " & MatrizModuloVocacional.Fk_MatrizCurricularColumn.QualifiedName &
                                    " JOIN " & Tables.Disciplina & " ON " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName & " = " & Disciplina.Pk_DisciplinaColumn.QualifiedName &
                                    " WHERE " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " IN " & UtilService.BuildIN(pkMatriculas, "") &
                                    " AND " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = @pkMatrizCurricular " &
                                    " AND " & EstatutoAlunoMedidasVocacional.DeletedOnColumn.QualifiedName & " IS NULL" &
                                    " GROUP BY " & String.Join(", ", {EstatutoAlunoMedidasVocacional.Fk_MatriculaColumn.QualifiedName,
                                                                      EstatutoAlunoMedidasVocacional.Pk_EstatutoAlunoMedidasVocacionalColumn.QualifiedName,
                                                                      EstatutoAlunoMedidasVocacional.DataColumn.QualifiedName,
                                                                      Disciplina.NomeExtensoColumn.QualifiedName,
                                                                      MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn.QualifiedName,
                                                                      EstatutoAlunoMedidasVocacional.ModalidadeColumn.QualifiedName,
                                                                      EstatutoAlunoMedidasVocacional.AvaliacaoColumn.QualifiedName,
                                                                      EstatutoAlunoMedidasVocacional.Fk_TipoMedidaColumn.QualifiedName})
            Dim tbl = SQL.Q(BdVocacional, sqlText, SQL.Parameter(Of Integer)("pkMatrizCurricular", pkMatrizCurricular))

            For Each r As DataRow In tbl.Rows
                ' Missing values fall back to the given defaults, the date to 1900-01-01; the
                ' discipline name gets the option-group text from
                ' UtilService.ConstroiGrupoOpcaoDisciplinar appended.
                res.Add(New EstatutoAluno With {.Data = r.Try(Of Date)("Data", New Date(1900, 1, 1)),
                                                .Disciplina = r.Try("Disciplina") + UtilService.ConstroiGrupoOpcaoDisciplinar(r.Try("FK_GrupoOpcaoDisciplinar", 0), False),
                                                .Modalidade = r.Try("Modalidade"),
                                                .Avaliacao = r.Try("Avaliacao"),
                                                .FaltasInjustificadasRecuperadas = r.Try("FI", 0),
                                                .FaltasJustificadasRecuperadas = r.Try("FJ", 0),
                                                .PK_EstatutoAlunoMedidasVocacional = r.Try("PK", 0),
                                                .Tipo = r.Try("FK_TipoMedida", 0),
                                                .FK_Matricula = r.Try("IdMatricula", 0),
                                                .FK_MatrizCurricular = pkMatrizCurricular
                                                })
            Next
            Return res
        End Function
        ''' <summary>
        ''' Gathers the measures of every enrolment the student has in the matrix's course, as
        ''' returned by ListarMatriculasDoAlunoAteMatricula for pkMatricula, in a single query, then
        ''' orders the result by enrolment.
        ''' </summary>
        Public Function ListarEstatutoAlunoTodosAnos(pkAluno As Integer, pkMatrizCurricular As Integer, Optional pkMatricula As Integer = 0) As List(Of EstatutoAluno)
            Dim BLLCurso As New CurriculosService
            Dim bllMatricula As New MatriculaService
            Dim lFinal = New List(Of EstatutoAluno)
            ' A zero student or matrix key returns an empty list without touching the database.
            If pkAluno = 0 OrElse pkMatrizCurricular = 0 Then
                Return lFinal
            End If
            Dim idCurso = BLLCurso.GetCursoId(pkMatrizCurricular)

            Dim mats = bllMatricula.ListarMatriculasDoAlunoAteMatricula(pkAluno, idCurso, pkMatricula)
            ' Ordering by DataMatricula before taking each enrolment id once sets the order the
            ' final loop uses.
            Dim idsMatricula = mats.OrderBy(Function(x) x.DataMatricula).Distinct(Function(x) x.fkMatricula).ToList()
            Dim estatutos = ListarEstatutoAluno(idsMatricula, pkMatrizCurricular)
            ' Grouping by enrolment lets the loop below emit the measures year by year; an ILookup
            ' gives an empty sequence for an enrolment with no measures, so such ids add nothing
            ' rather than failing.
            Dim estatutosAgrupados = estatutos.ToLookup(Function(x) x.FK_Matricula)

            For Each idMatricula In idsMatricula
                lFinal.AddRange(estatutosAgrupados.Item(idMatricula))
            Next

            Return lFinal
        End Function


        ''' <summary>
        ''' Lists the lesson summaries of one enrolment and matrix at which the student has an
        ''' absence of one of the given types, ordered by date and start time.
        ''' </summary>
        Public Function ListarSumariosQueOAlunoFaltou(pkMatricula As Integer, pkMatrizCurricular As Integer, lIdTipoFalta As List(Of Integer)) As List(Of Sumario)
            Dim ls As List(Of Sumario) = New List(Of Sumario)
            ' An absence is tied to a summary by date, start and end time and module, with
            ' ISNULL(..., 0) letting two missing modules match each other. The description is cast
            ' to VARCHAR(8000) so it can take part in the DISTINCT, which cuts longer text at 8000
            ' characters. The final ISNULL(Fk_Situacao, 1) = 1 keeps rows with no module enrolment
            ' line as well as those whose line has situation 1.
            Dim sqlText As String = "SELECT DISTINCT " & ProfessorSumario.DataSumarioColumn.QualifiedName & " Data, " &
                                    ProfessorSumario.HoraInicioColumn.QualifiedName & " HoraInicio, " &
                                    ProfessorSumario.HoraTermoColumn.QualifiedName & " HoraTermo, " &
                                    MatrizModuloVocacional.NumeroColumn.QualifiedName & " NumModulo, " &
                                    MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn.QualifiedName & " FK_MatrizModuloVocacional, CAST( " &
                                    ProfessorSumario.DescricaoSumarioColumn.QualifiedName & " AS VARCHAR(8000)) Sumario, " &
                                    MatriculaFaltum.Fk_TipoFaltaColumn.QualifiedName & " FK_TipoFalta" &
                                    " FROM " & Tables.ProfessorSumario &
                                    " JOIN " & Tables.LinhaMatricula & " ON " & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " = " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName &
                                    " JOIN " & Tables.Matricula & " ON " & LinhaMatricula.Fk_MatriculaColumn.QualifiedName & " = " & Matricula.Pk_MatriculaColumn.QualifiedName &
                                    " JOIN " & Tables.OfertaTurno & " ON " & LinhaMatricula.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName &
                                    " AND (" & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " = " & OfertaTurno.Pk_OfertaTurnoColumn.QualifiedName &
                                    " OR " & ProfessorSumario.Fk_OfertaTurnoColumn.QualifiedName & " = 0)" &
                                    " JOIN " & Tables.OfertaCurricular & " ON " & OfertaTurno.Fk_OfertaCurricularColumn.QualifiedName & " = " & OfertaCurricular.Pk_OfertaCurricularColumn.QualifiedName &
                                    " JOIN " & Tables.MatrizCurricular & " ON " & OfertaCurricular.Fk_MatrizCurricularColumn.QualifiedName & " = " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName &
                                    " AND " & ProfessorSumario.Fk_DisciplinaColumn.QualifiedName & " = " & MatrizCurricular.Fk_DisciplinaColumn.QualifiedName &
                                    " JOIN " & Tables.MatriculaFaltum & " ON " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " = " & MatriculaFaltum.Fk_LinhaMatriculaColumn.QualifiedName &
                                    " AND " & ProfessorSumario.DataSumarioColumn.QualifiedName & " = " & MatriculaFaltum.DataFaltaColumn.QualifiedName &
                                    " AND " & ProfessorSumario.HoraInicioColumn.QualifiedName & " = " & MatriculaFaltum.HoraInicioColumn.QualifiedName &
                                    " AND " & ProfessorSumario.HoraTermoColumn.QualifiedName & " = " & MatriculaFaltum.HoraTermoColumn.QualifiedName &
                                    " AND ISNULL(" & ProfessorSumario.Fk_MatrizModuloVocacionalColumn.QualifiedName & ", 0) = ISNULL(" & MatriculaFaltum.Fk_MatrizModuloVocacionalColumn.QualifiedName & ", 0) " &
                                    " LEFT JOIN " & Tables.MatrizModuloVocacional & " ON " & ProfessorSumario.Fk_MatrizModuloVocacionalColumn.QualifiedName & " = " & MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn.QualifiedName &
                                    " AND " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = " & MatrizModuloVocacional.Fk_MatrizCurricularColumn.QualifiedName &
                                    " LEFT JOIN " & Tables.LinhaMatriculaModuloVocacional & " ON " & LinhaMatricula.Pk_LinhaMatriculaColumn.QualifiedName & " = " & LinhaMatriculaModuloVocacional.Fk_LinhaMatriculaColumn.QualifiedName &
                                    " AND " & MatrizModuloVocacional.Pk_MatrizModuloVocacionalColumn.QualifiedName & " = " & LinhaMatriculaModuloVocacional.Fk_MatrizModuloVocacionalColumn.QualifiedName &
                                    " WHERE " & Matricula.Pk_MatriculaColumn.QualifiedName & " = @pkMatricula" &
                                    " AND " & MatrizCurricular.Pk_MatrizCurricularColumn.QualifiedName & " = @pkMatrizCurricular " &
                                    " AND " & MatriculaFaltum.Fk_TipoFaltaColumn.QualifiedName & " IN (" & lIdTipoFalta.ToCsv & ")" &
                                    " AND ISNULL(" & LinhaMatriculaModuloVocacional.Fk_SituacaoColumn.QualifiedName & ", 1) = 1" &
                                    " ORDER BY " & String.Join(", ", {ProfessorSumario.DataSumarioColumn.QualifiedName, ProfessorSumario.HoraInicioColumn.QualifiedName})
            ' The type ids are inlined with ToCsv, while the enrolment and matrix keys go in as
            ' parameters; the table is disposed when the loop ends.
            Using dt As DataTable = SQL.Q(BdVocacional, sqlText, SQL.Parameter("pkMatricula", pkMatricula), SQL.Parameter("pkMatrizCurricular", pkMatrizCurricular))
                ' The absence types are looked up once for the distinct FK_TipoFalta values
                ' instead of once per row.
                Dim dList As Dictionary(Of Integer, GalmelioDal.DALMISI.TipoFaltum) = UtilService.HashTipoFalta(dt.Distinct("FK_TipoFalta"))
                For Each r As DataRow In dt.Rows
                    Dim FK_TipoFalta As Integer = r.Try("FK_TipoFalta", 0)
                    ' Letter and key of the type come from the looked-up record rather than from
                    ' the row.
                    Dim tp As GalmelioDal.DALMISI.TipoFaltum = dList.Item(FK_TipoFalta)
                    ls.Add(New Sumario With {.Data = r.Try(Of Date)("Data", New Date(1900, 1, 1)),
                                             .NumModulo = r.Try("NumModulo", 0),
                                             .Descricao = r.Try("Sumario"),
                                             .TipoFalta = tp.Letra,
                                             .HoraInicio = r.Try("HoraInicio"),
                                             .HoraTermo = r.Try("HoraTermo"),
                                             .FK_TipoFalta = tp.Pk_TipoFalta,
                                             .FK_MatrizModuloVocacional = r.Try("FK_MatrizModuloVocacional", 0),
                                             .FK_Matricula = pkMatricula
                                             })
                Next
            End Using
            Return ls
        End Function

        ''' <summary>
        ''' Returns every non-deleted recovered moment of the enrolment and matrix, along with the
        ''' key of its non-deleted measure; the DISTINCT includes the moment key, so it only drops
        ''' fully identical rows.
        ''' </summary>
        Public Function ListarMomentosRecuperados(pkMatricula As Integer, pkMatrizCurricular As Integer) As List(Of MomentoRecuperado)
            Return DB.Select({"DISTINCT " & EstatutoAlunoMomentoRecuperadoVocacional.DataColumn.QualifiedName & " Data",
                              EstatutoAlunoMomentoRecuperadoVocacional.HoraInicioColumn.QualifiedName & " HoraInicio",
                              EstatutoAlunoMomentoRecuperadoVocacional.HoraTermoColumn.QualifiedName & " HoraTermo",
                              EstatutoAlunoMomentoRecuperadoVocacional.Fk_TipoFaltaColumn.QualifiedName & " FK_TipoFalta",
                              EstatutoAlunoMedidasVocacional.Pk_EstatutoAlunoMedidasVocacionalColumn.QualifiedName & " FK_EstatutoAlunoMedidasVocacional",
                              EstatutoAlunoMomentoRecuperadoVocacional.Pk_EstatutoAlunoMomentoRecuperadoVocacionalColumn.QualifiedName & " PK_EstatutoAlunoMomentoRecuperadoVocacional"
                              }).From(EstatutoAlunoMedidasVocacional.Schema) _
                                .InnerJoin(EstatutoAlunoMomentoRecuperadoVocacional.Fk_EstatutoAlunoMedidasVocacionalColumn, EstatutoAlunoMedidasVocacional.Pk_EstatutoAlunoMedidasVocacionalColumn) _
                                .Where(EstatutoAlunoMedidasVocacional.Columns.Fk_Matricula).IsEqualTo(pkMatricula) _
                                .And(EstatutoAlunoMedidasVocacional.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular) _
                                .And(EstatutoAlunoMedidasVocacional.DeletedOnColumn).IsNull _
                                .And(EstatutoAlunoMomentoRecuperadoVocacional.DeletedOnColumn).IsNull _
                                .ExecuteTypedList(Of MomentoRecuperado)
        End Function

        ''' <summary>
        ''' Builds the list of absences that can be recovered under one measure, or already are. The
        ''' absence query always uses types 1 and 4; the lIdTiposFalta argument only decides which
        ''' absences with no matching saved moment are kept.
        ''' </summary>
        Public Function ListarSumariosPorRecuperarMaisRecuperadosDoEstatuto(pkMatricula As Integer, pkMatrizCurricular As Integer, pkEstatutoAlunoMedidasVocacional As Integer, lIdTiposFalta As List(Of Integer)) As List(Of SumarioRecuperacao)
            Dim lTiposFalta = {1, 4}.ToList
            Dim tmp = ListarSumariosQueOAlunoFaltou(pkMatricula, pkMatrizCurricular, lTiposFalta)
            ' All moments of the enrolment and matrix are loaded, whatever measure they belong to,
            ' because both the removal and the match below need them.
            Dim momentos = ListarMomentosRecuperados(pkMatricula, pkMatrizCurricular)
            ' Moments of other measures; the Where is lazy and gets evaluated again inside each
            ' RemoveAll test.
            Dim mr = momentos.Where(Function(x) x.FK_EstatutoAlunoMedidasVocacional <> pkEstatutoAlunoMedidasVocacional)
            ' Drops absences already recovered under a different measure, matching date (day
            ' only), start, end and type, so the same absence cannot be listed under two measures.
            tmp.RemoveAll(Function(x) mr.Where(Function(y) x.Data.Date = y.Data.Date AndAlso x.HoraInicio = y.HoraInicio AndAlso x.HoraTermo = y.HoraTermo AndAlso x.FK_TipoFalta = y.FK_TipoFalta).Count > 0)

            Dim lRes = New List(Of SumarioRecuperacao)
            For Each item As Sumario In tmp
                ' Finds a saved moment at the same day and times with any type in {1, 4}; when
                ' found, its key marks the absence as recovered.
                Dim tm = momentos.Find(Function(x) x.Data.Date = item.Data.Date AndAlso
                                                   x.HoraInicio = item.HoraInicio AndAlso
                                                   x.HoraTermo = item.HoraTermo AndAlso
                                                   lTiposFalta.Contains(x.FK_TipoFalta) _
                                     )
                Dim PK_EstatutoAlunoMomentoRecuperadoVocacional As Integer = 0
                If tm IsNot Nothing Then
                    PK_EstatutoAlunoMomentoRecuperadoVocacional = tm.PK_EstatutoAlunoMomentoRecuperadoVocacional
                Else
                    ' Only absences with no matching moment are filtered by type: with
                    ' lIdTiposFalta = {1}, an unmatched type 4 absence is skipped, while a type 4
                    ' absence that has a matching moment is still returned with that moment's key.
                    If Not lIdTiposFalta.Contains(item.FK_TipoFalta) Then
                        Continue For
                    End If
                End If

                lRes.Add(New SumarioRecuperacao With {.Data = item.Data,
                                                      .Descricao = item.Descricao,
                                                      .FK_TipoFalta = item.FK_TipoFalta,
                                                      .HoraInicio = item.HoraInicio,
                                                      .HoraTermo = item.HoraTermo,
                                                      .NumModulo = item.NumModulo,
                                                      .TipoFalta = item.TipoFalta,
                                                      .PK_EstatutoAlunoMomentoRecuperadoVocacional = PK_EstatutoAlunoMomentoRecuperadoVocacional,
                                                      .FK_MatrizModuloVocacional = item.FK_MatrizModuloVocacional,
                                                      .FK_Matricula = pkMatricula
                                                      })
            Next
            Return lRes
        End Function

        ''' <summary>
        ''' Multi-enrolment form of the candidate listing: works out which enrolments and absence
        ''' types apply to the course, then concatenates the per-enrolment results in enrolment
        ''' order.
        ''' </summary>
        Public Function ListarSumariosPorRecuperarMaisRecuperadosDoEstatutoTodosAnosCurso(pkAluno As Integer, pkMatrizCurricular As Integer, pkEstatutoAlunoMedidasVocacional As Integer, Optional pkMatricula As Integer = 0) As List(Of SumarioRecuperacao)
            Dim BLLCurso As New CurriculosService
            Dim BLLCursoSecundario As New EnsinoSecundario.CurriculosService
            Dim BLLMatricula As New MatriculaService

            Dim lRes As New List(Of SumarioRecuperacao)
            ' A zero student or matrix key returns an empty list straight away.
            If pkAluno = 0 OrElse pkMatrizCurricular = 0 Then
                Return lRes
            End If
            Dim idCurso = BLLCurso.GetCursoId(pkMatrizCurricular)

            Dim bllTurma As New TurmaServiceNovoLayout

            ' The returned dictionary is indexed directly with the vocational and CEF levels to
            ' decide the branch below.
            Dim dictNv = bllTurma.VerificaNivelPeloCurso(idCurso)
            Dim eVocacional = dictNv(NivelEnsino.Vocacional)
            Dim eCEF = dictNv(NivelEnsino.CEF)

            Dim idsMatriculas As New List(Of Integer)
            Dim FiltroFaltas As New List(Of Integer)
            ' Vocational and CEF courses use types 1 and 4 over every enrolment up to pkMatricula,
            ' sorted by enrolment date with each id kept once.
            If eVocacional OrElse (eCEF) Then
                FiltroFaltas = {1, 4}.ToList
                Dim mats = BLLMatricula.ListarMatriculasDoAlunoAteMatricula(pkAluno, idCurso, pkMatricula)
                idsMatriculas = mats.OrderBy(Function(x) x.DataMatricula).Distinct(Function(x) x.fkMatricula).ToList()

                ' When a specific enrolment is given, its class's ConfigTurmaSumario decides the
                ' scope: with CalcularFaltasCEFPorCurso off, only that enrolment is used rather
                ' than the whole course.
                If pkMatricula <> 0 Then
                    Dim bllMatriculaNE = New MatriculasNovoLayoutService()

                    Dim _matricula = bllMatriculaNE.DaMatriculaETurmaPelaMatricula(pkMatricula)
                    Dim _config = New DadosExtraTurmaService().[Get](Of GalmelioDal.DataStructRegular.ConfigTurmaSumario)(_matricula.Pk_Turma)

                    If Not _config.CalcularFaltasCEFPorCurso Then
                        idsMatriculas = {pkMatricula}.ToList
                    End If
                End If
            Else
                ' Any other course uses only pkMatricula, with types 1 and 4 when
                ' VerificaCursoECientificoTecnologico holds for it and type 1 otherwise; when
                ' pkMatricula was left at 0, the single id queried is 0.
                If BLLCursoSecundario.VerificaCursoECientificoTecnologico(idCurso) Then
                    FiltroFaltas = {1, 4}.ToList
                    idsMatriculas.Add(pkMatricula)
                Else
                    FiltroFaltas = {1}.ToList
                    idsMatriculas.Add(pkMatricula)
                End If
            End If

            For Each idMatricula In idsMatriculas
                ' The same measure key is passed for every enrolment, so absences recovered by
                ' other measures are excluded in each year.
                lRes.AddRange(ListarSumariosPorRecuperarMaisRecuperadosDoEstatuto(idMatricula, pkMatrizCurricular, pkEstatutoAlunoMedidasVocacional, FiltroFaltas))
            Next

            Return lRes
        End Function

        ''' <summary>
        ''' Inserts or updates a measure from the given object and returns its key, also writing
        ''' that key back into medida so the caller's object reflects the stored record.
        ''' </summary>
        Public Function GravarMedidaRecuperacao(ByRef medida As MedidaRecuperacao, user As String, ip As String) As Integer
            Dim klog As New LogService(user, ip)
            Dim tbl As New EstatutoAlunoMedidasVocacional(medida.PK_EstatutoAlunoMedidasVocacional)
            ' SetLog receives the record before any of its fields are overwritten.
            klog.SetLog(Of EstatutoAlunoMedidasVocacional)("CFC1F359-6045-4E0E-8F83-CB7F53185B3F", tbl)
            tbl.Data = medida.Data
            tbl.Fk_Matricula = medida.FK_Matricula
            tbl.Fk_MatrizCurricular = medida.FK_MatrizCurricular
            tbl.Fk_TipoMedida = medida.FK_TipoMedida
            ' Text is cut to the column's MaxLength before saving; with a MaxLength of 10,
            ' "abcdefghijkl" would be stored as "abcdefghij".
            tbl.Modalidade = Left(medida.Modalidade, EstatutoAlunoMedidasVocacional.ModalidadeColumn.MaxLength)
            tbl.Avaliacao = Left(medida.Avaliacao, EstatutoAlunoMedidasVocacional.AvaliacaoColumn.MaxLength)

            tbl.Save(UtilService.BuildBySubSonic(user, ip, 50))
            ' Read after Save so that a newly inserted record yields its generated key.
            medida.PK_EstatutoAlunoMedidasVocacional = tbl.Pk_EstatutoAlunoMedidasVocacional
            Return tbl.Pk_EstatutoAlunoMedidasVocacional
        End Function

        ''' <summary>
        ''' Logs the moment record under its key, then deletes it through the
        ''' EstatutoAlunoMomentoRecuperadoVocacional.Delete call.
        ''' </summary>
        Public Sub ApagarMomentoRecuperado(pkEstatutoAlunoMomentoRecuperadoVocacional As Integer, user As String, ip As String)
            Dim klog As New LogService(user, ip)
            klog.SetLog(Of EstatutoAlunoMomentoRecuperadoVocacional)("2EF7598A-63F5-430F-918E-EDD79281EDD4", New EstatutoAlunoMomentoRecuperadoVocacional(pkEstatutoAlunoMomentoRecuperadoVocacional))
            EstatutoAlunoMomentoRecuperadoVocacional.Delete(pkEstatutoAlunoMomentoRecuperadoVocacional)
        End Sub

        ''' <summary>
        ''' Saves one moment through the batch method; the key update lands on the same object the
        ''' caller holds.
        ''' </summary>
        Public Sub GravarMomentoRecuperacao(ByRef momento As RecuperacaoMomento, user As String, ip As String)
            GravarMomentosRecuperacao({momento}, user, ip)
        End Sub

        ''' <summary>
        ''' Saves each moment in turn, one Save per item, logging each record before its fields
        ''' change; if a save throws, the items before it remain saved.
        ''' </summary>
        Public Sub GravarMomentosRecuperacao(momento As IEnumerable(Of RecuperacaoMomento), user As String, ip As String)
            Dim klog As New LogService(user, ip)
            For Each item In momento
                Dim tbl As New EstatutoAlunoMomentoRecuperadoVocacional(item.PK_EstatutoAlunoMomentoRecuperadoVocacional)
                klog.SetLog(Of EstatutoAlunoMomentoRecuperadoVocacional)("9ADFC5C8-DFCC-4220-88A8-1717EBCA4E26", tbl)
                tbl.Data = item.Data
                tbl.Fk_EstatutoAlunoMedidasVocacional = item.FK_EstatutoAlunoMedidasVocacional
                tbl.Fk_TipoFalta = item.FK_TipoFalta
                tbl.HoraInicio = item.HoraInicio
                tbl.HoraTermo = item.HoraTermo
                tbl.Fk_MatrizModuloVocacional = item.FK_MatrizModuloVocacional
                tbl.Save(UtilService.BuildBySubSonic(user, ip, 50))
                ' Writing the key back lets callers link follow-up work to the stored moment, and
                ' a second call with the same item updates it instead of inserting again.
                item.PK_EstatutoAlunoMomentoRecuperadoVocacional = tbl.Pk_EstatutoAlunoMomentoRecuperadoVocacional
            Next
        End Sub

        ''' <summary>
        ''' Deletes a measure together with its moments: each moment goes through
        ''' ApagarMomentoRecuperado, so it gets its own log entry, and the measure is deleted only
        ''' after all of them.
        ''' </summary>
        Public Sub ApagarMedidaRecuperacao(pk As Integer, user As String, ip As String)
            Dim klog As New LogService(user, ip)
            klog.SetLog(Of EstatutoAlunoMedidasVocacional)("D77A5ABE-531A-4CC0-876E-003B5FD196DC", New EstatutoAlunoMedidasVocacional(pk))

            ' The collection is loaded by the measure foreign key alone, without a DeletedOn
            ' condition.
            For Each mr In (New EstatutoAlunoMomentoRecuperadoVocacionalCollection).Where(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_EstatutoAlunoMedidasVocacional, pk).Load()
                ApagarMomentoRecuperado(mr.Pk_EstatutoAlunoMomentoRecuperadoVocacional, user, ip)
            Next
            EstatutoAlunoMedidasVocacional.Delete(pk)
        End Sub

        ''' <summary>
        ''' Enrolment-only form; a matrix key of 0 leaves the matrix filter out.
        ''' </summary>
        Public Function ListarRecuperacaoFaltasPorModulo(pkMatricula As Integer) As List(Of RecuperacaoFalta)
            Return ListarRecuperacaoFaltasPorModulo(pkMatricula, 0)
        End Function

        ''' <summary>
        ''' Takes this enrolment's list from the dictionary result, or a new empty list when the
        ''' enrolment had no recovered moments.
        ''' </summary>
        Public Function ListarRecuperacaoFaltasPorModulo(pkMatricula As Integer, pkMatrizCurricular As Integer) As List(Of RecuperacaoFalta)
            Return ListarRecuperacaoFaltasPorModulo({pkMatricula}, pkMatrizCurricular, 0).Try(pkMatricula,
                                                                                              New List(Of RecuperacaoFalta)
                                                                                              )
        End Function

        ''' <summary>
        ''' Totals recovered moments per enrolment and module, returning one list per enrolment that
        ''' has at least one row; enrolments with none are left out of the dictionary. A zero matrix
        ''' or module key means that filter is not applied.
        ''' </summary>
        Public Function ListarRecuperacaoFaltasPorModulo(pkMatriculas As IEnumerable(Of Integer), Optional pkMatrizCurricular As Integer = 0, Optional pkMatrizModuloVocacional As Integer = 0) As Dictionary(Of Integer, List(Of RecuperacaoFalta))
            Dim dict As New Dictionary(Of Tuple(Of Integer, Integer), RecuperacaoFalta)
            Dim restmp As Tuple(Of Integer, Integer)
            ' Groups non-deleted moments of non-deleted measures by enrolment, module and absence
            ' type, counting the moments and summing DATEDIFF in minutes between start and end.
            Dim tbl = DB.Select(New Aggregate(EstatutoAlunoMedidasVocacional.Columns.Fk_Matricula, EstatutoAlunoMedidasVocacional.Columns.Fk_Matricula, AggregateFunction.GroupBy), New Aggregate(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_MatrizModuloVocacional, EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_MatrizModuloVocacional, AggregateFunction.GroupBy), New Aggregate(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_TipoFalta, EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_TipoFalta, AggregateFunction.GroupBy), New Aggregate(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_TipoFalta, "TotalFaltas", AggregateFunction.Count), New Aggregate("DATEDIFF(MI," & EstatutoAlunoMomentoRecuperadoVocacional.Columns.HoraInicio & ", " & EstatutoAlunoMomentoRecuperadoVocacional.Columns.HoraTermo & ")", "TotalMinutos", AggregateFunction.Sum)).From(EstatutoAlunoMedidasVocacional.Schema).InnerJoin(EstatutoAlunoMomentoRecuperadoVocacional.Fk_EstatutoAlunoMedidasVocacionalColumn, EstatutoAlunoMedidasVocacional.Pk_EstatutoAlunoMedidasVocacionalColumn).Where(EstatutoAlunoMedidasVocacional.Columns.Fk_Matricula).[In](pkMatriculas).And(EstatutoAlunoMedidasVocacional.DeletedOnColumn).IsNull.And(EstatutoAlunoMomentoRecuperadoVocacional.DeletedOnColumn).IsNull
            ' The optional filters are added to the same query builder in place; the value
            ' returned by And is not reassigned.
            If pkMatrizCurricular > 0 Then
                tbl.And(EstatutoAlunoMedidasVocacional.Columns.Fk_MatrizCurricular).IsEqualTo(pkMatrizCurricular)
            End If

            If pkMatrizModuloVocacional > 0 Then
                tbl.And(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_MatrizModuloVocacional).IsEqualTo(pkMatrizModuloVocacional)
            End If
            Dim tb = tbl.ExecuteDataSet().Tables(0)
            For Each r As DataRow In tb.Rows
                Dim fkModuloVocacional = r.Try(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_MatrizModuloVocacional, 0)
                Dim fkMatriculaAluno = r.Try(EstatutoAlunoMedidasVocacional.Columns.Fk_Matricula, 0)
                Dim fkTipoFalta = r.Try(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_TipoFalta, 0)
                ' Module and enrolment, with 0 used when a value is missing, form the key, so rows
                ' that differ only in absence type merge into one RecuperacaoFalta.
                restmp = Tuple.Create(fkMatriculaAluno, fkModuloVocacional)
                ' Reuses the object already made for this key, or starts a new one with zero
                ' totals.
                Dim rf As RecuperacaoFalta = dict.Try(restmp, New RecuperacaoFalta)
                rf.PK_MatrizModuloVocacional = fkModuloVocacional
                Select Case fkTipoFalta
                    Case 1
                        rf.FaltasInjustificadas = r.Try("TotalFaltas", 0)
                        ' Minutes are turned into hours rounded to two decimals, e.g. 135 minutes
                        ' gives 2.25 and 100 minutes gives 1.67.
                        rf.HorasFaltasInjustificadas = Math.Round(TimeSpan.FromMinutes(r.Try(Of Double)("TotalMinutos", 0)).TotalHours, 2)
                    Case 4
                        rf.FaltasJustificadas = r.Try("TotalFaltas", 0)
                        rf.HorasFaltasJustificadas = Math.Round(TimeSpan.FromMinutes(r.Try(Of Double)("TotalMinutos", 0)).TotalHours, 2)
                End Select
                ' Types other than 1 and 4 still create or keep an entry for the module, with zero
                ' counts.
                dict.Item(restmp) = rf
            Next

            ' Regroups the (enrolment, module) entries by enrolment into lists for the returned
            ' dictionary.
            Return dict.GroupBy(Function(x) x.Key.Item1).ToDictionary(Function(k) k.Key, Function(v) v.Select(Function(x) x.Value).ToList())
        End Function

        ''' <summary>
        ''' Totals the moments of one absence type pair recovered for a student in one matrix across
        ''' all of the student's enrolments, reached by joining Matricula on Fk_Aluno.
        ''' </summary>
        Public Function DaTotalFaltasRecuperadasByAluno(idAluno As Integer, pkMatrizCurricular As Integer) As TotalFaltasRecuperadas
            Dim totalFaltasJ As Integer = 0
            Dim totalFaltasIJ As Integer = 0
            Dim totalHorasJ As New TimeSpan
            Dim totalHorasIJ As New TimeSpan

            ' Placeholders {0} to {12} are filled by FormatWith with table and column names; only
            ' the student and matrix keys are SQL parameters.
            Dim sqlText As String = "SELECT P.{0}, COUNT(P.{1}) AS TotalFaltas, " & _
                                    "SUM(DATEDIFF(MI, P.{2}, P.{3})) AS TotalMinutos " & _
                                    "FROM {4} EA " & _
                                    "INNER JOIN {5} P ON P.{6} = EA.{7} " & _
                                    "INNER JOIN {8} M ON M.{9} = EA.{10} " & _
                                    "WHERE M.{11} = @fkAluno AND EA.{12} = @fkMatrizCurricular " & _
                                    "GROUP BY P.{0}"

            Dim dt As DataTable = SQL.Q(BdVocacional, sqlText.FormatWith(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_TipoFalta,
                                                                         EstatutoAlunoMomentoRecuperadoVocacional.Columns.Pk_EstatutoAlunoMomentoRecuperadoVocacional,
                                                                         EstatutoAlunoMomentoRecuperadoVocacional.Columns.HoraInicio,
                                                                         EstatutoAlunoMomentoRecuperadoVocacional.Columns.HoraTermo,
                                                                         Tables.EstatutoAlunoMedidasVocacional,
                                                                         Tables.EstatutoAlunoMomentoRecuperadoVocacional,
                                                                         EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_EstatutoAlunoMedidasVocacional,
                                                                         EstatutoAlunoMedidasVocacional.Columns.Pk_EstatutoAlunoMedidasVocacional,
                                                                         Tables.Matricula,
                                                                         Matricula.Columns.Pk_Matricula,
                                                                         EstatutoAlunoMedidasVocacional.Columns.Fk_Matricula,
                                                                         Matricula.Columns.Fk_Aluno,
                                                                         EstatutoAlunoMedidasVocacional.Columns.Fk_MatrizCurricular), New SqlParameter("fkAluno", idAluno), _
                                                                         New SqlParameter("fkMatrizCurricular", pkMatrizCurricular))

            For Each r As DataRow In dt.Rows
                Dim totalFaltas As Integer = r.Try("TotalFaltas", 0)
                Dim totalHoras As TimeSpan = TimeSpan.FromMinutes(r.Try(Of Double)("TotalMinutos", 0))
                Dim tipoFalta As Integer = r.Try(EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_TipoFalta, 0)

                ' Type 1 rows add to the FI totals and type 4 rows to the FJ totals; rows of other
                ' types are ignored.
                Select Case tipoFalta
                    Case 1
                        totalFaltasIJ += totalFaltas
                        totalHorasIJ += totalHoras

                    Case 4
                        totalFaltasJ += totalFaltas
                        totalHorasJ += totalHoras

                End Select
            Next

            Return New TotalFaltasRecuperadas With {.TotalFI = totalFaltasIJ,
                                                    .TotalFJ = totalFaltasJ,
                                                    .TotalHorasFI = totalHorasIJ,
                                                    .TotalHorasFJ = totalHorasJ
                                                    }
        End Function

        ''' <summary>
        ''' Single enrolment and matrix form; returns an empty TotalFaltasRecuperadas, with zero
        ''' totals, when the pair has no recovered moments.
        ''' </summary>
        Public Function DaTotalFaltasRecuperadasByMatricula(pkMatricula As Integer, pkMatrizCurricular As Integer) As TotalFaltasRecuperadas
            Dim res = DaTotalFaltasRecuperadasByMatriculas({pkMatricula}.ToList, {pkMatrizCurricular}.ToList).FirstOrDefault
            If res IsNot Nothing Then
                Return res
            End If
            Return New TotalFaltasRecuperadas
        End Function

        ''' <summary>
        ''' Returns one TotalFaltasRecuperadas for each (enrolment, matrix) pair that has at least
        ''' one non-deleted moment under a non-deleted measure; pairs with none produce no item.
        ''' </summary>
        Public Function DaTotalFaltasRecuperadasByMatriculas(pkMatriculas As List(Of Integer), pkMatrizCurriculares As List(Of Integer)) As List(Of TotalFaltasRecuperadas)
            Dim lRes As New List(Of TotalFaltasRecuperadas)

            ' A null or empty enrolment list returns an empty list, which also keeps an empty IN
            ' clause out of the SQL.
            If pkMatriculas Is Nothing OrElse Not pkMatriculas.Any Then
                Return lRes
            End If

            ' The enrolment ids are inlined through BuildIN; the rows are grouped by enrolment,
            ' matrix and absence type further down.
            Dim sqlText As String = "SELECT EA." & EstatutoAlunoMedidasVocacional.Columns.Fk_Matricula &
                                    ",EA." & EstatutoAlunoMedidasVocacional.Columns.Fk_MatrizCurricular &
                                    ",P." & EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_TipoFalta &
                                    " ,COUNT(P." & EstatutoAlunoMomentoRecuperadoVocacional.Columns.Pk_EstatutoAlunoMomentoRecuperadoVocacional & ") AS TotalFaltas, " &
                                    "SUM(DATEDIFF(MI, P." & EstatutoAlunoMomentoRecuperadoVocacional.Columns.HoraInicio & ", P." & EstatutoAlunoMomentoRecuperadoVocacional.Columns.HoraTermo & ")) AS TotalMinutos " &
                                    "FROM " & Tables.EstatutoAlunoMedidasVocacional & " EA " &
                                    "INNER JOIN " & Tables.EstatutoAlunoMomentoRecuperadoVocacional & " P ON P." & EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_EstatutoAlunoMedidasVocacional & " = EA." & EstatutoAlunoMedidasVocacional.Columns.Pk_EstatutoAlunoMedidasVocacional & " " &
                                    "WHERE EA." & EstatutoAlunoMedidasVocacional.Columns.DeletedOn & " IS NULL AND P." & EstatutoAlunoMomentoRecuperadoVocacional.Columns.DeletedOn & " IS NULL" &
                                    " AND EA." & EstatutoAlunoMedidasVocacional.Columns.Fk_Matricula & " IN " & UtilService.BuildIN(pkMatriculas, "")

            ' The matrix filter is applied only when a non-empty list is given; otherwise every
            ' matrix of the enrolments is included.
            If pkMatrizCurriculares IsNot Nothing AndAlso pkMatrizCurriculares.Any Then
                sqlText &= " AND EA." & EstatutoAlunoMedidasVocacional.Columns.Fk_MatrizCurricular & " IN " & UtilService.BuildIN(pkMatrizCurriculares, "")
            End If

            sqlText &= " GROUP BY EA." & EstatutoAlunoMedidasVocacional.Columns.Fk_Matricula &
                       ",EA." & EstatutoAlunoMedidasVocacional.Columns.Fk_MatrizCurricular &
                       ",P." & EstatutoAlunoMomentoRecuperadoVocacional.Columns.Fk_TipoFalta

            ' ToTypedList fills TotalFaltasHelper, so the selected column names and the
            ' TotalFaltas and TotalMinutos aliases have to match its property names.
            Dim lTotaisFaltas = SQL.Q(BdVocacional, sqlText, SQL.EmptyParam).ToTypedList(Of TotalFaltasHelper)()

            ' Regroups the per-type rows first by enrolment, then by matrix, so each pair's type
            ' rows are merged into one result.
            For Each item In lTotaisFaltas.GroupBy(Function(x) x.Fk_Matricula)
                Dim idMatricula = item.Key

                For Each itemDeMatriz In item.GroupBy(Function(x) x.Fk_MatrizCurricular)
                    Dim idMatrizCurricular = itemDeMatriz.Key

                    Dim totalFaltasJ As Integer = 0
                    Dim totalFaltasIJ As Integer = 0
                    Dim totalHorasJ As New TimeSpan
                    Dim totalHorasIJ As New TimeSpan

                    For Each itemFalta In itemDeMatriz
                        Dim totalFaltas As Integer = itemFalta.TotalFaltas
                        Dim totalHoras As TimeSpan = TimeSpan.FromMinutes(itemFalta.TotalMinutos)
                        Dim tipoFalta As Integer = itemFalta.Fk_TipoFalta

                        ' Worked example: rows (type 1, 3 moments, 90 minutes) and (type 4, 2
                        ' moments, 60 minutes) give TotalFI 3 with 1:30 hours and TotalFJ 2 with
                        ' 1:00; rows of any other type add nothing.
                        If tipoFalta = 1 Then
                            totalFaltasIJ += totalFaltas
                            totalHorasIJ += totalHoras

                        ElseIf tipoFalta = 4 Then
                            totalFaltasJ += totalFaltas
                            totalHorasJ += totalHoras
                        End If
                    Next

                    ' IsFromVocacional is set on each item built here, together with the enrolment
                    ' and matrix keys.
                    Dim totais As New TotalFaltasRecuperadas With {
                        .IsFromVocacional = True,
                        .IdMatricula = idMatricula,
                        .IdMatrizCurricular = idMatrizCurricular,
                        .TotalFI = totalFaltasIJ,
                        .TotalFJ = totalFaltasJ,
                        .TotalHorasFI = totalHorasIJ,
                        .TotalHorasFJ = totalHorasJ
                    }
                    lRes.Add(totais)
                Next
            Next
            Return lRes
        End Function

        ''' <summary>
        ''' Row shape for the grouped query in DaTotalFaltasRecuperadasByMatriculas; TotalMinutos is
        ''' a Double so it can go straight into TimeSpan.FromMinutes.
        ''' </summary>
        Private Class TotalFaltasHelper
            Public Property Fk_Matricula As Integer
            Public Property Fk_MatrizCurricular As Integer
            Public Property Fk_TipoFalta As Integer
            Public Property TotalFaltas As Integer
            Public Property TotalMinutos As Double
        End Class
    End Class
End Namespace
