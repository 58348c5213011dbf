' Query helpers for a class (turma) and the data built around it: curricular offers, matrix
' entries, shift offers (OfertaTurno), teacher offers, the class director and joint-lesson groups.
' Most methods build SubSonic queries that walk OfertaTurno → OfertaCurricular → MatrizCurricular.
' They filter by the class's Fk_Turma and by discipline, then return a first cell, a distinct id
' list or a DataTable. Other methods load entity records by key and read or format their
' properties. The methods keep no state between calls. Only
' DaListaDisciplinasTurmaComTurnosProfActivos and DaListaConjuntoTurmasEOfertaTurnos chain several
' steps, and those steps must run in the order written.
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT
Imports SubSonic
Imports System.Data.SqlClient
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs
Imports System.ServiceModel
Imports i9.relatorios.consulta
Imports i9.Services
Imports ICSharpCode.SharpZipLib.Zip
Imports MilaLia.Core
Imports System.Text.RegularExpressions

Namespace EnsinoBasico
    Partial Public Class TurmaService


        Public Function DaTipoAvaliacaoDisciplinaTurma(ByVal pkTurma As Integer, pkDisciplina As Integer) As Integer

            ' Grouping by Fk_TipoAvaliacao yields one row per distinct non-zero evaluation type
            ' among the class's offers for that discipline. The query has no ordering, so if the
            ' offers carry more than one type, which one comes back depends on the database.
            Dim dt As DataTable = DB.Select(New Aggregate(DistribuicaoCurricular.Fk_TipoAvaliacaoColumn, "Fk_TipoAvaliacao", AggregateFunction.GroupBy)).From(OfertaCurricular.Schema) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(DistribuicaoCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(DistribuicaoCurricular.Columns.Fk_TipoAvaliacao).IsNotEqualTo(0) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).ExecuteDataSet().Tables(0)
            Return dt.FirstCell(0)

        End Function


        Public Function VerificaDisciplinaTemTurno(ByVal pkOfertaTurno As Integer) As Boolean
            ' Non-positive ids return False without touching the database.
            If pkOfertaTurno <= 0 Then Return False

            ' The self-join counts every shift row that shares the given shift's curricular offer,
            ' the given row included. For example, an offer split into shifts 10 and 11 gives 2
            ' when queried with 10. An offer with a single shift gives 1, and an unknown id gives
            ' 0.
            Dim query As String = "select Count(a.PK_OfertaTurno) t from M_OfertaTurno a
                      join M_OfertaTurno b on a.FK_OfertaCurricular = b.FK_OfertaCurricular
                      where a.PK_OfertaTurno = @idOfertaTurno"
            ' The id is passed as a SQL parameter, not concatenated. The result is True only when
            ' the offer has at least two shifts.
            Return SQL.S(Of Integer)([Shared].BdItem.Ei, query, SQL.Parameter("idOfertaTurno", pkOfertaTurno)) > 1

        End Function

        Public Function VerificaAnoDoMesmoCiclo(ByVal pkAno1 As Integer, pkAno2 As Integer) As Boolean
            'VERIFICA SE OS DOIS ANOS ESTAO NO MESMO CICLO

            Dim ano1 As New NomeAnoEscolar(pkAno1)
            Dim ano2 As New NomeAnoEscolar(pkAno2)
            ' Cycle equality is decided only by Fk_NivelEnsino; no other property of the two years
            ' is compared.
            If ano1.Fk_NivelEnsino = ano2.Fk_NivelEnsino Then Return True

            Return False
        End Function

        Public Function DaListaOfertaTurnoDisciplinaTurma(ByVal pkTurma As Integer, pkDisciplina As Integer) As List(Of Integer)

            ' Returns shift-offer ids for the class and discipline across all option groups.
            ' Grouping on the key plus Distinct gives each id once.
            Return DB.Select(New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy)).From(OfertaTurno.Schema) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina).ExecuteDataSet().Tables(0).Distinct("IDOfertaTurno")

        End Function

        ''' <summary>
        ''' Retorna lista de ids de ofertaTurno associados à turma, disciplina e grupo opção
        ''' </summary>
        ''' <param name="pkTurma"></param>
        ''' <param name="pkDisciplina"></param>
        ''' <param name="pkGrupoOpcao"></param>
        ''' <returns></returns>
        Public Function DaListaOfertaTurnoDisciplinaTurma(ByVal pkTurma As Integer, pkDisciplina As Integer, pkGrupoOpcao As Integer) As List(Of Integer)

            ' Same as the two-argument overload, but only matrix entries of the given option group
            ' (Fk_GrupoOpcaoDisciplinar) are kept.
            Return DB.Select(New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy)).From(OfertaTurno.Schema) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pkGrupoOpcao).ExecuteDataSet().Tables(0).Distinct("IDOfertaTurno")

        End Function

        ''' <summary>
        ''' Retorna lista de ids de ofertaTurno associados à turma, disciplina e número de turno
        ''' </summary>
        ''' <param name="pkTurma"></param>
        ''' <param name="pkDisciplina"></param>
        ''' <param name="turno"></param>
        ''' <returns></returns>
        Public Function DaListaOfertaTurnoDisciplinaTurmaTurno(ByVal pkTurma As Integer, pkDisciplina As Integer, turno As Integer, pkGrupoOpcao As Integer) As List(Of Integer)

            ' Narrows the option-group query further to shifts whose Numero equals the requested
            ' shift number.
            Return DB.Select(New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy)).From(OfertaTurno.Schema) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
                .And(OfertaTurno.Columns.Numero).IsEqualTo(turno) _
                .And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pkGrupoOpcao) _
                .ExecuteDataSet().Tables(0).Distinct("IDOfertaTurno")

        End Function

        Public Function DaListaDisciplinasTurmaComTurnosProfActivos(ByVal pkTurma As Integer) _
            As DataTable

            ' Sigla is selected twice. The alias IDDisciplinaIDOfertaTurnoIDGrupoOpcaoDisciplinar
            ' only reserves a column, which the loop below overwrites with a composite key.
            ' Starting from OfertaProfessor keeps only shifts that have a teacher offer with
            ' Activo other than 0. Rows are sorted by the matrix's Ordem.
            Dim dt As DataTable = DB.Select(SubsonicExtensions.Group(Disciplina.Pk_DisciplinaColumn, "IDDisciplina"),
                                            SubsonicExtensions.Group(Disciplina.SiglaColumn, "IDDisciplinaIDOfertaTurnoIDGrupoOpcaoDisciplinar"),
                                            SubsonicExtensions.Group(OfertaTurno.NumeroColumn, "NumeroTurno"),
                                            SubsonicExtensions.Group(Disciplina.NomeExtensoColumn, "Disciplina"),
                                            SubsonicExtensions.Group(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno"),
                                            SubsonicExtensions.Group(Disciplina.SiglaColumn, "Abreviatura"),
                                            SubsonicExtensions.Group(MatrizCurricular.OrdemColumn, "Ordem"),
                                            SubsonicExtensions.Group(MatrizCurricular.Pk_MatrizCurricularColumn, "PK_MatrizCurricular"),
                                            SubsonicExtensions.Group(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "Fk_GrupoOpcaoDisciplinar")) _
                .From(OfertaProfessor.Schema) _
                .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, OfertaProfessor.Fk_OfertaTurnoColumn) _
                .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(OfertaProfessor.Columns.Activo).IsNotEqualTo(0) _
                .OrderAsc(MatrizCurricular.Columns.Ordem) _
                .ExecuteDataSet().Tables(0)

            Dim service As New TurmaServiceNovoLayout
            ' The dictionary is built once for all distinct disciplines. Each row later looks up
            ' its own IDOfertaTurno in it, so a shift id missing from the dictionary makes Item
            ' throw KeyNotFoundException.
            Dim turnosPorDisciplina As Dictionary(Of Integer, String) = service.VerificaSeTemTurnos(pkTurma, dt.Distinct("IDDisciplina"))

            Dim listaLinhasEliminar As New List(Of Integer)

            For Each dr As DataRow In dt.Rows
                ' The suffix returned for the row's option group is appended to both the name and
                ' the abbreviation. Rows of the same discipline in different option groups
                ' therefore get different labels.
                Dim gop = UtilService.ConstroiGrupoOpcaoDisciplinar(dr.Try("Fk_GrupoOpcaoDisciplinar", 0), False)
                Dim nomeD As String = dr.Try("Disciplina", "") & gop ' nome da disciplina + id grupo opção disciplinar
                Dim sigla As String = dr.Try("Abreviatura", "") & gop ' sigla da disciplina + id grupo opção disciplinar
                dr("Abreviatura") = sigla

                ' The dictionary value is split on "#". The first part acts as a flag, and the
                ' second is inserted only when the flag is true, since If evaluates just the
                ' chosen branch. For example, "True#2" turns "Matemática" into "Matemática (T2)".
                Dim infoAtend() As String = Split(turnosPorDisciplina.Item(dr.Try("IDOfertaTurno", 0)), "#")
                nomeD &= If(infoAtend(0), " (T" & infoAtend(1) & ")", "")

                dr("Disciplina") = nomeD
                ' Builds the key "IDDisciplina#IDOfertaTurno#Fk_GrupoOpcaoDisciplinar", for
                ' example "12#345#0", which callers can split back into its three ids.
                dr("IDDisciplinaIDOfertaTurnoIDGrupoOpcaoDisciplinar") = dr.Try("IDDisciplina", 0) & "#" & dr.Try("IDOfertaTurno", 0) & "#" &
                                                                         dr.Try("Fk_GrupoOpcaoDisciplinar", 0)
                ' Rows are only edited inside this loop and never removed. Removal waits until
                ' after the loop, because deleting and accepting a row takes it out of dt.Rows and
                ' would break the For Each.
                dr.AcceptChanges()
                'Se não é o 1 turno deste tipo procura pelo outro!
                Dim selection As String = "IDDisciplina = " & dr.Try("IDDisciplina", 0) & " AND Fk_GrupoOpcaoDisciplinar = " & dr.Try("Fk_GrupoOpcaoDisciplinar", 0) _
                                             & " AND IDOfertaTurno = " & dr.Try("IDOfertaTurno", 0) & " AND NumeroTurno = 1"
                ' Counts rows with the same discipline, option group and shift id whose
                ' NumeroTurno is 1. Fewer than two matches keeps the row. Two or more queue that
                ' shift id for removal, and an id may be queued more than once.
                If dt.Select(selection).Length() < 2 Then
                Else
                    listaLinhasEliminar.Add(dr.Try("IDOfertaTurno", 0))
                End If
            Next

            For Each idM As Integer In listaLinhasEliminar
                ' Every row carrying the queued shift id is selected, not just the one that
                ' triggered it. A repeated id finds nothing the second time, because its rows were
                ' already removed.
                Dim linhaParaEliminar() As DataRow = dt.Select("IDOfertaTurno = " & idM)
                For Each linha As DataRow In linhaParaEliminar
                    linha.Delete()
                    ' AcceptChanges right after Delete removes the row from the table outright, so
                    ' the caller never sees rows in the Deleted state.
                    linha.AcceptChanges()
                Next
            Next


            Return dt

        End Function

        Function DaDadosDirectorTurma(pkTurma As Integer) As DTODirectorTurma

            Dim objTurma As New Turma(pkTurma)
            Dim DiaSemanaAtende As String = ""
            Dim horaAtende As String = ""

            ' Maps the stored day number to its Portuguese name, from 2 = segunda-feira through 7
            ' = sábado. Any other value, such as 0 or 1, leaves the text empty while the number is
            ' still passed on.
            Select Case objTurma.DTDiaSemanaAtende
                Case 2
                    DiaSemanaAtende = "segunda-feira"
                Case 3
                    DiaSemanaAtende = "terça-feira"
                Case 4
                    DiaSemanaAtende = "quarta-feira"
                Case 5
                    DiaSemanaAtende = "quinta-feira"
                Case 6
                    DiaSemanaAtende = "sexta-feira"
                Case 7
                    DiaSemanaAtende = "sábado"
            End Select

            ' The hour text is built only when a start time exists. For example, start "14:00" and
            ' end "15:00" give "14:00 às 15:00 horas".
            If objTurma.HoraInicioDTAtende <> "" Then
                horaAtende = objTurma.HoraInicioDTAtende & " às " & objTurma.HoraTermoDTAtende & " horas"
            End If

            Dim pr As New Professor(objTurma.Fk_ProfessorDirectorTurma)
            ' The DTO receives both the numeric day and its text form, together with the
            ' director's id and the name read from the Professor record.
            Dim dirTurma As New DTODirectorTurma(objTurma.Fk_ProfessorDirectorTurma, pr.Nome, objTurma.DTDiaSemanaAtende, DiaSemanaAtende, horaAtende)

            Return dirTurma


        End Function

        Function DataEscolaDaTurma(ByVal idTurma As Integer) As String
            ' Loads the class only to reach its Fk_Escola, then loads that school record and
            ' returns its NomeEscola.
            Dim objTurma As New Turma(idTurma)
            Dim esc = New EscolasAgrupamento(objTurma.Fk_Escola)

            Return esc.NomeEscola
        End Function

        Function VerificaTurmaDoNivelEnsino(ByVal IDTurma As Integer, ByVal IDNivelEnsino As Integer) As Boolean

            ' True when at least one matrix entry offered to the class belongs to a course of the
            ' given teaching level. Only the count of rows is used.
            Dim dsFilho As DataSet = DB.Select(MatrizCurricular.Columns.Pk_MatrizCurricular) _
            .From(MatrizCurricular.Schema) _
            .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
            .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma) _
            .And(Curso.Columns.Fk_NivelEnsino).IsEqualTo(IDNivelEnsino) _
            .ExecuteDataSet

            Return (dsFilho.Tables(0).Rows.Count > 0)
        End Function

        ''' <summary>
        ''' Retorna o id da matriz curricular associada 'a matricula do aluno e disciplina
        ''' </summary>
        ''' <param name="pkAluno"></param>
        ''' <param name="anoLectivo"></param>
        ''' <param name="pkDisciplina"></param>
        ''' <returns></returns>
        Function DaIDMatrizCurricularPelaMatricula(ByVal pkAluno As Integer, anoLectivo As Integer, pkDisciplina As Integer) As Integer
            ' Follows the student's enrolment to its class, restricted to the given school year.
            ' It then goes through the enrolment lines to their shifts, offers and matrix entries,
            ' and keeps the entry for the discipline. Grouping removes duplicates coming from
            ' several enrolment lines.
            Return DB.Select(New Aggregate(MatrizCurricular.Pk_MatrizCurricularColumn, "IDMatriz", AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
            .Where(Matricula.Columns.Fk_Aluno).IsEqualTo(pkAluno) _
            .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
            .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0).FirstCell(0)
        End Function

        ''' <summary>
        ''' Retorna o numero maximo do turno associado a oferta curricular da turma e disciplina
        ''' </summary>
        ''' <param name="pkOfertaCurricular"></param>
        ''' <returns></returns>
        Public Function DaNumeroMaximoTurnosPelaOfertaCurricular(pkOfertaCurricular As Integer) As Integer

            ' MAX over the shift numbers of a single curricular offer. The Using block disposes
            ' the table only after FirstCell has produced the return value.
            Using dtMAx As DataTable = DB.Select(SubsonicExtensions.Max(OfertaTurno.NumeroColumn, "Numero")).From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
            .ExecuteDataSet.Tables(0)
                Return dtMAx.FirstCell(1)
            End Using
        End Function

        ''' <summary>
        ''' Retorna o numero maximo do turno associado a oferta curricular da turma e disciplina
        ''' </summary>
        ''' <param name="pkTurma"></param>
        ''' <param name="pkDisciplina"></param>
        ''' <returns></returns>
        Public Function DaNumeroMaximoTurnosPelaOfertaCurricular(pkTurma As Integer, pkDisciplina As Integer) As Integer

            ' Same maximum, but taken over every offer of the class whose matrix entry has the
            ' discipline, so shifts of all option groups count together.
            Using dtMAx As DataTable = DB.Select(SubsonicExtensions.Max(OfertaTurno.NumeroColumn, "Numero")).From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
             .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn) _
             .Where(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkDisciplina) _
             .And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma).ExecuteDataSet.Tables(0)
                Return dtMAx.FirstCell(1)
            End Using

        End Function

        Public Function VerificaExisteNomeTurmaNaEscola(ByVal nomeTurma As String, pkAno As Integer, pkEscolaAgrupamento As Integer, pkTurma As Integer, anoLectivo As Integer) As Boolean
            ' Matches classes with the same name in the same school, year and school year.
            ' Pk_Turma differs from pkTurma, so a class being edited is not counted against
            ' itself. The whole rows are fetched just to count them.
            Dim existeTurmaComNome As Integer = DB.Select.From(Turma.Schema) _
                .Where(Turma.Columns.Designacao).IsEqualTo(nomeTurma) _
                .And(Turma.Columns.Fk_Escola).IsEqualTo(pkEscolaAgrupamento) _
                .And(Turma.Columns.Fk_Ano).IsEqualTo(pkAno) _
                .And(Turma.Columns.Pk_Turma).IsNotEqualTo(pkTurma) _
                .And(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0).Rows.Count

            Return (existeTurmaComNome > 0)
        End Function

        Public Function VerificaExisteNomeTurmaNaEscola(ByVal nome As String, pkTurma As Integer, pkEscola As Integer) As Boolean
            Dim objTurma As New Turma(pkTurma)

            ' Year and school year come from the stored class, but the school is the one passed
            ' in. The result is assigned to the function name, which VB returns.
            VerificaExisteNomeTurmaNaEscola = VerificaExisteNomeTurmaNaEscola(nome, objTurma.Fk_Ano, pkEscola, pkTurma, objTurma.AnoLectivo)
        End Function

        ''' <summary>
        ''' Retorna o PK NivelEnsino pela oferta curricular da turma
        ''' </summary>
        ''' <param name="pkTurma"></param>
        ''' <returns></returns>
        Public Function DaIDNivelEnsinoPelaTurma(pkTurma As Integer) As Integer
            ' Grouping by Fk_NivelEnsino yields one row per distinct level among the courses
            ' offered to the class.
            Dim dt As DataTable = DB.Select(New Aggregate(Curso.Fk_NivelEnsinoColumn, "Fk_NivelEnsino", AggregateFunction.GroupBy)).From(Curso.Schema) _
                .InnerJoin(MatrizCurricular.Fk_CursoColumn, Curso.Pk_CursoColumn) _
                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .ExecuteDataSet.Tables(0)
            ' A class with no curricular offers gives 0. Otherwise the first row's level is
            ' returned, converted with a default of 0, even if several levels were found.
            If dt.Rows.Count = 0 Then
                Return 0
            Else
                Dim servicoUtil As New GLOBAL_.UtilService
                Return servicoUtil.TryGetValue(Of Integer)(dt.Rows(0)("Fk_NivelEnsino"), 0)
            End If

        End Function

        Public Function DaPKEscolaAgrupamento(ByVal pkturma As Integer) As Integer
            Dim objTurma As New Turma(pkturma)
            Return objTurma.Fk_Escola
        End Function

        Public Function DaListaConjuntoTurmasEOfertaTurnos(ByVal pkofertaturno As Integer) As List(Of Tuple(Of Integer, Integer))

            'Obter o valor do grupo da disciplina...
            Dim grupo As String = ""
            Dim profId As Integer = 0
            ' First step: finds the joint-lesson group and the teacher for the given shift through
            ' its teacher offers. If several rows exist, only the first is used, and the query
            ' sets no order.
            Using dtGrupo As DataTable = DB.Select("DISTINCT " & GrupoAulasConjunta.Columns.Grupo & " Grupo", OfertaProfessor.Columns.Fk_Professor & " Fk_Professor").From(OfertaCurricular.Schema) _
                                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                .InnerJoin(GrupoAulasConjunta.Fk_OfertaProfessorColumn, OfertaProfessor.Pk_OfertaProfessorColumn) _
                                                            .Where(OfertaTurno.Columns.Pk_OfertaTurno).IsEqualTo(pkofertaturno) _
                                .ExecuteDataSet.Tables(0)
                If dtGrupo.Rows.Count > 0 Then
                    grupo = dtGrupo.Rows(0).Try("Grupo")
                    profId = dtGrupo.Rows(0).Try("Fk_Professor", 0)
                End If
            End Using

            Dim toret As New List(Of Tuple(Of Integer, Integer))
            ' Second step, which depends on the values from the first: lists each distinct (class,
            ' shift) pair in which the same teacher has teacher offers in the same group.
            Using dt As DataTable = DB.Select("DISTINCT " & OfertaCurricular.Columns.Fk_Turma & " Fk_Turma", OfertaTurno.Columns.Pk_OfertaTurno & " Pk_OfertaTurno").From(OfertaCurricular.Schema) _
                                .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                                .InnerJoin(OfertaProfessor.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn) _
                                .InnerJoin(GrupoAulasConjunta.Fk_OfertaProfessorColumn, OfertaProfessor.Pk_OfertaProfessorColumn) _
                                                            .Where(GrupoAulasConjunta.Columns.Grupo).IsEqualTo(grupo) _
                                                            .And(OfertaProfessor.Columns.Fk_Professor).IsEqualTo(profId) _
                                .ExecuteDataSet.Tables(0)
                For Each dr As DataRow In dt.Rows
                    toret.Add(Tuple.Create(Of Integer, Integer)(dr.Try("Fk_Turma", 0), dr.Try("Pk_OfertaTurno", 0)))
                Next
            End Using

            ' When the second query returns nothing, the shift's own class is resolved through its
            ' curricular offer and returned as the single pair. The result therefore always holds
            ' at least one pair.
            If toret.Count = 0 Then ' não há conjunto
                Dim ot As New OfertaTurno(pkofertaturno)
                Dim oc As New OfertaCurricular(ot.Fk_OfertaCurricular)
                toret.Add(Tuple.Create(Of Integer, Integer)(oc.Fk_Turma, pkofertaturno))
            End If

            Return toret
        End Function

    End Class


End Namespace
