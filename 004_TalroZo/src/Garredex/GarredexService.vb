' Connects the school management data with the SIGA/Garredex integration. It lists the teachers
' working in a school year together with their main school. It reads and saves each staff member's
' permission to export identification data to SIGA. It applies an ASE escalão sent by SIGA to the
' student's enrolments and SASE application, and it records SIGA access logs. For teachers,
' GetDocentes first resolves one school per teacher through GetDocentesEEscolas, then loads
' personal data through GetDadosDocentes and joins the two by teacher key. The escalão update runs
' Basic, then Professional, then SASE, and logs each change through SaveLogUpdateEscalao.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.DALDTOsPESSOAL
Imports TalroZo.EnsinoBasico
Imports ServiceStack.Text
Imports ServiceStack
Imports System.Data.SqlClient

Namespace Garredex
    Public Class GarredexService

        ''' <summary>
        ''' Returns the consent text shown for sending absences. UsaSiga chooses whether the text
        ''' names SIGA or the municipality as the receiver.
        ''' </summary>
        Public Function GetInfo_ExportaMunicipio(UsaSiga As Boolean) As String
            If UsaSiga Then Return "Permite o envio de faltas para o SIGA"
            Return "Permite o envio de faltas para o Município"
        End Function

        Public Function GetInfo_ExportaSIGA() As String
            Return "Ao autorizar, permite ao sistema SIGA recolher dados de identificação para emissão/criação do cartão escolar (a recolha é feita para os funcionários com registo biográfico aberto no ano civíl e/ou ativo atual)"
        End Function

        Public Function GetInfo_ExportaSIGA_D_ND() As String
            Return "(ao autorizar, permite ao sistema SIGA recolher os seus dados de identificação para emissão/criação do cartão escolar)"
        End Function

        ''' <summary>
        ''' Row shape for the teacher query in GetDadosDocentes. The column aliases there (NIF,
        ''' NumeroIdentificacao) line up with these property names, and the string properties start
        ''' as empty strings.
        ''' </summary>
        Private Class DadosDocente
            Public Property PK_Professor As Integer
            Public Property Nome As String = ""
            Public Property NIF As String = ""
            Public Property Telefone As String = ""
            Public Property Email As String = ""
            Public Property NumeroIdentificacao As String = ""

        End Class


        ''' <summary>
        ''' Serialises the GetDocentes list to a JSON string using the ServiceStack ToJson
        ''' extension.
        ''' </summary>
        Public Function GetDocentesJson(anoLetivo As Integer) As String
            Return GetDocentes(anoLetivo).ToJson()
        End Function

        ''' <summary>
        ''' Builds one DTO per teacher who has active teaching in anoLetivo and is not deleted. Each
        ''' DTO carries the name, NIF, phone, email and identification number, plus the name and
        ''' MISI code of the teacher's main school.
        ''' </summary>
        Public Function GetDocentes(anoLetivo As Integer) As List(Of DTOGarredexInfoPessoal)
            Dim resultados As New List(Of DTOGarredexInfoPessoal)
            Dim filtroDocentesEscolas As Dictionary(Of Integer, Integer) = GetDocentesEEscolas(anoLetivo)
            ' When no subsystem query returns any teacher, the method returns the empty list and
            ' never queries schools or teacher records.
            If Not filtroDocentesEscolas.Any Then Return resultados


            ' Distinct is applied so each school is looked up once, even when many teachers share
            ' it.
            Dim idsEscolas As IEnumerable(Of Integer) = filtroDocentesEscolas.Values.Distinct
            Dim escolasAgrupamento As Dictionary(Of Integer, GalmelioDal.DALIDENT.EscolasAgrupamento) = EnsinoBasico.UtilService.HashEscolaAgrupamento(idsEscolas)

            Dim idsDocentes As List(Of Integer) = filtroDocentesEscolas.Keys.ToList
            ' Only teachers whose d_professor row is not deleted come back here. A teacher present
            ' in the dictionary but deleted in d_professor is therefore missing from the result.
            Dim listaDadosDocentes As List(Of DadosDocente) = GetDadosDocentes(idsDocentes)

            For Each dadosPessoais As DadosDocente In listaDadosDocentes
                Dim escola As String = ""
                Dim codEscola As String = ""
                ' School name and code stay empty when the teacher's school id is not found in the
                ' lookup. For the Recorrente subsystem, the query fixes the school id at 1.
                If filtroDocentesEscolas.ContainsKey(dadosPessoais.PK_Professor) Then
                    Dim fkEscola As Integer = filtroDocentesEscolas(dadosPessoais.PK_Professor)
                    If escolasAgrupamento.ContainsKey(fkEscola) Then
                        Dim escolaAnolectivo As GalmelioDal.DALIDENT.EscolasAgrupamento = escolasAgrupamento(fkEscola)
                        escola = escolaAnolectivo.NomeEscola
                        codEscola = escolaAnolectivo.CodigoEscolaMISI
                    End If
                End If
                ' Constructor arguments are positional. Only the name, NIF, phone, email, school
                ' name, school code and identification number come from the data; the remaining
                ' arguments are passed as fixed empty or constant values.
                Dim docente As New DTOGarredexInfoPessoal(dadosPessoais.Nome, _
                                   dadosPessoais.NIF, _
                                   "", _
                                   "", "", "", dadosPessoais.Telefone, _
                                   "", _
                                   dadosPessoais.Email, _
                                   True, _
                                   escola, _
                                   codEscola, _
                                   "", _
                                   dadosPessoais.NumeroIdentificacao, "", _
                                   "0", _
                                   0, _
                                   False, _
                                   "", _
                                   "", _
                                   "", _
                                   "", _
                                   "", _
                                   "", _
                                   "")
                resultados.Add(docente)
            Next

            Return resultados

        End Function


        ''' <summary>
        ''' Loads the personal fields of the given teachers from d_professor in the Ident database.
        ''' A Nothing or empty list returns an empty list before any SQL runs, because an empty IN
        ''' () list would not be valid SQL.
        ''' </summary>
        Private Function GetDadosDocentes(idsDocentes As List(Of Integer)) As List(Of DadosDocente)
            If idsDocentes Is Nothing OrElse Not idsDocentes.Any Then Return New List(Of DadosDocente)
            ' The ids are integers joined with ToCsv directly into the IN clause, so no parameters
            ' are used for them.
            Dim consulta As String = $"select PK_Professor, Nome, NumeroContribuinte NIF, Telefone ,Email, NumID as NumeroIdentificacao from d_professor WHERE PK_Professor in ({idsDocentes.ToCsv}) AND Apagado=0;"
            Return DataTables.ToTypedList(Of DadosDocente)(SQL.Q([Shared].BdItem.Ident, consulta, SQL.EmptyParam))

        End Function

        ''' <summary>
        ''' Maps each teacher id to a single school id for the school year. The map is built from
        ''' the enabled subsystems (Regular, Profissional, Recorrente, EFA) by summing teaching load
        ''' per teacher and school and keeping the school with the highest sum.
        ''' </summary>
        Private Function GetDocentesEEscolas(anoLetivo As Integer) As Dictionary(Of Integer, Integer)

            Dim queries As New List(Of String)
            ' Each enabled subsystem contributes one SELECT with the same three columns
            ' (Fk_Professor, FK_Escola, Carga), so the queries can be combined with UNION ALL
            ' further below.
            If SubSistema.TemRegular Then
                Dim qryBasico As String = $"select  Fk_Professor , T.FK_Escola , CargaHorariaSemanal Carga from {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Basico}.dbo.M_Turma T join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Basico}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Basico}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Basico}.dbo.M_OfertaProfessor on PK_OfertaTurno = FK_OfertaTurno where {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Basico}.dbo.M_OfertaProfessor.Activo = 1 And anolectivo = @anoLetivo "
                queries.Add(qryBasico)
            End If

            If SubSistema.TemProfissional Then
                ' The Profissional database stores the school in FK_EscolaAgrupamento, so the
                ' query aliases it to FK_Escola to match the other queries.
                Dim qryProfissional As String = $"select Fk_Professor , t.FK_EscolaAgrupamento FK_Escola, CargaHoraria Carga from {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Profissional}.dbo.M_Turma T join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Profissional}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Profissional}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Profissional}.dbo.M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno where {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Profissional}.dbo.M_ProfessorTurno.Activo = 1 And anolectivo = @anoLetivo "
                queries.Add(qryProfissional)
            End If

            If SubSistema.TemRecorrente Then
                ' Recorrente rows use a constant school id of 1 and a load of 1 per assignment.
                Dim qryRecorrente As String = $"select Fk_Professor , 1 FK_Escola, 1 Carga from {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Recorrente}.dbo.M_Turma T join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Recorrente}.dbo.M_OfertaCurricular on PK_Turma = FK_Turma join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Recorrente}.dbo.M_OfertaTurno on PK_OfertaCurricular = FK_OfertaCurricular join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Recorrente}.dbo.M_ProfessorTurno on PK_OfertaTurno = FK_OfertaTurno where {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Recorrente}.dbo.M_ProfessorTurno.Activo = 1 And anolectivo = @anoLetivo "
                queries.Add(qryRecorrente)
            End If

            ' For anoLetivo N the EFA window runs from 1 September of N to 31 August of N+1, and
            ' the EFA queries use this window in place of a year column.
            Dim inicioAno As New Date(anoLetivo, 9, 1)
            Dim fimAno As New Date(anoLetivo + 1, 8, 31)
            If SubSistema.TemEfa Then
                ' A teacher assignment counts when its start or end date falls inside the window,
                ' or when it spans the whole window. The OR conditions in the WHERE clause are not
                ' grouped with parentheses.
                Dim qryEfaModulos As String = $"select  Fk_Professor, Fk_Escola, 1 Carga from {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Efa}.dbo.m_turma join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Efa}.dbo.M_ModuloTurma on Pk_Turma = Fk_Turma join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Efa}.dbo.M_ProfessorModulo p on Pk_ModuloTurma = Fk_ModuloTurma where p.Inicio between @dataInicio and @dataFim or p.Fim between @dataInicio and @dataFim or (p.Inicio < @dataInicio and p.Fim > @dataFim) "
                Dim qryEfaModularesUfcds As String = $"select  Fk_Professor, Fk_Escola, 1 Carga from {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Efa}.dbo.m_turma join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Efa}.dbo.M_ModuloUfcdTurma on Pk_Turma = Fk_Turma join {GalmelioDal.SubSonicHelper.DataBaseName.SubsonicProviderHelpers.Efa}.dbo.M_ProfessorUfcd p on Pk_ModuloUfcdTurma = Fk_ModuloUfcdTurma where p.Inicio between @dataInicio and @dataFim or p.Fim between @dataInicio and @dataFim or (p.Inicio < @dataInicio and p.Fim > @dataFim) "
                queries.Add(qryEfaModulos)
                queries.Add(qryEfaModularesUfcds)
            End If

            Dim resultados As New Dictionary(Of Integer, Integer)
            ' With no subsystem enabled there is nothing to union, so an empty map is returned
            ' without querying.
            If Not queries.Any Then Return resultados

            ' Rows are summed per (teacher, school) and ordered by teacher, then by summed load
            ' descending. For example, teacher 10 with 12 hours at school 3 and 8 hours at school
            ' 5 yields rows (10,3,12) then (10,5,8).
            Dim query As String = $"SELECT Fk_Professor , FK_Escola , SUM(Carga) Carga from({String.Join(" UNION ALL ", queries)}) as D group by Fk_Professor , FK_Escola order by fk_professor, Carga DESC"
            ' All three parameters are passed on every call. A query that does not reference a
            ' parameter simply leaves it unused.
            Dim dt As DataTable = SQL.Q([Shared].BdItem.Ident, query, SQL.Parameter("anoLetivo", anoLetivo), SQL.Parameter("dataInicio", inicioAno.Date), SQL.Parameter("dataFim", fimAno.Date))
            Dim listaIdsDocentes As List(Of Integer) = New List(Of Integer)
            For Each row As DataRow In dt.Rows
                Dim docente As Integer = DataRows.Try(row, "FK_Professor", 0)
                ' Only the first row per teacher is kept, which is the school with the largest
                ' load because of the ORDER BY. In the example above, teacher 10 maps to school 3
                ' and the (10,5,8) row is skipped.
                If listaIdsDocentes.Contains(docente) Then Continue For
                resultados(docente) = DataRows.Try(row, "FK_Escola", 0)
                listaIdsDocentes.Add(docente)
            Next
            Return resultados
        End Function


#Region "Exporta SIGA"
        ''' <summary>
        ''' Lists active, non-deleted staff ordered by name, for the screen where SIGA export
        ''' consent is chosen. A NULL in Deleted counts as not deleted, and a NULL in Activo counts
        ''' as inactive.
        ''' </summary>
        Public Function GetPessoalExportarSIGA_ParaMenu() As List(Of DTOPessoalExportaSIGA)
            Dim result As New List(Of DTOPessoalExportaSIGA)
            Dim sqlTexto As String = ""

            sqlTexto += "SELECT " + DALPESSOAL.Pessoal.Pk_PessoalColumn.QualifiedName + ", " + DALPESSOAL.Pessoal.NomeColumn.QualifiedName + ", " + DALPESSOAL.Pessoal.DocenteColumn.QualifiedName + ", "
            sqlTexto += DALPESSOAL.Pessoal.CfColumn.QualifiedName + ", " + DALPESSOAL.Pessoal.NumprocColumn.QualifiedName + ", " + DALPESSOAL.Pessoal.ExportaDadosSIGAColumn.QualifiedName + " "
            sqlTexto += "FROM " + DALPESSOAL.Tables.Pessoal + " "
            sqlTexto += "WHERE (ISNULL(" & DALPESSOAL.Pessoal.DeletedColumn.QualifiedName & ", 0) = 0) AND (ISNULL(" + DALPESSOAL.Pessoal.ActivoColumn.QualifiedName + ", 0) <> 0) "
            sqlTexto += "ORDER BY " & DALPESSOAL.Pessoal.NomeColumn.QualifiedName + " "

            Dim dt As DataTable = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Pessoal, sqlTexto, SQL.EmptyParam)

            For Each dr As DataRow In dt.Rows
                Dim pk = dr.Try("PK_Pessoal", 0)
                ' A staff member counts as a teacher only when the Docente column, after trimming,
                ' is exactly "S".
                Dim docente As Boolean = Trim(dr.Try("Docente", "")) = "S"
                result.Add(New DTOPessoalExportaSIGA(
                           pk,
                           docente,
                           CStr(dr.Try("CF", 0)),
                           dr.Try("NumProc", 0),
                           dr.Try("Nome", ""),
                           dr.Try("ExportaDadosSIGA", False)))

            Next

            Return result
        End Function

        ''' <summary>
        ''' Saves the SIGA export flag for each item in the list. Each change is written to the
        ''' identification change log before the staff record is saved.
        ''' </summary>
        Public Sub SavePessoalExportarSIGA(L As List(Of DTOPessoalExportaSIGA), UtilizadorLOG As String)
            Dim pessoalBLL As New Pessoal.PessoalServiceNew
            For Each i As DTOPessoalExportaSIGA In L
                Dim pes As New DALPESSOAL.Pessoal(i._FKPessoal)
                ' Items whose staff key does not load an existing record are skipped.
                If pes.IsNew Then Continue For

                Dim anterior As Boolean = False
                ' When the stored flag is NULL, the previous value is treated as False and the
                ' record is always saved, even when the new value is also False. When a stored
                ' value exists and equals the requested one, nothing is logged or saved.
                If pes.ExportaDadosSIGAHasValue Then
                    anterior = pes.ExportaDadosSIGA
                    If anterior = i._Exportar Then Continue For
                End If

                'Guarda log alteração dos dados da identificação
                pessoalBLL.SaveAlteracaoIdentificacao(i._FKPessoal, "EXPORTAR_SIGA", CStr(anterior), CStr(i._Exportar), UtilizadorLOG)
                pes.ExportaDadosSIGA = i._Exportar
                pes.Save(UtilizadorLOG)
            Next

        End Sub

        ''' <summary>
        ''' Applies an ASE escalão received from SIGA for one student and school year. It first
        ''' updates active Basic enrolments. Profissional enrolments are tried only when no Basic
        ''' enrolment was found. The SASE application is updated only when at least one enrolment
        ''' was found. Any exception makes the result False and carries the exception text.
        ''' </summary>
        Public Function UpdateEscalaoASE_PeloSIGA(FKAluno As Integer, AnoLetivo As Integer, Escalao As String, EscalaoIsNEE As Boolean) As ResponseSIGA
            Dim success As Boolean = False
            Dim UtilizadorLOG As String = "SIGA (Municipio)"

            Dim msgErro As String = ""
            Try
                'Básico
                Dim EscBLL As TalroZo.SASE.EscaloesService = New TalroZo.SASE.EscaloesService()
                Dim sqlBasico = "SELECT " & DALENSINOBASICO.Matricula.Pk_MatriculaColumn.QualifiedName & ", " & DALENSINOBASICO.Matricula.EscalaoAseColumn.QualifiedName & ", " & DALENSINOBASICO.Matricula.EscalaoAbonoFamiliaColumn.QualifiedName & " "
                sqlBasico += "FROM " & DALENSINOBASICO.Tables.Matricula & " INNER JOIN "
                sqlBasico += DALENSINOBASICO.Tables.Turma & " ON " & DALENSINOBASICO.Matricula.Fk_TurmaColumn.QualifiedName & " = " & DALENSINOBASICO.Turma.Pk_TurmaColumn.QualifiedName & " "
                sqlBasico += "WHERE (" & DALENSINOBASICO.Matricula.Fk_AlunoColumn.QualifiedName & " = @FKAluno) AND (" & DALENSINOBASICO.Matricula.Fk_SituacaoDaMatriculaColumn.QualifiedName & " = 1) AND (" & DALENSINOBASICO.Turma.AnoLectivoColumn.QualifiedName & " = @AnoLetivo)"
                ' Only enrolments whose situation is 1, in classes of the given school year, are
                ' considered.
                Dim dt As DataTable = SQL.Q([Shared].BdItem.Basico1, sqlBasico, SQL.Parameter("FKAluno", FKAluno), SQL.Parameter("AnoLetivo", AnoLetivo))
                For Each dr As DataRow In dt.Rows
                    Dim FKMatricula = dr.Try("Pk_Matricula", 0)

                    Dim EscalaoAtual As String = dr.Try("EscalaoAse", "")
                    ' The comparison ignores case, so a stored "a" and an incoming "A" trigger no
                    ' update and no log. success is still set for every row found.
                    If UCase(EscalaoAtual) <> UCase(Escalao) Then
                        'Atualiza escalao
                        EscBLL.GravaEscalaoMatriculaAluno(FKMatricula, Escalao, UtilizadorLOG, "")

                        'Grava Log do Log
                        SaveLogUpdateEscalao(FKAluno:=FKAluno, Anoletivo:=AnoLetivo, FKMatriculaRegular:=FKMatricula, FKMatriculaProfissional:=0, FKCandidaturaSase:=0, EscalaoInicial:=EscalaoAtual, FKEscalaoSaseInicial:=0, EscalaoSIGA:=Escalao, EscalaoNEESiga:=EscalaoIsNEE, Utilizador:=UtilizadorLOG)
                    End If
                    success = True
                Next

                'Profissional
                If SubSistema.TemProfissional AndAlso Not success Then

                    Dim sqlProf = "SELECT M_Matricula.EscalaoAse, M_Matricula.EscalaoAbonoFamilia, M_Matricula.DataAlteracaoEscalao, M_Matricula.PK_Matricula "
                    sqlProf += "FROM M_OfertaTurno INNER JOIN "
                    sqlProf += "M_LinhaMatricula ON M_OfertaTurno.PK_OfertaTurno = M_LinhaMatricula.FK_OfertaTurno INNER JOIN "
                    sqlProf += "M_Matricula ON M_LinhaMatricula.FK_Matricula = M_Matricula.PK_Matricula INNER JOIN "
                    sqlProf += "M_OfertaCurricular ON M_OfertaTurno.FK_OfertaCurricular = M_OfertaCurricular.PK_OfertaCurricular INNER JOIN "
                    sqlProf += "M_Turma ON M_OfertaCurricular.FK_Turma = M_Turma.PK_Turma "
                    ' GROUP BY over the selected enrolment columns returns each enrolment once,
                    ' even when it has several active enrolment lines.
                    sqlProf += "WHERE (M_LinhaMatricula.FK_SituacaoMatricula = 1) AND  (M_Matricula.FK_Aluno = @FKAluno) AND (M_Turma.AnoLectivo = @AnoLetivo) "
                    sqlProf += "GROUP BY M_Matricula.EscalaoAse, M_Matricula.EscalaoAbonoFamilia, M_Matricula.DataAlteracaoEscalao, M_Matricula.PK_Matricula "

                    Dim dtProf As DataTable = SQL.Q([Shared].BdItem.Profissional1, sqlProf, SQL.Parameter("FKAluno", FKAluno), SQL.Parameter("AnoLetivo", AnoLetivo))
                    Dim logBLL As New BriteRix.DAL.LogService
                    For Each dr As DataRow In dtProf.Rows
                        Dim FKMatriculaProfissional As Integer = dr.Try("PK_Matricula", 0)
                        Dim Matricula As New BriteRix.DAL.Matricula(FKMatriculaProfissional)
                        ' Enrolment keys that do not load an existing record are skipped and do
                        ' not set success.
                        If Matricula.IsNew Then Continue For

                        If UCase(Matricula.EscalaoAse) <> UCase(Escalao) Then
                            'Matricula Profissional - Escalão do UC - Log Simples
                            SaveLogUpdateEscalao(FKAluno:=FKAluno, Anoletivo:=AnoLetivo, FKMatriculaRegular:=0, FKMatriculaProfissional:=FKMatriculaProfissional, FKCandidaturaSase:=0, EscalaoInicial:=Matricula.EscalaoAse, FKEscalaoSaseInicial:=0, EscalaoSIGA:=Escalao, EscalaoNEESiga:=EscalaoIsNEE, Utilizador:=UtilizadorLOG)

                            'Script Matricula Profissional - Escalão do UC
                            logBLL.SaveLogAlteracaoEscalaoAse(Matricula.EscalaoAse, Matricula.EscalaoAbonoFamilia,
                                                              Escalao, Matricula.EscalaoAbonoFamilia,
                                                              Matricula, "", UtilizadorLOG,
                                                              "7B9317EA-92C4-4720-97E0-3AFDC4920121",  'Alteração do Escalão em linha de matricula
                                                              False)

                            Matricula.EscalaoAse = Escalao
                            ' The change date is stored as today's date without a time part.
                            Matricula.DataAlteracaoEscalao = Date.Now.Date
                            Matricula.Save(UtilizadorLOG)
                        End If
                        success = True
                    Next

                End If

                ' The SASE step runs only after an enrolment was found. A student with no SASE
                ' application (key 0) or no school year on the application is left unchanged.
                If SubSistema.TemSase AndAlso success Then
                    Dim UcCand As New TalroZo.SASE.CandidaturasService
                    Dim PKCandidatura = UcCand.Get_PKCandidatura(AnoLetivo, FKAluno)
                    If PKCandidatura <> 0 Then
                        Dim candidatura As New GalmelioDal.DALSASE.Candidatura(PKCandidatura)

                        Dim FkAnoEscolar As Integer = candidatura.Fk_Ano
                        If FkAnoEscolar <> 0 Then
                            Dim anoEscolar As New GalmelioDal.DALIDENT.NomeAnoEscolar(FkAnoEscolar)
                            ' The SIGA value is first mapped to the internal code, for example "A
                            ' - UEE" becomes "NEEA". The SASE escalão key is then resolved for
                            ' that code, the education level and the NEE flag.
                            Dim tmpescalao As String = MapEscalaoAseGarredex(Escalao)
                            Dim PkEscalao As Integer = (New TalroZo.SASE.EscaloesService).GetFKEscalao(AnoLetivo, anoEscolar.Fk_NivelEnsino, tmpescalao, EscalaoIsNEE)
                            ' When no key is found for a non-empty SIGA value and the application
                            ' already has an escalão, the empty branch leaves the application
                            ' unchanged. Otherwise, a differing key, including 0, replaces the
                            ' current one.
                            If PkEscalao = 0 AndAlso candidatura.Fk_Escalao <> 0 AndAlso Escalao <> "" Then
                            Else
                                If PkEscalao <> candidatura.Fk_Escalao Then
                                    SaveLogUpdateEscalao(FKAluno:=FKAluno, Anoletivo:=AnoLetivo, FKMatriculaRegular:=0, FKMatriculaProfissional:=0, FKCandidaturaSase:=PKCandidatura, EscalaoInicial:="", FKEscalaoSaseInicial:=candidatura.Fk_Escalao, EscalaoSIGA:=Escalao, EscalaoNEESiga:=EscalaoIsNEE, Utilizador:=UtilizadorLOG)

                                    'Atualiza escalao candidatura
                                    Dim CandidaturaOLD As DALDTOsSASE.DTOCandidatura = UcCand.DaDadosCandidaturaAluno(PKCandidatura)
                                    CandidaturaOLD.FK_Escalao = PkEscalao
                                    UcCand.SaveCandidaturaLOG(FKAluno, AnoLetivo, UtilizadorLOG, PKCandidatura, CandidaturaOLD, Nothing, UtilizadorLOG)

                                    candidatura.Fk_Escalao = PkEscalao
                                    candidatura.DataUltimaAlteracao = Date.Now.Date
                                    candidatura.Save(UtilizadorLOG)
                                End If
                            End If
                        End If
                    End If
                End If


            Catch ex As Exception
                success = False
                msgErro = ex.ToString
            End Try

            If Not success AndAlso msgErro = "" Then msgErro = "Não encontrou aluno no ano letivo"

            Return New ResponseSIGA(Result:=success, Message:=msgErro)

        End Function

        ''' <summary>
        ''' Translates SIGA escalão labels to internal codes. Both "SE" variants map to
        ''' "&lt;S/D&gt;", and any label not listed is returned unchanged.
        ''' </summary>
        Private Function MapEscalaoAseGarredex(EscalaoGarredex As String) As String
            Select Case EscalaoGarredex
                Case "A - UEE" : Return "NEEA"
                Case "B - UEE" : Return "NEEB"
                Case "SE - UEE" : Return "<S/D>"
                Case "A - Erasmus" : Return "A"
                Case "B - Erasmus" : Return "B"
                Case "SE - Erasmus" : Return "<S/D>"
            End Select
            Return EscalaoGarredex
        End Function

        ''' <summary>
        ''' Writes one audit row for a SIGA-driven escalão change. Only the key that applies to the
        ''' change (regular enrolment, professional enrolment or SASE application) is set, and the
        ''' others are passed as 0.
        ''' </summary>
        Private Sub SaveLogUpdateEscalao(FKAluno As Integer, Anoletivo As Integer, FKMatriculaRegular As Integer, FKMatriculaProfissional As Integer, FKCandidaturaSase As Integer, EscalaoInicial As String, FKEscalaoSaseInicial As Integer, EscalaoSIGA As String, EscalaoNEESiga As Boolean, Utilizador As String)
            Dim log As New DALIDENT.LogUpdateEscalaoPeloSIGA(0)
            log.AnoLetivo = Anoletivo
            log.Fk_Aluno = FKAluno
            log.Fk_MatriculaRegular = FKMatriculaRegular
            log.Fk_MatriculaProfissional = FKMatriculaProfissional
            log.Fk_CandidaturaSase = FKCandidaturaSase
            log.EscalaoInicial = EscalaoInicial
            log.Fk_EscalaoSaseInicial = FKEscalaoSaseInicial
            log.EscalaoSIGA = EscalaoSIGA
            log.EscalaoNEESIGA = EscalaoNEESiga
            log.Save(Utilizador)

        End Sub

        ''' <summary>
        ''' Records one SIGA access attempt. Before recording it, the stored file content is cleared
        ''' on up to 50 earlier entries of the same Tipo that still hold a file.
        ''' </summary>
        Public Sub SaveLogAcesso(Tipo As String, Sucesso As Boolean, Erro As String, Ficheiro As String, LogUtilizadorIP As String)
            Try
                ' top(50) caps each cleanup, so older entries beyond that count are handled on
                ' later calls.
                Dim sqlQuery As String = "select top(50) PK_LogSIGAUnicard FROM D_LogSIGAUnicard WHERE (Tipo = @Tipo) AND (Ficheiro is not null)"
                Dim dt As DataTable = SQL.Q([Shared].BdItem.Ident, sqlQuery, SQL.Parameter("Tipo", Tipo))
                If dt.Rows.Count > 0 Then
                    Dim listaIDs As List(Of Integer) = dt.ColumnAsList("PK_LogSIGAUnicard")
                    For Each id As Integer In listaIDs
                        sqlQuery = "update D_LogSIGAUnicard set ficheiro = NULL where (PK_LogSIGAUnicard = @pk)"
                        SQL.X([Shared].BdItem.Ident, sqlQuery, SQL.Parameter("pk", id))
                    Next
                End If
            Catch ex As Exception
                Dim logbll As New EnsinoBasico.LogService("SINC_GARREDEX_UNICARD_Limpeza", "")
                logbll.SetLog("ERR_SINC_GARREDEX_Limpeza", ex.ToString, Nothing, "")
            End Try

            Try
                Dim L As New DALIDENT.LogSIGAUnicard
                L.Tipo = Tipo
                L.DataAcesso = Date.Now
                L.PedidoComSucesso = Sucesso
                L.Erro = Erro
                L.Ficheiro = Ficheiro
                ' The caller's IP is passed as the user name when saving the record.
                L.Save(LogUtilizadorIP)
            Catch ex As Exception
                Dim logBLL As New EnsinoBasico.LogService("SINC_GARREDEX_UNICARD", "")
                logBLL.SetLog("ERR_SINC_GARREDEX_UNICARD", ex.ToString, Nothing, "")
            End Try


        End Sub


#End Region

    End Class

    ''' <summary>
    ''' Result returned to SIGA after an escalão update: a success flag and either the error text or
    ''' a not-found message.
    ''' </summary>
    Public Class ResponseSIGA
        Public Property _Result As Boolean
        Public Property _Message As String

        Public Sub New(Result As Boolean, Message As String)
            _Result = Result
            _Message = Message
        End Sub
    End Class

End Namespace
