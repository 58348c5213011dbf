Imports BriteRix.DAL
Imports BriteRix.DALIDENT
Imports SubSonic
Imports MilaLia.Core.Extensions.Data

Namespace DAL
Partial Public Class ImpressoesService

    ''' <summary>
    ''' Devolve o Mapa 082 :: Mapa de disciplinas/módulos para exames de recuperação 
    ''' do Aluno IDAluno (num determinado Ano Lectivo)
    ''' </summary>
    ''' <param name="IdEpoca">Identificação da Epoca de Recuperação</param>
    ''' <param name="IDAluno">Identificação do Aluno</param>
    ''' <param name="OrdemNaturalModulos">Indica que a ordem dos módulos a apresentar é o à natural</param>
    ''' <param name="ComDataHora">Indica se o mapa de provas de recuperação detêm informação sobre a Data e Hora das mesmas</param>
    ''' <returns>Datatable com resultados</returns>
    ''' <remarks>
    ''' TARGET :: MAPAS
    ''' ALIAS :: Modulos do Aluno Componente da Nota
    ''' </remarks>
    Public Function ImprimirMapa082(ByVal IdEpoca As Integer, ByVal IDAluno As Integer, ByVal OrdemNaturalModulos As Boolean, ByVal ComDataHora As Boolean) As DataTable
        ' Returns one row per module of each subject the student must resit in the given season.
        ' Date, time and room are filled only when ComDataHora is set and a calendar entry exists
        ' for the module; otherwise they are "".
        Dim dtRetorno As New DataTable
        Dim lCalendarioProva As List(Of DALDTOs.DTOCalendarioEpocaRecuperacao)
        Dim Servico As New ProvasRecuperacaoService

        '' definir estrutura do datatable de retorno
        With dtRetorno
            .Columns.Add("Disciplina", GetType(System.String))
            .Columns.Add("NumModulo", GetType(System.String))
            .Columns.Add("AnoModulo", GetType(System.String))
            .Columns.Add("NomeModulo", GetType(System.String))
            .Columns.Add("DataProva", GetType(String))
            .Columns.Add("HoraProva", GetType(String))
            .Columns.Add("SalaProva", GetType(System.String))
            .AcceptChanges()
        End With

        '' obter dados para impressao
        For Each item In Servico.DaListaDisciplinasModulosAlunoProvaRecuperacao(IdEpoca, IDAluno, OrdemNaturalModulos)
            ' A fresh, empty list for each subject means the lookup finds nothing when ComDataHora
            ' is off. It also stops one subject's calendar from being used for the next.
            lCalendarioProva = New List(Of DALDTOs.DTOCalendarioEpocaRecuperacao)

            '' Obter as provas de recuperação marcadas para esta disciplina
            If ComDataHora Then
                lCalendarioProva = Servico.DaListaProvasRecuperacaoCalendarioPorDisciplina(IdEpoca, item.FK_Discipina, False)
            End If

            For Each item_modulo In item.Lista_Modulos
                Dim sDia, sHora, sSala As String
                sDia = ""
                sHora = ""
                sSala = ""

                '' se estiver activo imprimir com data
                If ComDataHora Then
                    ' If a module has several calendar entries, only the first is printed. If it
                    ' has none, the three fields stay "".
                    Dim ProvaRecCale = (From sr In lCalendarioProva
                                       Where sr.Fk_Modulo = item_modulo.FK_Modulo).FirstOrDefault
                    If Not ProvaRecCale Is Nothing Then
                        sDia = ProvaRecCale.Data_Prova
                        sHora = ProvaRecCale.Hora_Prova
                        sSala = ProvaRecCale.Sala_Prova
                    End If
                End If

                '' adicionar ao datatable de retorno
                dtRetorno.Rows.Add(item.Nome_Disciplina, item_modulo.Codigo_Modulo, item_modulo.Ano_Modulo, item_modulo.Nome_Modulo, sDia, sHora, sSala)
            Next

            '' aceitar alterações no datatable
            dtRetorno.AcceptChanges()
        Next

        '' devolver datatable com resultados
        Return dtRetorno
    End Function

    ''' <summary>
    ''' Devolve o Mapa 083 :: Mapa de inscrições realizadas em exames de recuperação
    ''' </summary>
    ''' <param name="IDEpoca">Identificação da Epoca de Recuperação</param>
    ''' <param name="Data">Data</param>
    ''' <returns>Datatable com resultados</returns>
    ''' <remarks>
    ''' TARGET :: MAPAS
    ''' ALIAS :: BR.135
    ''' </remarks>
    Public Function ImprimirMapa083(ByVal IDEpoca As Integer, ByVal Data As String) As DataTable
        ' Returns one row per resit exam scheduled for the season on the given day, ordered by
        ' subject name and then module name. Each row carries the count of students listed for
        ' that subject and module.
        Dim dtRetorno As New DataTable
        Dim dsResultados As DataSet
        Dim Servico As New ProvasRecuperacaoService
        Dim sSQL As String
        Dim sHora As String
        Dim sSala As String

        '' definir estrutura do datatable de retorno
        With dtRetorno
            .Columns.Add("Disciplina", GetType(System.String))
            .Columns.Add("Modulo", GetType(System.String))
            .Columns.Add("Hora", GetType(System.String))
            .Columns.Add("Sala", GetType(System.String))
            .Columns.Add("NumAlunos", GetType(System.Int32))
            .AcceptChanges()
        End With

        '' obter dados para impressao
        sSQL = DB.Select(CalendarioEpocaRecuperacao.Columns.Fk_Disciplina, CalendarioEpocaRecuperacao.Columns.Fk_Modulo, CalendarioEpocaRecuperacao.Columns.DataProva, CalendarioEpocaRecuperacao.Columns.HoraProva, CalendarioEpocaRecuperacao.Columns.SalaProva, Disciplina.Columns.NomeExtenso, ModuloCurricular.Columns.Designacao).From(CalendarioEpocaRecuperacao.Schema).InnerJoin(ModuloCurricular.Pk_ModuloCurricularColumn, CalendarioEpocaRecuperacao.Fk_ModuloColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, CalendarioEpocaRecuperacao.Fk_DisciplinaColumn).BuildSqlStatement()
        ' Data is read by CONVERT style 105, so it must be dd-mm-yyyy or SQL Server rejects it.
        ' Single quotes are doubled so that Data cannot close the string literal.
        sSQL = sSQL & "WHERE (" & CalendarioEpocaRecuperacao.Columns.Fk_EpocaRecuperacao & " = " & IDEpoca & ") AND (" & CalendarioEpocaRecuperacao.Columns.DataProva & " = CONVERT(DATETIME,'" & Replace(Data, "'", "''") & "',105)) "
        sSQL = sSQL & "ORDER BY " & Disciplina.Columns.NomeExtenso & ", " & ModuloCurricular.Columns.Designacao & " "
        dsResultados = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
        For Each rwProvas As DataRow In dsResultados.Tables(0).Rows
            sHora = ""
            sSala = ""
            ' This makes one service call per scheduled exam, so the cost grows with the number of
            ' exams on that day.
            Dim iNumAlunos As Integer = Servico.DaListaAlunosClassificacaoProvaRecuperacao(IDEpoca, CInt(rwProvas("FK_Disciplina")), CInt(rwProvas("FK_Modulo"))).Count
            ' A null hour or room is printed as "" rather than raising an error in CStr.
            If Not rwProvas("HoraProva") Is DBNull.Value Then sHora = CStr(rwProvas("HoraProva"))
            If Not rwProvas("SalaProva") Is DBNull.Value Then sSala = CStr(rwProvas("SalaProva"))

            '' adicionar ao datatable de retorno
            dtRetorno.Rows.Add(CStr(rwProvas("NomeExtenso")), CStr(rwProvas("Designacao")), sHora, sSala, iNumAlunos)
        Next

        '' aceitar alterações no datatable
        dtRetorno.AcceptChanges()

        '' devolver datatable com resultados
        Return dtRetorno

    End Function

    ''' <summary>
    ''' Devolve o Mapa 086 :: Mapa de lista de assinatura para reunião do conselho de directores de turma
    ''' </summary>
    ''' <param name="IDEscola">Identificação da escola</param>
    ''' <param name="AnoLectivo">Ano Lectivo</param>
    ''' <returns>Datatable com resultados</returns>
    ''' <remarks>
    ''' TARGET :: MAPAS
    ''' </remarks>
    Public Function ImprimirMapa086(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As DataTable
        ' Returns one signature row per distinct class name, year and class director in the school
        ' year. The Rubrica column is always "".
        Dim dtRetorno As New DataTable
        Dim dsResultados As DataSet
        Dim sNomeDirector As String
        Dim sDesignacaoTurma As String
        Dim lIDProfessores As List(Of Integer)
        Dim lProfessores As List(Of Professor)

        '' definir colunas do datatable de retorno
        With dtRetorno
            .Columns.Add("DirectorTurma", GetType(System.String))
            .Columns.Add("Turma", GetType(System.String))
            '' a rubrica é substituida por "" uma vez que será para "carimbar"
            .Columns.Add("Rubrica", GetType(System.String))
            .AcceptChanges()
        End With

        '' determinar que Professores (Id) ocupam esse cargo no ano indicado
        dsResultados = DB.Select(New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_ProfessorDirectorTurmaColumn, "Fk_ProfessorDirectorTurma", AggregateFunction.GroupBy)).From(Turma.Schema).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet()
        ' If no class has a director, the IN clause below gets a list holding 0 instead of an
        ' empty list, so the generated SQL stays valid.
        lIDProfessores = dsResultados.Tables(0).Distinct(Turma.Columns.Fk_ProfessorDirectorTurma).ToList

        '' determinar que Professores (Id) ocupam esse cargo no ano indicado
        '' e para cada um obter os seus Nomes
        lProfessores = (New ProfessorCollection).Where(Professor.Columns.Pk_Professor, SubSonic.Comparison.In, IIf(lIDProfessores.Count = 0, New Integer() {0}.ToList, lIDProfessores)).Load().GetList()

        '' obter dados para impressao
        For Each rwResultado As DataRow In dsResultados.Tables(0).Rows
            ' A null director becomes 0, which matches no loaded professor, so the row is still
            ' printed with an empty name.
            Dim IDProfessor As Integer = rwResultado.Try(Turma.Columns.Fk_ProfessorDirectorTurma, 0)

            sDesignacaoTurma = ""
            sNomeDirector = ""
            Dim objProfessor As Professor = lProfessores.Find(Function(x) x.Pk_Professor = IDProfessor)
            If Not objProfessor Is Nothing Then
                sNomeDirector = objProfessor.Nome
            End If

            '' definição da designação da turma
            '' - formatada <ANO>(codigo do ano) <DESIGNACAO>
            If Not rwResultado("IDAno") Is DBNull.Value Then
                ' Only the three curricular years get a prefix. For any other year the designation
                ' is the class name alone, e.g. "2(11) A" versus "A".
                Select Case CInt(rwResultado("IDAno"))
                    Case CInt(AnoCurricular.Décimo)
                        sDesignacaoTurma = "1(10) "
                    Case CInt(AnoCurricular.Undécimo)
                        sDesignacaoTurma = "2(11) "
                    Case CInt(AnoCurricular.Décimo_Segundo)
                        sDesignacaoTurma = "3(12) "
                End Select
            End If
            sDesignacaoTurma = sDesignacaoTurma & rwResultado.Try(Of String)("NomeTurma", "")

            '' adicionar ao datatable de retorno
            dtRetorno.Rows.Add(sNomeDirector, sDesignacaoTurma, "")
        Next

        '' aceitar alterações no datatable
        dtRetorno.AcceptChanges()

        '' devolver datatable com resultados
        Return dtRetorno
    End Function

    ''' <summary>
    ''' Devolve o Mapa 106 :: Mapa de Lista de Assinatura para reuniões do conselho ped.
    ''' </summary>
    ''' <param name="IDEscola">Identificação da escola</param>
    ''' <param name="AnoLectivo">Ano Lectivo</param>
    ''' <returns>Datatable com resultados</returns>
    ''' <remarks>
    ''' TARGET :: MAPAS
    ''' </remarks>
    Public Function ImprimirMapa106(ByVal IDEscola As Integer, ByVal AnoLectivo As Integer) As DataTable
        ' Builds one row per course. It holds the course directors joined by ";" and the course's
        ' classes joined by " ; " inside parentheses after the course name.
        Dim dtRetorno As New DataTable
        Dim dsResultados As DataSet
        Dim lIDCursos As List(Of Integer)
        Dim lIDProfessores As List(Of Integer)
        Dim lProfessores As List(Of Professor)
        Dim sNomeAno As String
        Dim sNomeCurso As String
        Dim rows() As DataRow
        Dim sDesignacaoTurma As String

        '' definir colunas do datatable de retorno
        With dtRetorno
            .Columns.Add("DirectorTurma", GetType(System.String))
            .Columns.Add("Turma", GetType(System.String))
            '' a rubrica é substituida por "" uma vez que será para "carimbar"
            .Columns.Add("Rubrica", GetType(System.String))
            .AcceptChanges()
        End With

        Dim cc = DB.Select(New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy), New Aggregate(Curso.NomeColumn, "NomeCurso", AggregateFunction.GroupBy), New Aggregate(Curso.Pk_CursoColumn, "IDCurso", AggregateFunction.GroupBy), New Aggregate(Curso.NomeColumn, "NomeCurso", AggregateFunction.GroupBy), New Aggregate(Turma.Fk_ProfessorDirectorCursoColumn, "FK_ProfessorDirectorCurso", AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo)

        ' Ordering by course name and then year means lIDCursos, built in first-seen order, prints
        ' courses alphabetically. Within each course, classes are listed by year.
        dsResultados = cc.OrderAsc(Curso.NomeColumn.QualifiedName).OrderAsc(Turma.Columns.Fk_Ano).ExecuteDataSet()


        '' determinar que Professores (Id) ocupam esse cargo no ano indicado
        lIDProfessores = dsResultados.Tables(0).Distinct(Turma.Columns.Fk_ProfessorDirectorCurso).ToList

        '' determinar que Professores (Id) ocupam esse cargo no ano indicado
        '' e para cada um obter os seus Nomes
        lProfessores = (New ProfessorCollection).Where(Professor.Columns.Pk_Professor, SubSonic.Comparison.In, IIf(lIDProfessores.Count = 0, New Integer() {0}.ToList, lIDProfessores)).Load().GetList()

        '' determinar que cursos existem nos resultados
        lIDCursos = New List(Of Integer)
        ' Collects distinct course IDs in the order they first appear in the sorted results.
        For Each rwResultado As DataRow In dsResultados.Tables(0).Rows
            If Not lIDCursos.Contains(CInt(rwResultado("IDCurso"))) Then
                lIDCursos.Add(CInt(rwResultado("IDCurso")))
            End If
        Next

        '' obter dados para impressao
        For i As Integer = 0 To lIDCursos.Count - 1
            sNomeAno = ""
            sDesignacaoTurma = ""
            sNomeCurso = ""

            '' para cada curso encontrado nos resultados
            rows = dsResultados.Tables(0).Select("IDCurso = " & lIDCursos.Item(i) & "")

            '' saltar para os resultados obtidos que sejam do mesmo curso
            For Each rwResultado As DataRow In rows
                Dim IDProfessor As Integer = rwResultado.Try(Turma.Columns.Fk_ProfessorDirectorCurso, 0)
                Dim sAnoTurma As String = ""
                Dim sNomeDirector As String = ""

                ' If the director ID is 0 or matches no loaded professor, the name stays "" and is
                ' not added.
                If Not lProfessores Is Nothing AndAlso lProfessores.Exists(Function(x) x.Pk_Professor = IDProfessor) Then
                    sNomeDirector = lProfessores.Find(Function(x) x.Pk_Professor = IDProfessor).Nome
                End If

                '' adicionar nome professor
                If Trim(sNomeDirector) <> "" Then
                    ' Each result row is one class, so a director who heads several classes of the
                    ' course is appended once per class.
                    If Trim(sNomeAno) = "" Then
                        sNomeAno = sNomeDirector
                    Else
                        sNomeAno = sNomeAno & ";" & sNomeDirector
                    End If
                End If

                ' Keeps the course name up to and including the space before " (A Partir", matched
                ' case-insensitively. For "Gestão (A Partir ...)", InStr gives 7 and Mid returns
                ' "Gestão " with its trailing space. If the marker is absent, InStr gives 0 and
                ' the whole course name is kept.
                Dim iPosMarca As Integer = InStr(rwResultado.Try(Of String)("NomeCurso", ""), " (A Partir", CompareMethod.Text)
                sNomeCurso = rwResultado.Try(Of String)("NomeCurso", "")
                If iPosMarca > 0 Then sNomeCurso = Mid(sNomeCurso, 1, iPosMarca)

                '' definição da designação da turma
                '' - formatada <ANO>(codigo do ano) <DESIGNACAO>
                If Not rwResultado("IDAno") Is DBNull.Value Then
                    Select Case CInt(rwResultado("IDAno"))
                        Case CInt(AnoCurricular.Décimo)
                            sAnoTurma = "1(10) "
                        Case CInt(AnoCurricular.Undécimo)
                            sAnoTurma = "2(11) "
                        Case CInt(AnoCurricular.Décimo_Segundo)
                            sAnoTurma = "3(12) "
                    End Select
                End If

                '' adicionar nome turma
                If Not rwResultado("NomeTurma") Is DBNull.Value Then
                    ' A class with a null name is left out of the list. Example: "Gestão  (1(10) A
                    ' ; 2(11) B)".
                    If Trim(sDesignacaoTurma) = "" Then
                        sDesignacaoTurma = sAnoTurma & CStr(rwResultado("NomeTurma"))
                    Else
                        sDesignacaoTurma = sDesignacaoTurma & " ; " & sAnoTurma & CStr(rwResultado("NomeTurma"))
                    End If
                End If
            Next

            '' adicionar ao datatable de retorno
            dtRetorno.Rows.Add(sNomeAno, sNomeCurso & " (" & sDesignacaoTurma & ")", "")
        Next

        '' aceitar alterações no datatable
        dtRetorno.AcceptChanges()

        '' devolver datatable com resultados
        Return dtRetorno
    End Function

    ''' <summary>
    ''' Devolve o Mapa 087 :: Lista de presenças dos professores podendo cada turma
    ''' ser individualizada ou por ciclos de estudo, devendo imprimir as datas 
    ''' do período de aulas assistidas.
    ''' </summary>
    ''' <param name="IDTurma">Identificação da turma a imprimir a lista</param>
    ''' <param name="DataInicio">Data de inicio a partir do qual se pretende começar a imprimir a lista</param>
    ''' <param name="DataFim">Data de fim</param>
    ''' <returns>Datatable com resultados</returns>
    ''' <remarks>
    ''' TARGET :: MAPAS
    ''' ALIAS :: BR.
    ''' </remarks>
    Public Function ImprimirMapa087(ByVal IDTurma As Integer, ByVal DataInicio As Date, ByVal DataFim As Date) As DataTable
        ' Returns one row per timetabled date, period, subject and teacher where no lesson summary
        ' exists. Periods that have a summary produce no row.
        Dim dtRetorno As New DataTable
        Dim dsSumarios As DataSet
        Dim dsHorarios As DataSet
        Dim sSQL As String = ""
        Dim objServico As New UtilService
        Dim lSumariosResumo As List(Of String)  '' -> <DATA>|<TEMPO>|<APLICACAO TURMA>|<DISCIPLINA>|<PROFESSOR>
        Dim oTurma As New Turma(IDTurma)
        Dim sTurma As String = ""

        '' definir estrutura do datatable de retorno
        With dtRetorno
            .Columns.Add("Data", GetType(System.String))
            .Columns.Add("Tempo", GetType(System.String))
            .Columns.Add("Ano_Turma", GetType(System.String))
            .Columns.Add("Disciplina", GetType(System.String))
            .Columns.Add("Professor", GetType(System.String))
            .AcceptChanges()
        End With

        '' Definir designação da turma (DisciplinaNome)
        '' -> Para tal é necessário determinar o Ano a que pertence e depois a designação
        '' -> {< ANO: 1(10) | 2(11) | 3(12) > < DIRECTOR CURSO >} { < DESIGNAÇÃO APLICAC TURMA >}
        Select Case oTurma.Fk_Ano
            ' For any other year sTurma stays "", and the rows are printed without a class
            ' designation.
            Case AnoCurricular.Décimo
                sTurma = "1(10) " & oTurma.Designacao
            Case AnoCurricular.Undécimo
                sTurma = "2(11) " & oTurma.Designacao
            Case AnoCurricular.Décimo_Segundo
                sTurma = "3(12) " & oTurma.Designacao
        End Select
        sSQL = DB.Select(ProfessorSumario.Columns.Fk_OfertaTurno, ProfessorSumario.Columns.DataSumario, AnoLectivoTempoLectivo.Columns.Tempo).From(ProfessorSumario.Schema).InnerJoin(AnoLectivoTempoLectivo.Pk_AnoLectivoTempoLectivoColumn, ProfessorSumario.Fk_TempoLectivoColumn).BuildSqlStatement()
        ' ToShortDateString follows the current culture, but CONVERT style 105 reads dd-mm-yyyy,
        ' so the short date must be day-month-year. BETWEEN includes both DataInicio and DataFim.
        sSQL = sSQL & "WHERE (" & ProfessorSumario.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & ProfessorSumario.Columns.DataSumario & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToShortDateString & "',105) AND CONVERT(DATETIME,'" & DataFim.ToShortDateString & "',105)) "
        dsSumarios = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
        '' obter datas de contactos previstos no horário
        sSQL = DB.Select(HorarioData.Columns.Data, HorarioData.Fk_OfertaTurnoColumn.QualifiedName, HorarioData.Columns.TempoLectivo, Disciplina.Columns.NomeExtenso).From(HorarioData.Schema).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, HorarioData.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).BuildSqlStatement()
        sSQL = sSQL & "WHERE (" & Tables.HorarioData & "." & HorarioData.Columns.Fk_Turma & " = " & IDTurma & ") AND (" & HorarioData.Columns.Data & " BETWEEN CONVERT(DATETIME,'" & DataInicio.ToShortDateString & "',105) AND CONVERT(DATETIME,'" & DataFim.ToShortDateString & "',105)) "
        ' The joins can repeat a timetable slot, so grouping keeps one row per date, period, turn
        ' and subject. The ORDER BY then lists rows chronologically and by period.
        sSQL = sSQL & "GROUP BY " & HorarioData.Columns.Data & ", " & HorarioData.Columns.TempoLectivo & ", " & HorarioData.Fk_OfertaTurnoColumn.QualifiedName & ", " & Disciplina.NomeExtensoColumn.QualifiedName & " "
        sSQL = sSQL & "ORDER BY " & HorarioData.Columns.Data & ", " & HorarioData.Columns.TempoLectivo & " "
        dsHorarios = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)
        lSumariosResumo = New List(Of String)
        For Each rwHorariosData As DataRow In dsHorarios.Tables(0).Rows
            Dim lSumariosResults As New List(Of String)
            Dim rwsSumarios() As DataRow

            '' determinar se é necessário/possível obter os dados dos sumários relacionados com os contactos
            '' -> Os sumários em si ocorrem num dia (não há sumários de várias datas). 
            '' -> Para tal o elemento data não interessa, já que o Sumário ocorre num dia
            rwsSumarios = dsSumarios.Tables(0).Select("FK_OfertaTurno = " & CInt(rwHorariosData("FK_OfertaTurno")) & " AND Tempo = " & CInt(rwHorariosData("TempoLectivo")) & "")
            For Each rowSumario As DataRow In rwsSumarios
                ' A timetabled slot counts as taught only when a summary for the same turn and
                ' lesson period also has the same date. Both sides go through CDateMinha so the
                ' string forms compare as dates.
                If UtilService.CDateMinha(CStr(rowSumario("DataSumario"))) = UtilService.CDateMinha(CStr(rwHorariosData("Data"))) Then
                    lSumariosResults.Add(CStr(rwHorariosData("Data")))
                End If
            Next

            '' se não existem sumários nas datas pretendidas (os sumários existem apenas quando houver aulas)
            '' -> Determinar professor da turma
            If lSumariosResults.Count = 0 Then
                Dim sNomeProfessor As String = ""
                Dim dsProfsTurno As DataSet
                Dim IdProfessor As Integer

                '' determinar professores (Id) desta turma
                sSQL = DB.Select(ProfessorTurno.Columns.Fk_Professor).From(ProfessorTurno.Schema).BuildSqlStatement()
                ' Only teachers whose assignment on the turn ends on or after DataFim are listed.
                ' Anyone whose Fim is earlier is left out, even if they held the turn during the
                ' range.
                sSQL = sSQL & "WHERE (" & ProfessorTurno.Columns.Fk_OfertaTurno & " = " & CInt(rwHorariosData("FK_OfertaTurno")) & ") AND (" & ProfessorTurno.Columns.Fim & " >= CONVERT(DATETIME,'" & DataFim.ToShortDateString & "',105)) "
                dsProfsTurno = ServicoUtil.GetDataSet(DataService.GetInstance("SubSonicProvider").DefaultConnectionString, sSQL)

                '' para cada um obter o seu nome e adicioná-lo
                For Each rwProfsTurno As DataRow In dsProfsTurno.Tables(0).Rows
                    ' A null FK_Professor becomes 0, and no professor is then loaded for it.
                    IdProfessor = objServico.TryGetValue(Of Integer)(rwProfsTurno("FK_Professor"), 0)

                    If IdProfessor <> 0 Then
                        Dim objProfessor As New Professor(IdProfessor)
                        sNomeProfessor = objProfessor.Nome
                    End If

                    '' construir entrada para a disciplina(com professor responsável) para o contacto indicado
                    Dim sLinha As String = CStr(rwHorariosData("Data")) & "#" & CStr(rwHorariosData("TempoLectivo")) & "#" & sTurma & "#" & CStr(rwHorariosData("NomeExtenso")) & "#" & sNomeProfessor

                    '' validar se já existe cruzamento (possivel situação em que o Contacto dá cruzamento em que existe
                    '' o mesmo docente em 2 disciplinas em contacto para o mesmo tempo lectivo
                    If Not lSumariosResumo.Contains(sLinha) Then
                        ' The key joins date, period, class, subject and teacher with '#'. This
                        ' stops the same teacher being listed twice when two subjects share the
                        ' same period.
                        lSumariosResumo.Add(sLinha)

                        '' adicionar ao datatable de retorno
                        If sNomeProfessor <> "" Then
                            ' A teacher with no name gets no row, but the key is still recorded,
                            ' so a later identical key is also skipped.
                            dtRetorno.Rows.Add(CStr(rwHorariosData("Data")), CStr(rwHorariosData("TempoLectivo")), sTurma, CStr(rwHorariosData("NomeExtenso")), sNomeProfessor)
                        End If
                    Else
                        '' nada fazer -> não adicionar linha de sumário

                    End If
                Next
            End If
        Next

        dtRetorno.AcceptChanges()

        '' devolver datatable com resultados
        Return dtRetorno
    End Function

End Class
End Namespace
