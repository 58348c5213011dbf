' Reporting and maintenance routines for the school database, added as one more part of
' AuxiliosService. One routine builds delimited text lines with each enrolled student's details
' for a given school year. Another adds a subject to a course and fans it out into the course's
' yearly distributions, modules and the class offers of that school year. Two more handle
' equivalence grades: one fills null equivalence flags with 0, and one lists grades given while
' attendance was under a minimum. Each routine runs its own queries through UtilService or the
' SubSonic query builder, and only the subject routine shares results between its steps.
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DAL

Namespace DAL

    Partial Public Class AuxiliosService

#Region "Cartões ASE - QUALATIA"

        ''' <summary>
        ''' Returns one line per enrolment of the school year, with fields joined by Separador in a
        ''' fixed order: process number, name, birth date, year, class, escalão, exit authorisation,
        ''' guardian, phone, email, mobile and tax number. Student details come from a
        ''' DALIDENT.IdentAluno loaded per row, while class, escalão and exit flags come from the
        ''' query row.
        ''' </summary>
        Public Function GetAlunosCartoesQUALATIA(ByVal AnoLectivo As Integer, ByVal Separador As String) As List(Of String)
            Dim SQL As String = ""
            Dim Ds As New DataSet
            Dim U As New UtilService
            Dim S As String
            Dim Resultados As New List(Of String)
            Dim IdentAluno As DALIDENT.IdentAluno
            Dim Nascimento As String
            Dim NFiscal As String
            Dim Escalao As String, Ano As String, EncarregadoEducacao As String, Turma As String, Periodicidade As String, Saida As String

            'Seleccione dos Meus Alunos
            SQL = "SELECT M_Matricula.PK_Matricula, M_Matricula.FK_Aluno, M_Turma.FK_Ano, M_Turma.Designacao, M_Matricula.EscalaoAse, M_Matricula.AutorizaSairLivre, M_Matricula.AutorizaSairAlmoco, M_Matricula.AutorizaSairTempo, D_EncarregadoEducacao.Nome AS NomeEE "
            ' The joins through LinhaMatricula, OfertaTurno and OfertaCurricular find the
            ' student's class, so an enrolment with no line in any class offer yields no row. The
            ' LEFT JOIN keeps students with no guardian recorded.
            SQL &= "FROM M_Matricula INNER JOIN M_LinhaMatricula ON M_Matricula.PK_Matricula = M_LinhaMatricula.FK_Matricula INNER JOIN M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma LEFT OUTER JOIN D_EncarregadoEducacao ON M_Matricula.EncarregadoEducacao = D_EncarregadoEducacao.PK_EncarregadoEducacao "
            SQL &= "WHERE (M_Turma.AnoLectivo = " & AnoLectivo & ") "
            ' An enrolment with lines in several offers would appear once per offer; grouping on
            ' every selected column collapses these into one row per enrolment and class.
            SQL &= "GROUP BY M_Matricula.PK_Matricula, M_Matricula.FK_Aluno, M_Turma.FK_Ano, M_Turma.Designacao, M_Matricula.EscalaoAse, D_EncarregadoEducacao.Nome, M_Matricula.AutorizaSairLivre, M_Matricula.AutorizaSairAlmoco, M_Matricula.AutorizaSairTempo"

            Ds = U.GetDataSet(cnn, SQL)

            For Each R As DataRow In Ds.Tables(0).Rows
                ' Mid keeps at most the first 60 characters, so longer names are cut and shorter
                ' ones pass whole.
                EncarregadoEducacao = Mid(DataRows.Try(Of String)(R, "NomeEE", ""), 1, 60)
                IdentAluno = New DALIDENT.IdentAluno(DataRows.Try(R, "FK_Aluno", 0))

                ' Ano is a String, so a year key other than 14, 15 or 16 leaves the text "0" in
                ' the output. For example, FK_Ano 15 gives "11".
                Ano = 0
                Select Case DataRows.Try(R, "FK_Ano", 0)
                    Case 14
                        Ano = 10
                    Case 15
                        Ano = 11
                    Case 16
                        Ano = 12
                End Select

                Turma = Mid(DataRows.Try(Of String)(R, "Designacao", ""), 1, 5)

                'Determinar escalão
                Escalao = ""
                ' Trimming and upper-casing make " popha " match "POPHA" and map to "A". Any other
                ' value leaves the field empty.
                Select Case UCase(Trim(DataRows.Try(Of String)(R, "EscalaoAse", "")))
                    Case "A", "POPHA"
                        Escalao = "A"
                    Case "B", "POPHB"
                        Escalao = "B"
                End Select

                'AutorizaSaída
                Saida = "I"
                ' The checks run in this order and each true flag overwrites the one before, so
                ' the last true flag wins. Free exit alone gives "L", lunch gives "C" even when
                ' free is also set, and a true AutorizaSairTempo brings it back to "I". Null flags
                ' are skipped and leave the earlier value.
                If Not R.Item("AutorizaSairLivre") Is DBNull.Value Then
                    If R.Item("AutorizaSairLivre") Then Saida = "L"
                End If
                If Not R.Item("AutorizaSairAlmoco") Is DBNull.Value Then
                    If R.Item("AutorizaSairAlmoco") Then Saida = "C"
                End If
                If Not R.Item("AutorizaSairTempo") Is DBNull.Value Then
                    If R.Item("AutorizaSairTempo") Then Saida = "I"
                End If

                'Determinar Nascimento
                'ano-mes-dia
                Nascimento = "1900-01-01"
                ' Month and day get a leading zero below 10, so 5 March 2007 becomes "2007-03-05".
                ' A student with no birth date keeps the fixed value "1900-01-01".
                If IdentAluno.NascimentoHasValue Then
                    Dim AnoSTR As String = IdentAluno.Nascimento.Year
                    Dim MesSTR As String = (IIf(IdentAluno.Nascimento.Month < 10, "0", "") & IdentAluno.Nascimento.Month)
                    Dim DiaSTR As String = (IIf(IdentAluno.Nascimento.Day < 10, "0", "") & IdentAluno.Nascimento.Day)
                    Nascimento = AnoSTR & "-" & MesSTR & "-" & DiaSTR
                End If

                'NFiscal
                NFiscal = ""
                If IdentAluno.NFiscalHasValue Then NFiscal = IdentAluno.NFiscal

                ' The field order here is the file layout. Separador is placed only between
                ' fields, so the tax number is the last field with no separator after it. Phones
                ' are trimmed before they are cut to 9 characters.
                S = Mid(IdentAluno.NumeroProcesso, 1, 9) & Separador &
                    Mid(IdentAluno.Nome, 1, 60) & Separador &
                    Nascimento & Separador &
                    Ano & Separador &
                    Turma & Separador &
                    Escalao & Separador &
                    Saida & Separador &
                    EncarregadoEducacao & Separador &
                    Mid(Trim(IdentAluno.TELEFONE1), 1, 9) & Separador &
                    Mid(IdentAluno.Email, 1, 50) & Separador &
                    Mid(Trim(IdentAluno.Telemovel), 1, 9) & Separador &
                    NFiscal 'Nota: depois de ter preparado o separador

                Resultados.Add(S)
            Next

            Return Resultados
        End Function

#End Region

#Region "Criar Disciplina Novo Ano"
        ''' <summary>
        ''' Adds a subject to a course's curriculum. It reuses or creates the subject record,
        ''' creates the course matrix entry, creates one distribution for each of curriculum years 1
        ''' to 3 and links the given modules. It then creates a class offer, shift and module
        ''' distributions for each class tied to the course in AnoLetivo. Each Save is separate, so
        ''' an early Exit Sub keeps whatever was already saved.
        ''' </summary>
        Public Sub CriaNovaDisciplinaNoCurso(ByVal IDEscola As Integer, ByVal AnoLetivo As Integer, ByVal IDCurso As Integer, ByVal NomeDisciplina As String, ByVal Sigla As String, ByVal CargaHoraria As Double, ByVal Ordem As Integer, ByVal ListaModulos As List(Of DALDTOs.DTOModulosDisciplina))
            Dim L As String = "AUXILIO GALMELIO CRIA DISCIPLINA"
            Dim SQL As String = ""
            Dim Ds As New DataSet
            Dim U As New UtilService
            Dim IDDisciplina As Integer = 0

            'Verificar se existe uma disciplina com este nome e associar PK
            SQL = "SELECT PK_Disciplina "
            SQL &= "FROM C_Disciplina "
            ' The name is compared in upper case on both sides, so case does not matter. Single
            ' quotes are doubled so a name such as "Língua d'Origem" stays a valid SQL literal.
            SQL &= "WHERE ({ fn UCASE(NomeExtenso) } = '" & Replace(UCase(NomeDisciplina), "'", "''") & "') "
            SQL &= "GROUP BY PK_Disciplina"

            Ds = U.GetDataSet(cnn, SQL)
            If Not Ds.Tables(0).Rows.Count = 0 Then
                If Not Ds.Tables(0).Rows(0).Item(0) Is DBNull.Value Then
                    IDDisciplina = Ds.Tables(0).Rows(0).Item(0)
                End If
            End If

            ' Only when no subject has that name is a new record saved. Its Pk_Disciplina is read
            ' after Save and used in everything that follows.
            If IDDisciplina = 0 Then
                'Se não existe, criar
                Dim Disciplina As New Disciplina(0)
                Disciplina.NomeExtenso = NomeDisciplina
                Disciplina.NomeReduzido = ""
                Disciplina.Sigla = Sigla
                Disciplina.Fk_Escola = IDEscola
                Disciplina.Cod_Misi = 0
                Disciplina.PodeMexerCodMISI = True
                Disciplina.ParametroDisciplinaMISI = ""
                Disciplina.Save(L)
                IDDisciplina = Disciplina.Pk_Disciplina
            End If

            'Verificar se no plano este disciplina já existe
            Ds = New DataSet
            ' If the course matrix already holds this subject, the routine stops here and creates
            ' nothing more. This makes a second call with the same course and name do nothing
            ' after any subject lookup.
            Ds = DB.Select(New Aggregate(MatrizCurricular.Fk_CursoColumn, "PK_Curso", AggregateFunction.GroupBy)) _
             .From(MatrizCurricular.Schema) _
             .Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(IDCurso) _
             .And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(IDDisciplina) _
            .ExecuteDataSet()
            If Not Ds.Tables(0).Rows.Count = 0 Then
                Exit Sub
            End If

            'Criar uma nova disciplina na matriz
            Dim Matriz As New MatrizCurricular(0)
            Matriz.Fk_Curso = IDCurso
            Matriz.Ordem = Ordem
            Matriz.CargaHorariaTotal = CargaHoraria
            Matriz.Fk_Disciplina = IDDisciplina
            ' The formation component 13 and assessment type 2 are fixed for every matrix entry
            ' created here.
            Matriz.Fk_ComponenteFormacao = 13
            Matriz.TemAvaliacaoExterna = False
            Matriz.Fk_TipoAvaliacao = 2
            Matriz.Save(L)

            Dim ID_Distribuicao_10 As Integer = 0
            Dim ID_Distribuicao_11 As Integer = 0
            Dim ID_Distribuicao_12 As Integer = 0


            'Carga Horária
            Dim DistribuicaoNova As DistribuicaoCurricular
            ' Loop years 1, 2 and 3 are kept as the distribution ids for school years 10, 11 and
            ' 12. The class-year keys 14, 15 and 16 select them below. CInt rounds to the nearest
            ' even integer, so a workload of 2.5 is stored as a maximum of 2 and 3.5 as 4.
            For Ano As Integer = 1 To 3

                DistribuicaoNova = New DistribuicaoCurricular(0)
                DistribuicaoNova.Fk_MatrizCurricular = Matriz.Pk_MatrizCurricular
                DistribuicaoNova.Ano = Ano
                DistribuicaoNova.Ordem = Ordem
                DistribuicaoNova.CargaHorariaMaxima = CInt(CargaHoraria)
                DistribuicaoNova.Fk_Escola = IDEscola
                DistribuicaoNova.Save(L)

                Select Case Ano
                    Case 1
                        ID_Distribuicao_10 = DistribuicaoNova.Pk_DistribuicaoCurricular
                    Case 2
                        ID_Distribuicao_11 = DistribuicaoNova.Pk_DistribuicaoCurricular
                    Case 3
                        ID_Distribuicao_12 = DistribuicaoNova.Pk_DistribuicaoCurricular
                End Select
            Next

            'Modulos
            Dim Modulos As ModuloDisciplina
            ' Each module in ListaModulos is linked once to the new matrix entry. The same list is
            ' walked again below to build the per-class module distributions.
            For Each Modulo As DALDTOs.DTOModulosDisciplina In ListaModulos
                Modulos = New ModuloDisciplina(0)
                Modulos.Fk_ModuloCurricular = Modulo.FK_ModuloCurricular
                Modulos.Fk_MatrizCurricular = Matriz.Pk_MatrizCurricular
                Modulos.Save(L)
            Next

            'Criar Distribuição Modulos
            Dim DS_Turma As DataSet
            Ds = New DataSet

            ' Finds the classes of AnoLetivo that already have offers from any matrix entry of the
            ' course. The new entry has no offers yet, so only classes set up earlier are found.
            Ds = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "PK_Turma", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, "PK_Ano", AggregateFunction.GroupBy)) _
                .From(Turma.Schema) _
                .InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
                .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
                .InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn) _
             .Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
             .And(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(IDCurso) _
            .ExecuteDataSet()

            For Each DR As DataRow In Ds.Tables(0).Rows
                Dim TurmaOrigem As New Turma(DataRows.Try(DR, "PK_Turma", 0))
                ' A class id that no longer loads ends the whole routine, not just this row.
                If TurmaOrigem.IsNew Then
                    Exit Sub
                End If

                DS_Turma = New DataSet
                ' Loads every class that shares the origin class's NumeroOfertaCurso. This query
                ' has no school-year filter, so classes of that course offer in every year get the
                ' new offer.
                DS_Turma = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "PK_Turma", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, "PK_Ano", AggregateFunction.GroupBy)) _
                .From(Turma.Schema) _
                .Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(TurmaOrigem.NumeroOfertaCurso) _
                .ExecuteDataSet()

                For Each DR_Turma As DataRow In DS_Turma.Tables(0).Rows

                    Dim ID_Distribuicao_Ano As Integer = 0
                    ' The class year picks the matching distribution. Any year other than 14, 15
                    ' or 16 gives 0 and ends the routine, leaving the classes already handled with
                    ' their new records.
                    Select Case DataRows.Try(DR_Turma, "PK_Ano", 0)
                        Case 14
                            ID_Distribuicao_Ano = ID_Distribuicao_10
                        Case 15
                            ID_Distribuicao_Ano = ID_Distribuicao_11
                        Case 16
                            ID_Distribuicao_Ano = ID_Distribuicao_12
                    End Select

                    If ID_Distribuicao_Ano = 0 Then
                        Exit Sub
                    End If

                    'Criar Oferta Curricular
                    Dim OfertaCurricular As New OfertaCurricular(0)
                    OfertaCurricular.Fk_DistribuicaoCurricular = ID_Distribuicao_Ano
                    OfertaCurricular.CargaHoraria = 0
                    OfertaCurricular.Ordem = Ordem
                    OfertaCurricular.NumMaximoFaltas = 0
                    OfertaCurricular.Fk_Turma = DataRows.Try(DR_Turma, "PK_Turma", 0)
                    OfertaCurricular.Fk_Escola = IDEscola
                    OfertaCurricular.NumMaxFaltInjustificadas = 0
                    OfertaCurricular.Save(L)

                    'Criar Oferta Turno
                    Dim OfertaTurno As New OfertaTurno(0)
                    OfertaTurno.Fk_OfertaCurricular = OfertaCurricular.Pk_OfertaCurricular
                    OfertaTurno.Numero = 1
                    OfertaTurno.Save(L)

                    'Distribuição Módulos
                    Dim DistribuicaoModulo As DistribuicaoModulo
                    ' Each module gets a distribution under this class's offer, with order and
                    ' workload 0 and the module number taken from the DTO.
                    For Each Modulo As DALDTOs.DTOModulosDisciplina In ListaModulos
                        'Criar Distribuição Módulo
                        DistribuicaoModulo = New DistribuicaoModulo(0)
                        DistribuicaoModulo.Fk_OfertaCurricular = OfertaCurricular.Pk_OfertaCurricular
                        DistribuicaoModulo.Fk_ModuloCurricular = Modulo.FK_ModuloCurricular
                        DistribuicaoModulo.Ordem = 0
                        DistribuicaoModulo.Numero = Modulo.Numero
                        DistribuicaoModulo.CargaHoraria = 0
                        DistribuicaoModulo.Save(L)
                    Next
                Next
            Next
        End Sub
#End Region

#Region "UpdateNotasEquivalenciaNulas"
        ''' <summary>
        ''' Every module line whose NotaPorEquivalencia is null is set to 0 across the whole table,
        ''' not per school, and one log entry records the user and IP address. The check below tests
        ''' NotaPorEquivalencia &lt;&gt; 1, and in SQL that test fails for null, so those lines are
        ''' left out of the check until this runs.
        ''' </summary>
        Public Sub UpdateNotasEquivalenciaNulas(ByVal LogUtilizador As String, ByVal EnderecoIP As String)
            Dim LogService As New LogService
            Dim SQL As String = ""

            SQL = "UPDATE M_LinhaMatriculaModulo SET NotaPorEquivalencia = 0  WHERE (NotaPorEquivalencia IS NULL) "
            UtilService.ExecuteSQL(cnn, SQL)

            LogService.SaveLog("AUXILIO NOTAS EQUIVALENCIA NULAS", EnderecoIP, "Atualizou notas por equivalência Nulas", "", Nothing, LogUtilizador)
        End Sub
#End Region

#Region "CheckNotasAtribuidasAbaixoLimiteAssiduidade"
        ''' <summary>
        ''' Returns a table of grades given between DataInicio and DataFim in AnoLetivo whose
        ''' student attendance for that module is under LimiteMinimo. Grade rows are loaded once,
        ''' then grouped in memory by class, subject, shift offer and module. Attendance for each
        ''' group comes from FaltasService, and only entries under the limit become output rows,
        ''' with student and grade data looked up in dictionaries built while grouping.
        ''' </summary>
        Public Function CheckNotasAtribuidasAbaixoLimiteAssiduidade(ByVal IDEscola As Integer, ByVal OrdemNaturalModulos As Boolean, ByVal AnoLetivo As Integer, ByVal DataInicio As Date, ByVal DataFim As Date, ByVal LimiteMinimo As Double) As DataTable
            Dim SQL As String
            Dim Ds As DataSet
            Dim U As New UtilService
            Dim TD As New DataTable
            Dim FaltasService As New FaltasService
            Dim ListaPKTurmas As List(Of Integer)
            Dim ListaPKDisciplinas As List(Of Integer)
            Dim ListaPKOfertaTurno As List(Of Integer)
            Dim ListaPKModulos As List(Of Integer)
            Dim ListaPKLinhaMatriculaModulo As List(Of Integer)
            Dim PK_Turma As Integer
            Dim PK_Disciplina As Integer
            Dim PK_OfertaTurno As Integer
            Dim PK_Modulo As Integer
            Dim PK_LinhaMatriculaModulo As Integer
            Dim Ano As String
            Dim Turma As String
            Dim Disciplina As String
            Dim CodigoModulo As String
            Dim Modulo As String
            Dim FK_Aluno As Integer
            Dim DadosAluno As Dictionary(Of Integer, List(Of String))
            Dim FK_OfertaTurno As Integer
            Dim FK_MatrizCurricular As Integer
            Dim FK_ComponenteFormacao As Integer
            Dim DadosLinhaMatriculaModulos As Dictionary(Of Integer, List(Of String))
            Dim Assiduidades As List(Of DALDTOs.DTOAssiduidadeMatriculaModulo)
            Dim Nota As Double

            ' The column order here must match the argument order of TD.Rows.Add below, because
            ' rows are added by position.
            TD.Columns.Add("Ano", GetType(String))
            TD.Columns.Add("Turma", GetType(String))
            TD.Columns.Add("Disciplina", GetType(String))
            TD.Columns.Add("CodigoModulo", GetType(String))
            TD.Columns.Add("NomeModulo", GetType(String))
            TD.Columns.Add("Processo", GetType(Integer))
            TD.Columns.Add("Aluno", GetType(String))
            TD.Columns.Add("Assiduidade", GetType(String))
            TD.Columns.Add("Nota", GetType(Double))
            TD.Columns.Add("DataNota", GetType(String))

            ' An empty result is returned with these columns already defined, so callers can bind
            ' it without checking for Nothing.
            TD.AcceptChanges()

            'Determinar as Turmas com notas preenchidas neste período analisado
            SQL = "SELECT M_LinhaMatriculaModulo.PK_LinhaMatriculaModulo, M_LinhaMatriculaModulo.Nota, M_LinhaMatriculaModulo.DataNota, M_Turma.PK_Turma, M_Turma.FK_Ano, "
            SQL &= "M_Turma.Designacao AS NomeTurma, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, M_OfertaTurno.PK_OfertaTurno, "
            SQL &= "C_ModuloCurricular.PK_ModuloCurricular, C_ModuloCurricular.Codigo, C_ModuloCurricular.Designacao AS NomeModulo, M_Matricula.FK_Aluno, "
            SQL &= "C_MatrizCurricular.PK_MatrizCurricular, C_MatrizCurricular.FK_ComponenteFormacao "
            SQL &= "FROM M_LinhaMatriculaModulo INNER JOIN "
            SQL &= "M_DistribuicaoModulo ON M_LinhaMatriculaModulo.FK_DistribuicaoModulo = M_DistribuicaoModulo.PK_DistribuicaoModulo INNER JOIN "
            SQL &= "M_LinhaMatricula ON M_LinhaMatriculaModulo.FK_LinhaMatricula = M_LinhaMatricula.PK_LinhaMatricula INNER JOIN "
            SQL &= "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
            SQL &= "M_OfertaTurno ON M_LinhaMatricula.FK_OfertaTurno = M_OfertaTurno.PK_OfertaTurno INNER JOIN "
            SQL &= "M_OfertaCurricular ON M_DistribuicaoModulo.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular AND "
            SQL &= "M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
            SQL &= "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma INNER JOIN "
            SQL &= "C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN "
            SQL &= "C_ModuloCurricular ON M_DistribuicaoModulo.FK_ModuloCurricular = C_ModuloCurricular.PK_ModuloCurricular INNER JOIN "
            SQL &= "C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN "
            SQL &= "C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina "
            ' Only the date part of both bounds is used. Equivalence grades and zero grades are
            ' excluded, and a null grade or flag also fails these tests in SQL.
            SQL &= "WHERE (" & UtilService.SQLIsBetween("M_LinhaMatriculaModulo.DataNota", DataInicio.Date, DataFim.Date) & ") AND (M_LinhaMatriculaModulo.NotaPorEquivalencia <> 1) AND "
            SQL &= "(M_Turma.AnoLectivo = " & AnoLetivo & ") AND (M_LinhaMatriculaModulo.Nota <> 0)"

            Ds = U.GetDataSet(cnn, SQL)
            If Ds.Tables(0).Rows.Count = 0 Then Return TD

            ' Each level below narrows the same in-memory table with DataTable.Select and takes
            ' distinct keys. A row is therefore reached only through its own class, subject, shift
            ' and module, with no further database trips for grouping.
            ListaPKTurmas = DataTables.Distinct(Ds.Tables(0), "PK_Turma").ToList

            ' Student details are cached for the whole call, so a student found in several modules
            ' is loaded from DALIDENT only once.
            DadosAluno = New Dictionary(Of Integer, List(Of String))

            For T As Integer = 0 To ListaPKTurmas.Count - 1
                PK_Turma = ListaPKTurmas(T)

                'Disciplinas
                ListaPKDisciplinas = DataTables.Distinct(Ds.Tables(0).Select("PK_Turma = " & PK_Turma & ""), "PK_Disciplina").ToList
                For D As Integer = 0 To ListaPKDisciplinas.Count - 1
                    PK_Disciplina = ListaPKDisciplinas(D)

                    'Oferta Turno
                    ListaPKOfertaTurno = DataTables.Distinct(Ds.Tables(0).Select("PK_Turma = " & PK_Turma & " AND PK_Disciplina = " & PK_Disciplina & ""), "PK_OfertaTurno").ToList
                    For O As Integer = 0 To ListaPKOfertaTurno.Count - 1
                        PK_OfertaTurno = ListaPKOfertaTurno(O)

                        'Módulos
                        ListaPKModulos = DataTables.Distinct(Ds.Tables(0).Select("PK_Turma = " & PK_Turma & " AND PK_Disciplina = " & PK_Disciplina & " AND PK_OfertaTurno = " & PK_OfertaTurno & ""), "PK_ModuloCurricular").ToList
                        For M As Integer = 0 To ListaPKModulos.Count - 1
                            PK_Modulo = ListaPKModulos(M)

                            'LinhasMatriculaModulo
                            ListaPKLinhaMatriculaModulo = DataTables.Distinct(Ds.Tables(0).Select("PK_Turma = " & PK_Turma & " AND PK_Disciplina = " & PK_Disciplina & " AND PK_OfertaTurno = " & PK_OfertaTurno & " AND PK_ModuloCurricular = " & PK_Modulo & ""), "PK_LinhaMatriculaModulo").ToList
                            ' Stops an empty group from reaching the attendance call.
                            If ListaPKLinhaMatriculaModulo.Count = 0 Then Continue For

                            Ano = ""
                            Turma = ""
                            Disciplina = ""
                            CodigoModulo = ""
                            Modulo = ""
                            FK_OfertaTurno = 0
                            FK_MatrizCurricular = 0
                            FK_ComponenteFormacao = 0

                            ' Grade data is kept per module line for this group only. The class,
                            ' subject and module texts are overwritten on every row, and all rows
                            ' share the same group keys, so the last row's values stand for the
                            ' group.
                            DadosLinhaMatriculaModulos = New Dictionary(Of Integer, List(Of String))
                            For Each RL As DataRow In Ds.Tables(0).Select("PK_LinhaMatriculaModulo IN " & UtilService.BuildIN(ListaPKLinhaMatriculaModulo, "") & "")
                                ' Class-year keys 14, 15 and 16 are shown as "1 (10)", "2 (11)"
                                ' and "3 (12)". Another key leaves Ano at the last value set.
                                Select Case DataRows.Try(RL, "FK_Ano", 0)
                                    Case 14
                                        Ano = "1 (10)"
                                    Case 15
                                        Ano = "2 (11)"
                                    Case 16
                                        Ano = "3 (12)"
                                End Select
                                Turma = DataRows.Try(Of String)(RL, "NomeTurma", "")
                                Disciplina = DataRows.Try(Of String)(RL, "NomeExtenso", "")
                                CodigoModulo = DataRows.Try(Of String)(RL, "Codigo", "")
                                Modulo = DataRows.Try(Of String)(RL, "NomeModulo", "")
                                FK_OfertaTurno = DataRows.Try(RL, "PK_OfertaTurno", 0)
                                FK_MatrizCurricular = DataRows.Try(RL, "PK_MatrizCurricular", 0)
                                FK_ComponenteFormacao = DataRows.Try(RL, "FK_ComponenteFormacao", 0)

                                'Nota
                                Nota = DataRows.Try(Of Double)(RL, "Nota", 0)
                                ' A missing grade date falls back to 1 January 1900, and only the
                                ' date part is kept.
                                Dim DataNota As Date = DataRows.Try(RL, "DataNota", New Date(1900, 1, 1)).Date

                                'LinhasMatriculaModulo
                                PK_LinhaMatriculaModulo = DataRows.Try(RL, "PK_LinhaMatriculaModulo", 0)
                                If Not DadosLinhaMatriculaModulos.ContainsKey(PK_LinhaMatriculaModulo) Then
                                    ' The grade is held as text beside the short date text. Adding
                                    ' it to the Double column converts it back when the output row
                                    ' is built.
                                    DadosLinhaMatriculaModulos.Add(PK_LinhaMatriculaModulo, New String() {Nota, DataNota.ToShortDateString}.ToList)
                                End If

                                FK_Aluno = DataRows.Try(RL, "FK_Aluno", 0)
                                If Not DadosAluno.ContainsKey(FK_Aluno) Then
                                    Dim Aluno As New DALIDENT.IdentAluno(FK_Aluno)
                                    DadosAluno.Add(FK_Aluno, New String() {Aluno.NumeroProcesso, Aluno.Nome}.ToList)
                                End If
                            Next

                            'Assiduidade
                            Assiduidades = FaltasService.GetAssiduidadeMatriculaModulos(IDEscola, PK_Turma, PK_Disciplina, PK_OfertaTurno, PK_Modulo, OrdemNaturalModulos, ListaPKLinhaMatriculaModulo, FK_ComponenteFormacao, FK_MatrizCurricular)
                            ' The test is strictly below the limit, so attendance equal to
                            ' LimiteMinimo is not reported.
                            For Each A As DALDTOs.DTOAssiduidadeMatriculaModulo In (From Assiduidade As DALDTOs.DTOAssiduidadeMatriculaModulo In Assiduidades
                                                                                    Where Assiduidade.Assiduidade < LimiteMinimo)

                                ' Both lookups use keys filled in the loop above, so each returned
                                ' attendance entry is expected to belong to a student and module
                                ' line of this group.
                                Dim DadosAluno_Texto As List(Of String) = DadosAluno(A.PK_Aluno)
                                Dim DadosLinhaMatriculaModulo_Texto As List(Of String) = DadosLinhaMatriculaModulos(A.PK_LinhaMatriculaModulo)

                                TD.Rows.Add(Ano,
                                            Turma,
                                            Disciplina,
                                            CodigoModulo,
                                            Modulo,
                                            DadosAluno_Texto(0),
                                            DadosAluno_Texto(1),
                                            A.Assiduidade_Texto,
                                            DadosLinhaMatriculaModulo_Texto(0),
                                            DadosLinhaMatriculaModulo_Texto(1))
                            Next

                            ' Marking the new rows as unchanged after each group means the
                            ' returned table reports no pending changes.
                            TD.AcceptChanges()
                        Next
                    Next
                Next
            Next

            Return TD
        End Function

#End Region

    End Class
End Namespace
