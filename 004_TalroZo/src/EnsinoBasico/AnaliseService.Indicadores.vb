' Builds the tables and series behind year-level analysis charts: grade distributions per
' EscalaoAse value, positive-grade percentages by sex per class and per subject, a per-year series
' of stored values for one subject, and the share of enrolments not marked TransitaAno for each
' school year. Most methods take a DataTable of evaluation rows that is already loaded and filter
' it to one Fk_Ano with SelectToDT. They then load the related Matricula and IdentAluno rows with
' IN queries and aggregate in memory through DataTable.Select lookups. DaListaNotaDoDT serves only
' DaListaDePositivasPorEscalaoASE, collecting the grade values used as its columns. The last two
' methods read from the database directly, and no state is kept between calls.
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_.UtilService
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico
Partial Public Class AnaliseService

    ''' <summary>
    ''' Returns one row per distinct EscalaoAse, plus "Sem escalao", and one column per distinct
    ''' grade. Each cell holds the percentage of the rows with that grade in the active period that
    ''' belong to that row's EscalaoAse, so each grade column adds up to about 100. Example: 4 rows
    ''' have grade "3", 3 of them in EscalaoAse A and 1 with none, giving A = 75 and "Sem escalao" =
    ''' 25. A fkTurma of 0 means no class filter.
    ''' </summary>
    Public Function DaListaDePositivasPorEscalaoASE(ByVal dados As DataTable, ByVal pkAno As Integer, ByVal PeriodoActivo As Integer, Optional ByVal fkTurma As Integer = 0) As DataTable


        'Obter as linhas que contenham o ano pretendido
        Dim dt As DataTable = SelectToDT(dados, DALENSINOBASICO.Turma.Columns.Fk_Ano & " = " & pkAno & If(fkTurma = 0, "", " AND " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & fkTurma))

        ' Example: PeriodoActivo 2 gives "Nota2P". Only this column is counted, while the column
        ' list below comes from all three periods.
        Dim nomecoluna As String = ("Nota" & PeriodoActivo) & "P"
        Dim dt_Mtrs As List(Of Integer) = dt.Distinct(Of Integer)(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula)
        ' With no enrolments the query is skipped and an empty list is returned, so the IN clause
        ' is never built with no values.
        Dim col_Mtrs As List(Of DALENSINOBASICO.Matricula) = If(dt_Mtrs.Count = 0, New List(Of DALENSINOBASICO.Matricula), DALENSINOBASICO.DB.Select().From(DALENSINOBASICO.Matricula.Schema).Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(dt_Mtrs).ExecuteAsCollection(Of DALENSINOBASICO.MatriculaCollection)().GetList())
        Dim Lst_Esc As List(Of String) = col_Mtrs.Distinct(Of String)(DALENSINOBASICO.Matricula.Columns.EscalaoAse).ToList()
        ' Collects enrolments whose Matricula was not found or whose EscalaoAse is empty; the loop
        ' further down maps those to this name.
        Lst_Esc.Add("Sem escalao")


        'Obter as notas presentes no dt.
        Dim dt_Final As DataTable = New DataTable
        dt_Final.Columns.Add("EscNota", GetType(String))
        dt_Final.AcceptChanges()

        'Obter as colunas
        Dim Lst_NotasPresentes As List(Of String) = DaListaNotaDoDT(dt)
        ' The sort is a string sort, so "10" comes before "9" in the column order.
        Lst_NotasPresentes.Sort()

        'Colocar as colunas no dt
        For Each s In Lst_NotasPresentes
            ' Empty grades are left out so that no column gets a blank name.
            If s = "" Or s Is Nothing Then Continue For
            dt_Final.Columns.Add(s, GetType(String))
        Next

        'Adicionar as linhas dos escalões ao dt_Final
        For Each p In Lst_Esc
            If p = "" Or p Is Nothing Then Continue For
            Dim l As List(Of String) = New List(Of String)
            l.Add(p)
            ' Every grade column gets a "0" so the row array matches the column count. The values
            ' are kept as strings because every column is typed String.
            For i = 1 To Lst_NotasPresentes.Count
                l.Add("0")
            Next
            dt_Final.Rows.Add(l.ToArray())
        Next


        'Iterar por todas as notas presentes.
        Dim linhas() As DataRow
        Dim Linhas_select() As DataRow
        For Each fk_Filtro As String In Lst_NotasPresentes

            'Seleccionar as Linhas que tenham nota X in dt 
            linhas = dt.Select(nomecoluna & " = '" & fk_Filtro & "'")
            ' This count of rows with grade fk_Filtro is the denominator, so every such row adds
            ' an equal share.
            Dim nr_linhas = linhas.Length

            For Each ln In linhas

                'Obter o escalão da matricula
                Dim fk_MtrAux As Integer = ln(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula)
                Dim mtrAux = col_Mtrs.Find(Function(x As DALENSINOBASICO.Matricula) x.Pk_Matricula = fk_MtrAux)
                Dim EscalaoAUX As String = ""
                If mtrAux IsNot Nothing Then
                    EscalaoAUX = mtrAux.EscalaoAse
                End If

                If EscalaoAUX Is Nothing OrElse EscalaoAUX = "" Then EscalaoAUX = "Sem escalao"

                ' Finds the row for this EscalaoAse by its name in the first column, which must
                ' still be called EscNota at this point.
                Linhas_select = dt_Final.Select("EscNota = '" & EscalaoAUX & "'")

                'Incrementar o valor de Nr por nota
                For Each linhaEsc In Linhas_select
                    If linhaEsc(fk_Filtro) Is DBNull.Value Then
                        linhaEsc(fk_Filtro) = 0
                    Else
                        ' Example: with nr_linhas = 8, each matching row adds 12.5 to its
                        ' EscalaoAse cell. The cell starts as "0", so CDbl reads it as 0.
                        linhaEsc(fk_Filtro) = CDbl(linhaEsc(fk_Filtro)) + (100 / nr_linhas)
                    End If

                Next
            Next


        Next ' Next Lst_NotasPresentes

        'Arredondar os valores das notas para 1 decimal
        For Each r As DataRow In dt_Final.Rows
            For j = 0 To dt_Final.Columns.Count - 1
                ' Numeric cells are rounded to 1 decimal and written back as text. The EscalaoAse
                ' names in column 0 are left alone unless they look numeric.
                If IsNumeric(r(j)) Then
                    r(j) = Math.Round(CDbl(r(j)), 1)
                End If
            Next
        Next ' Next dt_Final

        'Colocar o titulo da primeira coluna
        dt_Final.Columns(0).ColumnName = "Esc/Nota"


        Return dt_Final
    End Function


    ''' <summary>
    ''' Stacks the distinct non-empty values of Nota1P, Nota2P and Nota3P into a single-column table
    ''' and takes Distinct again, so a grade found in several periods is returned once. All three
    ''' columns must exist in dt.
    ''' </summary>
    Private Function DaListaNotaDoDT(ByVal dt As DataTable) As List(Of String)

        Dim Lst_1P As List(Of String) = dt.Distinct(Of String)("Nota1P")
        Dim Lst_2P As List(Of String) = dt.Distinct(Of String)("Nota2P")
        Dim Lst_3P As List(Of String) = dt.Distinct(Of String)("Nota3P")

        Dim dtAux As DataTable = New DataTable
        dtAux.Columns.Add("Nota", GetType(String))

        For Each s In Lst_1P
            If s Is Nothing OrElse s = "" Then Continue For
            dtAux.Rows.Add(s)
        Next
        For Each s In Lst_2P
            If s Is Nothing OrElse s = "" Then Continue For
            dtAux.Rows.Add(s)
        Next
        For Each s In Lst_3P
            If s Is Nothing OrElse s = "" Then Continue For
            dtAux.Rows.Add(s)
        Next

        Return dtAux.Distinct(Of String)("Nota")


    End Function


    ''' <summary>
    ''' Returns one row per Pk_Turma found in the rows for fkAno, holding the percentage of rows
    ''' with a true Nota{periodo}PPositiva flag among males and among everyone else. It counts
    ''' evaluation rows, not distinct students, and skips rows whose Matricula or IdentAluno row is
    ''' not found.
    ''' </summary>
    Public Function DaDadosPorGeneroTurmas(ByVal periodo As Integer, ByVal fkAno As Integer, ByVal DadosAvaliacao As DataTable) As DataTable

        Dim dt As New DataTable
        dt.Columns.Add("Turma", GetType(String))
        dt.Columns.Add("Masc", GetType(Double))
        dt.Columns.Add("Fem", GetType(Double))
        dt.AcceptChanges()

        Dim nomePositiva As String = "Nota" & periodo & "PPositiva"

        Dim dados As DataTable = SelectToDT(DadosAvaliacao, "Fk_Ano = " & fkAno)


        ' Returning the empty three-column table here keeps the IN queries below from running with
        ' no values.
        If dados.Rows.Count = 0 Then Return dt

        Dim mtrs = dados.Distinct(Of Integer)(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula)
        ' Only the key and Fk_Aluno are loaded; the loop uses them to map each row to its
        ' student's Sexo.
        Dim dtMatriculas As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(DALENSINOBASICO.Matricula.Schema).Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(mtrs).ExecuteDataSet.Tables(0)

        Dim aluns = dtMatriculas.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)

        Dim dtAlunos As DataTable = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.Sexo).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(aluns).ExecuteDataSet().Tables(0)

        Dim idsTurmasDados As List(Of Integer) = dados.Distinct(Of Integer)("Pk_Turma")


        For Each idTurma In idsTurmasDados

            Dim linhasTurma() As DataRow = dados.Select("Pk_Turma = " & idTurma)

            Dim Masc As Integer = 0
            Dim Fem As Integer = 0
            Dim MascPos As Integer = 0
            Dim FemPos As Integer = 0
            Dim designacao As String = ""

            For Each linha In linhasTurma

                Dim fkmat As Integer = linha("Fk_Matricula")
                ' Overwritten on every row, so the class name comes from the last row read for
                ' that class.
                designacao = linha(DALENSINOBASICO.Turma.Columns.Designacao)

                Dim mat() As DataRow = dtMatriculas.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & fkmat)
                If mat.Length = 0 Then Continue For

                ' A missing FK_Aluno falls back to 0, which normally matches no student, so the
                ' row is skipped.
                Dim linhasAluno() As DataRow = dtAlunos.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " = " & mat(0).Try("FK_Aluno", 0))
                If linhasAluno.Length = 0 Then Continue For

                ' Any Sexo other than "M", including an empty or missing value, is counted under
                ' Fem.
                If linhasAluno(0).Try(DALIDENT.IdentAluno.Columns.Sexo) = "M" Then
                    Masc += 1
                    If linha.Try(Of Boolean)(nomePositiva, False) Then MascPos += 1
                Else
                    Fem += 1
                    If linha.Try(Of Boolean)(nomePositiva, False) Then FemPos += 1
                End If

            Next 'nex linha

            ' The zero guard gives 0 when a sex has no rows. Example: 2 positives out of 3 rows
            ' gives 66.7.
            Dim percMasc As Double = Math.Round(If(Masc = 0, 0, (MascPos * 100) / Masc), 1)
            Dim percFem As Double = Math.Round(If(Fem = 0, 0, (FemPos * 100) / Fem), 1)
            dt.Rows.Add(designacao, percMasc, percFem)

        Next ' nex idsTurmasDados

        Return dt


    End Function

    ''' <summary>
    ''' Works like DaDadosPorGeneroTurmas but groups by Fk_Disciplina. It keeps only subjects that
    ''' have a MatrizCurricular entry for a course returned for the school, with a
    ''' DistribuicaoCurricular row for fkAno, and a Disciplina row, which supplies NomeReduzido as
    ''' the label.
    ''' </summary>
    Public Function DaDadosPorGeneroDisciplinas(ByVal periodo As Integer, ByVal fkAno As Integer, ByVal DadosAvaliacao As System.Data.DataTable, ByVal idEscola As Integer, ByVal escolaAcores As Boolean, ByVal anoLectivo As Integer) As System.Data.DataTable

        Dim dt As New DataTable
        dt.Columns.Add("Disciplina", GetType(String))
        dt.Columns.Add("Masc", GetType(Double))
        dt.Columns.Add("Fem", GetType(Double))
        dt.AcceptChanges()

        Dim nomePositiva As String = "Nota" & periodo & "PPositiva"

        Dim dados As DataTable = SelectToDT(DadosAvaliacao, "Fk_Ano = " & fkAno)


        ' Returning early avoids the IN queries with empty lists and returns the empty
        ' three-column table.
        If dados.Rows.Count = 0 Then Return dt

        Dim mtrs = dados.Distinct(Of Integer)(DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula)
        Dim dtMatriculas As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Columns.Fk_Aluno).From(DALENSINOBASICO.Matricula.Schema).Where(DALENSINOBASICO.Matricula.Columns.Pk_Matricula).In(mtrs).ExecuteDataSet.Tables(0)
        Dim aluns = dtMatriculas.Distinct(Of Integer)(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
        Dim dtAlunos As DataTable = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, DALIDENT.IdentAluno.Columns.Sexo).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(aluns).ExecuteDataSet().Tables(0)

        'Obter as disciplinas
        Dim idsDisciplinasDados As List(Of Integer) = dados.Distinct(Of Integer)("Fk_Disciplina")
        'Obter Ids das disciplinas abrangidas pelos cursos da escola
        Dim lstCursos = New CurriculosServiceNovoLayout().DaListaNivelEnsinoECursos(idEscola, True, escolaAcores, True, anoLectivo)

        ' Course keys from the school's course list limit which curricula count below.
        Dim IdsdeCursos = lstCursos.Distinct(Of Integer)("Pk_Curso")

        ' Joins each curriculum matrix to its distribution so that Fk_Ano can be filtered. A
        ' subject appears only if it is in the data, belongs to one of the school's courses and is
        ' distributed in fkAno.
        Dim dtOBterDisciplinasA2a As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina, DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_TipoAvaliacao).From(DALENSINOBASICO.MatrizCurricular.Schema).InnerJoin(DALENSINOBASICO.DistribuicaoCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn).Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).In(idsDisciplinasDados).And(DALENSINOBASICO.DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(fkAno).And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).In(IdsdeCursos).ExecuteDataSet().Tables(0)

        ' The join can return one subject several times, once per course or distribution; Distinct
        ' keeps each subject to a single output row.
        Dim Lst_disciplinasDados = dtOBterDisciplinasA2a.Distinct(Of Integer)(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina)
        Dim dtDisciplinas = DALENSINOBASICO.DB.Select.From(DALENSINOBASICO.Disciplina.Schema).Where(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina).In(Lst_disciplinasDados).ExecuteDataSet().Tables(0)


        For Each idDisciplina In Lst_disciplinasDados

            Dim i As Integer = idDisciplina

            Dim disciplinas() As DataRow = dtDisciplinas.Select(DALENSINOBASICO.Disciplina.Columns.Pk_Disciplina & " = " & i)
            ' Subjects with no Disciplina row are left out of the result.
            If disciplinas.Length = 0 Then Continue For

            Dim linhasDisciplinas() As DataRow = dados.Select("Fk_Disciplina = " & i)

            Dim Masc As Integer = 0
            Dim Fem As Integer = 0
            Dim MascPos As Integer = 0
            Dim FemPos As Integer = 0
            Dim designacao As String = disciplinas(0)(DALENSINOBASICO.Disciplina.Columns.NomeReduzido)

            For Each linha In linhasDisciplinas

                Dim fkmat As Integer = linha("Fk_Matricula")

                Dim mat() As DataRow = dtMatriculas.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & fkmat)
                If mat.Length = 0 Then Continue For

                Dim linhasAluno() As DataRow = dtAlunos.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " = " & mat(0).Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0))
                If linhasAluno.Length = 0 Then Continue For

                ' As in the per-class method, anything other than "M" counts as Fem.
                If linhasAluno(0).Try(DALIDENT.IdentAluno.Columns.Sexo) = "M" Then
                    Masc += 1
                    If linha.Try(Of Boolean)(nomePositiva, False) Then MascPos += 1
                Else
                    Fem += 1
                    If linha.Try(Of Boolean)(nomePositiva, False) Then FemPos += 1
                End If

            Next 'nex linha

            ' Example: 0 males gives 0, and 5 positives out of 8 females gives 62.5.
            Dim percMasc As Double = Math.Round(If(Masc = 0, 0, (MascPos * 100) / Masc), 1)
            Dim percFem As Double = Math.Round(If(Fem = 0, 0, (FemPos * 100) / Fem), 1)

            dt.Rows.Add(designacao, percMasc, percFem)

        Next ' nex idsDisciplinasDados

        Return dt


    End Function

    ''' <summary>
    ''' Builds a series with one entry per AnoLectivo found in storage for Pk_Ano and Fk_Disciplina.
    ''' A school key of -1 reads the table without a school column; any other value reads the
    ''' per-school table filtered by that school. Years with no stored row are left out, so the
    ''' series can have gaps.
    ''' </summary>
    Public Function DaMediasPorAnoEscolarPorDisciplina(ByVal Pk_Ano As Integer, ByVal Ano As Integer, ByVal PeriodoActivo As Integer, ByVal Fk_EscolaSelecionaParaGraficos As Integer, ByVal Fk_Disciplina As Integer) As List(Of DALDTOs.DTOAnaliseDosAnos)

        Dim ltsDTOAnaliseDosAnos As New List(Of DALDTOs.DTOAnaliseDosAnos)
        Dim colcAnosLectivos As DALIDENT.AnoLectivoCollection = New DALIDENT.AnoLectivoCollection().Load()
        Dim gUtil As New GLOBAL_.UtilService

        'Ordenar Pelos anos
        Call colcAnosLectivos.Sort(DALIDENT.AnoLectivo.Columns.Ano, True)

        For Each AnoLectivo As DALIDENT.AnoLectivo In colcAnosLectivos

            Dim ValorPeriodoActivo As Double = 0

            'se Estiver Tudo
            If Fk_EscolaSelecionaParaGraficos = -1 Then

                'Buscar valor 
                Dim at As DALIMAGENS.ArmazenamentoDadosAnalogoDisciplina = DALIMAGENS.DB.Select().From(DALIMAGENS.ArmazenamentoDadosAnalogoDisciplina.Schema) _
                    .Where(DALIMAGENS.ArmazenamentoDadosAnalogoDisciplina.Columns.Fk_Ano).IsEqualTo(Pk_Ano) _
                    .And(DALIMAGENS.ArmazenamentoDadosAnalogoDisciplina.Columns.Fk_Disciplina).IsEqualTo(Fk_Disciplina) _
                    .And(DALIMAGENS.ArmazenamentoDadosAnalogoDisciplina.Columns.AnoLectivo).IsEqualTo(AnoLectivo.Ano).ExecuteSingle(Of DALIMAGENS.ArmazenamentoDadosAnalogoDisciplina)()

                'Se não existir, continuar
                If at Is Nothing Then Continue For

                ' A PeriodoActivo outside 1 to 3 matches no case, and the entry is added with
                ' value 0.
                Select Case PeriodoActivo
                    Case 1
                        ValorPeriodoActivo = at.Valor1P
                    Case 2
                        ValorPeriodoActivo = at.Valor2P
                    Case 3
                        ValorPeriodoActivo = at.Valor3P
                End Select

            Else

                Dim at As DALIMAGENS.ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup = DALIMAGENS.DB.Select().From(DALIMAGENS.ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Schema) _
                    .Where(DALIMAGENS.ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Columns.Fk_Ano).IsEqualTo(Pk_Ano) _
                    .And(DALIMAGENS.ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Columns.Fk_Disciplina).IsEqualTo(Fk_Disciplina) _
                    .And(DALIMAGENS.ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Columns.AnoLectivo).IsEqualTo(AnoLectivo.Ano) _
                    .And(DALIMAGENS.ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup.Columns.Fk_Escola).IsEqualTo(Fk_EscolaSelecionaParaGraficos).ExecuteSingle(Of DALIMAGENS.ArmazenamentoDadosPorAnalogoDisciplinaEscolaAgrup)()

                If at Is Nothing Then Continue For

                Select Case PeriodoActivo
                    Case 1
                        ValorPeriodoActivo = at.Valor1P
                    Case 2
                        ValorPeriodoActivo = at.Valor2P
                    Case 3
                        ValorPeriodoActivo = at.Valor3P
                End Select

            End If

            ' The label is AnoLectivoX and the value comes from the chosen period column; entries
            ' follow the sorted order of colcAnosLectivos.
            ltsDTOAnaliseDosAnos.Add(New DALDTOs.DTOAnaliseDosAnos(AnoLectivo.AnoLectivoX, ValorPeriodoActivo))

        Next

        Return ltsDTOAnaliseDosAnos

    End Function

    ''' <summary>
    ''' For each school year in the fixed list, returns the percentage of enrolment lines not marked
    ''' TransitaAno, keyed by that year. Only Matricula situations 1 and 6 in the given anoLectivo
    ''' count, and the school filter applies only when idEscola is neither -1 nor 0. Key 1 covers
    ''' years 1 to 4 together.
    ''' </summary>
    Public Function DaPercentagensDeNegativas(ByVal anoLectivo As Integer, ByVal idEscola As Integer) As Dictionary(Of Int32, Double)
        ' Lista com os anos escolares por que vamos calcular a percentagem
        Dim LstAnosEscolares As Integer() = New Integer() {13, 12, 11, 10, 9, 8, 7, 6, 5, 1}
        Dim util As New GLOBAL_.UtilService

        Dim dictPercentagens As New Dictionary(Of Int32, Double)

        For Each ano As Integer In LstAnosEscolares

            ' Alterar o ano escolar para sql
            Dim AnoEscolar As String = ""
            ' The year becomes a parenthesised list that is passed as the ano parameter, so key 1
            ' stands for "(1, 2, 3, 4)".
            Select Case ano
                Case 1, 2, 3, 4
                    AnoEscolar = "(1, 2, 3, 4)"
                Case 5
                    AnoEscolar = "(5)"
                Case 6
                    AnoEscolar = "(6)"
                Case 7
                    AnoEscolar = "(7)"
                Case 8
                    AnoEscolar = "(8)"
                Case 9
                    AnoEscolar = "(9)"
                Case 10
                    AnoEscolar = "(10)"
                Case 11
                    AnoEscolar = "(11)"
                Case 12
                    AnoEscolar = "(12)"
                Case 13
                    AnoEscolar = "(13)"
            End Select

            ' Construir a query sql
            Dim query As String = "SELECT DISTINCT " & DALENSINOBASICO.Turma.Columns.Pk_Turma & ", " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula
            query &= ", " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & ", " & DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno & " "

            query &= "FROM " & DALENSINOBASICO.Tables.Turma & " "
            query &= "JOIN " & DALENSINOBASICO.Tables.Matricula & " ON " & DALENSINOBASICO.Turma.Columns.Pk_Turma & " = " & DALENSINOBASICO.Matricula.Columns.Fk_Turma & " "
            query &= "JOIN " & DALENSINOBASICO.Tables.LinhaMatricula & " ON " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " = " & DALENSINOBASICO.LinhaMatricula.Columns.Fk_Matricula & " "

            query &= "WHERE " & DALENSINOBASICO.Turma.Columns.Fk_Ano & " IN @ano and " & DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6) AND " & DALENSINOBASICO.Turma.Columns.AnoLectivo & " = @anoLectivo "
            ' When set, the school key is written into the query text and qualified by the Turma
            ' table name.
            If idEscola <> -1 And idEscola <> 0 Then query &= "AND " & DALENSINOBASICO.Tables.Turma & "." & DALENSINOBASICO.Turma.Columns.Fk_Escola & " = " & idEscola & " "

            query &= "ORDER BY " & DALENSINOBASICO.Turma.Columns.Pk_Turma

            Dim dtAlunos As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("ano", AnoEscolar), SQL.Parameter("anoLectivo", anoLectivo))

            'Calcular a percentagem de negativas para o ano corrente
            Dim negativas As Integer = 0
            For Each linha As DataRow In dtAlunos.Rows
                ' TryGetValue falls back to False, so rows with a null or unreadable TransitaAno
                ' are counted as negatives.
                If util.TryGetValue(Of Boolean)(linha("TransitaAno"), False) Then Continue For
                negativas += 1
            Next
            ' The "/" operator works in Double, so with no rows 0/0 gives NaN instead of raising
            ' an error, and the next line replaces that with 0. Example: 6 out of 40 rows gives
            ' 15.
            Dim percentagem As Double = Math.Round((negativas * 100) / dtAlunos.Rows.Count, 2)
            If dtAlunos.Rows.Count = 0 Then percentagem = 0

            'Adicionar o ano e a percentagem de negativas ao dictionary
            dictPercentagens(ano) = percentagem
        Next

        Return dictPercentagens

    End Function

End Class
End Namespace
