' Reads and writes, through SubSonic query builders and generated record classes, the school's
' work-placement data: companies and their monitors, protocols and their clauses, per-student
' placement records with contracts, attendance and supervisor summaries, and the PAF project
' record with its jury and minutes. Writes follow one pattern: build the record from its key
' (zero, or a key with no row, gives a new row), assign the fields, then Save with an audit string
' built from user and IP. Deletes first log an entry when the id is non-zero. Several methods turn
' a matricula into a student and course through MatriculaService, then find the placement record
' by that pair, so that record is keyed by student and course and not by matricula.
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Imports InovarDal.DALENSINOBASICO


Namespace EnsinoBasico
''' <summary>
''' Holds no fields, so each call builds its own query and record objects and instances can be
''' created freely.
''' </summary>
Public Class EmpresaService

    ''' <summary>
    ''' Returns the companies of one school, sorted by company name, with each company's postal code
    ''' fields filled in.
    ''' </summary>
    Public Function DaListaEmpresas(idEscola As Integer) As List(Of DTOListaEmpresas)
        Dim lista As New List(Of DTOListaEmpresas)
        Dim empresas As EmpresaCollection = DB.Select.From(Empresa.Schema).Where(Empresa.Columns.Fk_Escola).IsEqualTo(idEscola) _
                                                   .OrderAsc(Empresa.Columns.DesignacaoSocial) _
                                                   .ExecuteAsCollection(Of EmpresaCollection)

        For Each emp In empresas
            Dim idPsotal As Integer = 0
            Dim Codigo As String = ""
            Dim CP3 As String = ""
            Dim Localidade As String = ""


            ' A company without a postal code keeps id 0 and empty Codigo, CP3 and Localidade, so
            ' the DTO never gets Nothing for these values.
            If emp.Fk_CodigoPostalHasValue Then
                idPsotal = emp.Fk_CodigoPostal

                ' The postal code record is loaded by its own key once per company, so a list of N
                ' companies with postal codes runs N extra lookups after the main query.
                Dim cp As New InovarDal.DALMISI.T_Codigos_Postai(idPsotal)
                With cp
                    Codigo = .Codigo
                    CP3 = .CP3
                    Localidade = .Localidade

                End With
            End If

            lista.Add(New DTOListaEmpresas(emp.Pk_Empresa, emp.DesignacaoSocial, emp.Nif, emp.Morada, idPsotal, Codigo, CP3, Localidade, emp.Telefone, emp.EMail, emp.NaturezaJuridica, emp.ActividadePrincipal, emp.Cae, emp.Observacoes, emp.RepresentanteEmpresa, emp.CargoRepresentante))

        Next
        Return lista
    End Function

    ''' <summary>
    ''' ExecuteTypedList fills DTOMonitorEmpresa by matching result columns to property names, so a
    ''' renamed column or property leaves that value at its default.
    ''' </summary>
    Public Function DaListaMonitores(idEmpresa As Integer) As List(Of DTOMonitorEmpresa)
        Return DB.Select.From(MonitorEmpresa.Schema).Where(MonitorEmpresa.Columns.Fk_Empresa).IsEqualTo(idEmpresa) _
                               .OrderAsc(MonitorEmpresa.Columns.Nome) _
                               .ExecuteTypedList(Of DTOMonitorEmpresa)

    End Function

    ''' <summary>
    ''' Every DTO becomes one record. A PK of 0 makes a new monitor, and any other PK loads that row
    ''' and overwrites all six fields, so a field left blank in the DTO clears the stored value.
    ''' </summary>
    Public Sub GravaMonitoresEmpresa(lista As List(Of DTOMonitorEmpresa), user As String, ip As String)
        Dim batch As New MonitorEmpresaCollection
        For Each m In lista

            Dim monitor As New MonitorEmpresa(m.PK_MonitorEmpresa)

            monitor.Fk_Empresa = m.FK_Empresa
            monitor.Nome = m.Nome
            monitor.NomeReduzido = m.NomeReduzido
            monitor.Cargo = m.Cargo
            monitor.Telefone = m.Telefone
            monitor.EMail = m.Email

            batch.Add(monitor)

        Next
        ' Saves the whole batch in one call, with the same audit string for every row.
        batch.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))
    End Sub

    ''' <summary>
    ''' The log entry is written only for a non-zero id. The delete runs either way.
    ''' </summary>
    Public Sub ApagaMonitor(idMonitor As Integer, Utilizador As String, IP As String)
        If idMonitor <> 0 Then
            Dim log As New LogService(Utilizador, IP)
            log.SetLog("APAGOU MONITOR EMPRESA", "Apagou monitor PK:" & idMonitor, Nothing, "")
        End If
        MonitorEmpresa.Delete(idMonitor)
    End Sub

    ''' <summary>
    ''' Lists the clauses of one protocol, keeping only rows where both the company and the protocol
    ''' match. CopiaProtocoloEmpresa uses this to read the clauses it copies.
    ''' </summary>
    Public Function DaListaProtocolosEmpresaPeloIDProtocolo(idEmpresa As Integer, idProtocolo As Integer) As List(Of DTOContratos)
        Dim lists As ProtocoloEmpresaCollection = DB.Select.From(ProtocoloEmpresa.Schema).Where(ProtocoloEmpresa.Columns.Fk_Empresa).IsEqualTo(idEmpresa) _
                                                              .And(ProtocoloEmpresa.Columns.Fk_Protocolo).IsEqualTo(idProtocolo) _
                                                              .ExecuteAsCollection(Of ProtocoloEmpresaCollection)
        Dim listaDTO As New List(Of DTOContratos)
        For Each item In lists
            listaDTO.Add(New DTOContratos(item.Pk_ProtocoloEmpresa, item.Clausula, item.TituloClausula, item.Contrato))

        Next
        Return listaDTO
    End Function

    ''' <summary>
    ''' Groups clause rows by protocol name and company name and takes the largest protocol key in
    ''' each group. Two protocols with the same name at the same company therefore come back as one
    ''' entry, carrying the higher key.
    ''' </summary>
    Public Function GetListaProtocolosFCTJaExistentes() As List(Of DTOContratos)
        Dim lista As New List(Of DTOContratos)
        Dim dt As DataTable = DB.Select(New SubSonic.Aggregate(Protocolo.Pk_ProtocoloColumn, "IDProtocolo", SubSonic.AggregateFunction.Max), _
                                        New SubSonic.Aggregate(Protocolo.ProtocoloXColumn, "Protocolo", SubSonic.AggregateFunction.GroupBy), _
                                        New SubSonic.Aggregate(Empresa.DesignacaoSocialColumn, "NomeEmpresa", SubSonic.AggregateFunction.GroupBy)) _
                                .From(ProtocoloEmpresa.Schema) _
                                .InnerJoin(Protocolo.Pk_ProtocoloColumn, ProtocoloEmpresa.Fk_ProtocoloColumn) _
                                .InnerJoin(Empresa.Pk_EmpresaColumn, ProtocoloEmpresa.Fk_EmpresaColumn) _
                                .OrderAsc(Empresa.Columns.DesignacaoSocial).ExecuteDataSet.Tables(0)
        For Each row As DataRow In dt.Rows
            Dim idPropgroma As Int32 = row.Try(Of Integer)("IDProtocolo", 0)
            ' Skips a row whose key is already in the list, compared through
            ' Pk_ContratoAlunoEmpresa, so the result holds each key at most once.
            If lista.Exists(Function(x) x.Pk_ContratoAlunoEmpresa = idPropgroma) = False Then
                lista.Add(New DTOContratos(idPropgroma, "", row.Try("Protocolo", ""), row.Try("NomeEmpresa", "")))
            End If
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Creates or updates the one placement record for the matricula's student and course, and sets
    ''' company, monitor and supervising teacher.
    ''' </summary>
    Public Sub GravaMatriculaAlunoCEFECT(pkMatricula As Integer, fkEmpresa As Integer, fkMonitor As Integer, fkOrientador As Integer, user As String, ip As String)
        Dim matService As New MatriculaService
        Dim mat As MatriculaService.MatriculaAlunoCurso = matService.GetAlunoCurso(pkMatricula)
        ' FirstCell falls back to 0 when no record exists for this student and course, and key 0
        ' makes the record below a new row. A second call for the same pair updates that row
        ' rather than adding another.
        Dim pk As Integer = MilaLia.Core.Extensions.Data.FirstCell(Of Integer)(DB.Select(MatriculaAlunoCEFECT.Columns.Pk_MatriculaAlunoCEFECT) _
                                                 .From(MatriculaAlunoCEFECT.Schema).Where(MatriculaAlunoCEFECT.Columns.Fk_Aluno).IsEqualTo(mat.fkAluno) _
                                                 .And(MatriculaAlunoCEFECT.Columns.Fk_Curso).IsEqualTo(mat.fkCurso) _
                                                 .ExecuteDataSet.Tables(0), 0)

        Dim log As New LogService(user, ip)
        Dim pratica As New MatriculaAlunoCEFECT(pk)
        ' The log call gets the record as loaded, before any new value is assigned below.
        log.SetLog("21358ED8-7C67-43FA-BC26-6687E9CAE390", pratica)
        With pratica
            .Fk_Aluno = mat.fkAluno
            .Fk_Curso = mat.fkCurso
            .Fk_Empresa = fkEmpresa
            .Fk_Monitor = fkMonitor
            .Fk_ProfessorOrientador = fkOrientador
            .Save(UtilService.BuildBySubSonic(user, ip, 50))
        End With
    End Sub

    ''' <summary>
    ''' Returns the distinct matricula keys of the class whose students have a placement record for
    ''' the class's course with this teacher as supervisor.
    ''' </summary>
    Public Function ListarIDsMatriculasDoCoordenador(pkProfessor As Integer, pkTurma As Integer) As IEnumerable(Of Integer)
        Dim svcCurriculos As New CurriculosService

        '"filtro" para os alunos à área do PAP...
        Dim curso As DTOCursoTurma = svcCurriculos.DaCursoDaTurma(pkTurma)

        Dim matriculasTurma As MatriculaCollection = New MatriculaCollection() _
            .Where(Matricula.Columns.Fk_Turma, pkTurma) _
            .Load

        Using dt = DB.Select(Matricula.Columns.Pk_Matricula).From(MatriculaAlunoCEFECT.Schema) _
                .InnerJoin(Matricula.Fk_AlunoColumn, MatriculaAlunoCEFECT.Fk_AlunoColumn) _
                .Where(Matricula.Columns.Fk_Turma).IsEqualTo(pkTurma) _
                .And(MatriculaAlunoCEFECT.Columns.Fk_Curso).IsEqualTo(curso.PK_Curso) _
                .And(MatriculaAlunoCEFECT.Columns.Fk_ProfessorOrientador).IsEqualTo(pkProfessor) _
                .ExecuteDataSet.Tables(0)

            ' Distinct is taken on the matricula key because the join on student can repeat a
            ' matricula when the student has more than one placement row.
            Return dt.Distinct(Matricula.Columns.Pk_Matricula)

        End Using

    End Function

    ''' <summary>
    ''' The PAF record is found by matricula and not by its own key, so each matricula keeps at most
    ''' one PAF row. The first save creates it and later saves update it.
    ''' </summary>
    Public Sub GravaMatriculaAlunoPAF(pkMatricula As Integer, projecto As String, pkOrientador As Integer, dataNota As Date, user As String, ip As String)

        Dim pratica As New MatriculaAlunoPAF(MatriculaAlunoPAF.Columns.Fk_Matricula, pkMatricula)
        Dim log As New LogService(user, ip)
        log.SetLog("04CE8821-014E-4CA4-AD1A-3D1826E47C6F", pratica)
        With pratica
            .Fk_Matricula = pkMatricula
            .Projecto = projecto
            .Fk_ProfessorOrientador = pkOrientador
            ' A date in year 1900 means "no date": DataNota is cleared, not stored. Any other date
            ' is saved as given.
            If dataNota.Year = 1900 Then
                .DataNotaHasValue = False
            Else
                .DataNota = dataNota
            End If

            .Save(UtilService.BuildBySubSonic(user, ip, 50))
        End With
    End Sub

    ''' <summary>
    ''' Lists the contract clauses attached to one placement record, ordered by key.
    ''' </summary>
    Public Function DaListaProtocolosAlunoEmpresa(fkMatriculaAlunoCEFECT As Integer) As List(Of DTOContratos)
        Return DB.Select.From(ContratoAlunoEmpresa.Schema).Where(ContratoAlunoEmpresa.Columns.Fk_MatriculaAlunoCEFECT).IsEqualTo(fkMatriculaAlunoCEFECT) _
                               .OrderAsc(ContratoAlunoEmpresa.Columns.Pk_ContratoAlunoEmpresa) _
                               .ExecuteTypedList(Of DTOContratos)

    End Function

    ''' <summary>
    ''' Copies one contract clause to every other student of the given class who has a placement
    ''' record in the same course as the source student.
    ''' </summary>
    Public Sub CopiaContratosAlunosEmpresa(pkContracto As Integer, turmaId As Integer, user As String, ip As String)

        Dim contrato As New ContratoAlunoEmpresa(pkContracto)

        ' An id with no row gives a new, empty record, and the method then returns without doing
        ' anything.
        If contrato.IsNew Then
            Return
        End If

        Dim matACEFECT_Fonte = New MatriculaAlunoCEFECT(contrato.Fk_MatriculaAlunoCEFECT)

        Dim matTurma As MatriculaCollection = New MatriculaCollection() _
                        .Where(Matricula.Columns.Fk_Turma, turmaId) _
                        .Load

        ' Excluding the source student keeps the clause from being duplicated on its own
        ' placement. Only students with a matricula in the target class pass the In filter.
        Dim alunosAlvosResult = DB.Select.From(MatriculaAlunoCEFECT.Schema) _
                .Where(MatriculaAlunoCEFECT.Columns.Fk_Aluno).IsNotEqualTo(matACEFECT_Fonte.Fk_Aluno) _
                .And(MatriculaAlunoCEFECT.Columns.Fk_Aluno).In((From x In matTurma Select x.Fk_Aluno).ToList) _
                .And(MatriculaAlunoCEFECT.Columns.Fk_Curso).IsEqualTo(matACEFECT_Fonte.Fk_Curso) _
                .ExecuteAsCollection(Of MatriculaAlunoCEFECTCollection)

        For Each matCEFECT In alunosAlvosResult
            ' Every copy is a new row, so running the copy twice gives each target student two
            ' identical clauses.
            Dim objTarget As New ContratoAlunoEmpresa

            objTarget.Clausula = contrato.Clausula
            objTarget.Contrato = contrato.Contrato
            objTarget.Fk_MatriculaAlunoCEFECT = matCEFECT.Pk_MatriculaAlunoCEFECT
            objTarget.TituloClausula = contrato.TituloClausula


            objTarget.Save(UtilService.BuildBySubSonic(user, ip, 50))
        Next
    End Sub

    ''' <summary>
    ''' Returns supervisor summaries, newest first. tipoSumario chooses the query. "PAF" filters by
    ''' PAF supervisor and class. Any other type filters by one placement record, or, when
    ''' idMatriculaAlunoCEFECT is 0, by supervisor and every matricula in the class.
    ''' </summary>
    Public Function DaListaSumariosOrientadorAluno(idMatriculaAlunoCEFECT As Integer, idTurma As Integer, idProfessorPAF As Integer, tipoSumario As String) As List(Of DTOSumarioOrientadorAluno)

        Dim lista As New List(Of DTOSumarioOrientadorAluno)

        Dim qSel As SubSonic.SqlQuery = DB.Select(SumarioOrientadorAluno.Columns.Pk_SumarioOrientadorAluno, _
                                         SumarioOrientadorAluno.Columns.DataSumario, _
                                         SumarioOrientadorAluno.Columns.Sumario) _
                                .From(SumarioOrientadorAluno.Schema)

        If tipoSumario = "PAF" Then
            ' For PAF summaries the Fk_MatriculaAlunoCEFECT column holds the PAF record key, as
            ' GravaSumarioPAF writes it, so the join goes to MatriculaAlunoPAF and not to the
            ' placement table.
            qSel = qSel.InnerJoin(MatriculaAlunoPAF.Pk_MatriculaAlunoPAFColumn, SumarioOrientadorAluno.Fk_MatriculaAlunoCEFECTColumn) _
                       .InnerJoin(Matricula.Pk_MatriculaColumn, MatriculaAlunoPAF.Fk_MatriculaColumn) _
                       .Where(MatriculaAlunoPAF.Columns.Fk_ProfessorOrientador).IsEqualTo(idProfessorPAF) _
                       .And(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma) _
                       .And(SumarioOrientadorAluno.Columns.TipoSumario).Like(tipoSumario) _
                       .OrderDesc(SumarioOrientadorAluno.Columns.DataSumario)
        Else  'não é PAF...
            If idMatriculaAlunoCEFECT = 0 Then
                Dim matTurma As MatriculaCollection = New MatriculaCollection() _
                .Where(Matricula.Columns.Fk_Turma, idTurma) _
                .Load

                ' Placement records are joined to matriculas by student. The In list then limits
                ' the result to matriculas of this class.
                qSel = qSel.InnerJoin(MatriculaAlunoCEFECT.Pk_MatriculaAlunoCEFECTColumn, SumarioOrientadorAluno.Fk_MatriculaAlunoCEFECTColumn) _
                           .InnerJoin(Matricula.Fk_AlunoColumn, MatriculaAlunoCEFECT.Fk_AlunoColumn) _
                           .Where(MatriculaAlunoCEFECT.Columns.Fk_ProfessorOrientador).IsEqualTo(idProfessorPAF) _
                           .And(Matricula.Columns.Pk_Matricula).In((From x In matTurma Select x.Pk_Matricula).ToList) _
                           .And(SumarioOrientadorAluno.Columns.TipoSumario).Like(tipoSumario) _
                           .OrderDesc(SumarioOrientadorAluno.Columns.DataSumario)

            Else
                ' With a specific placement record, no join is needed and the class and supervisor
                ' arguments are ignored.
                qSel = qSel.Where(SumarioOrientadorAluno.Columns.Fk_MatriculaAlunoCEFECT).IsEqualTo(idMatriculaAlunoCEFECT) _
                           .And(SumarioOrientadorAluno.Columns.TipoSumario).Like(tipoSumario) _
                           .OrderDesc(SumarioOrientadorAluno.Columns.DataSumario)

            End If
        End If

        Dim dt As DataTable = qSel.ExecuteDataSet.Tables(0)

        For Each row As DataRow In dt.Rows

            ' CInt and CStr fail on DBNull, so every returned row must have a key, a date and a
            ' summary text. The date goes through CStr before CDateMinha converts it back.
            lista.Add(New DTOSumarioOrientadorAluno(CInt(row(SumarioOrientadorAluno.Columns.Pk_SumarioOrientadorAluno)), _
                                                    GLOBAL_.UtilService.CDateMinha(CStr(row(SumarioOrientadorAluno.Columns.DataSumario))), _
                                                    CStr(row(SumarioOrientadorAluno.Columns.Sumario))))
        Next

        Return lista

    End Function

    ''' <summary>
    ''' Saves a PAF summary. A key of 0 inserts one, and any other key updates that summary.
    ''' TipoSumario is always set to "PAF", which is what the PAF branch of
    ''' DaListaSumariosOrientadorAluno looks for.
    ''' </summary>
    Public Sub GravaSumarioPAF(idSumario As Integer, idMatriculaAlunoPAF As Integer, dataSumario As Date, textoSumario As String, user As String, ip As String)
        Dim objSumario As New SumarioOrientadorAluno(idSumario)
        With objSumario
            .Fk_MatriculaAlunoCEFECT = idMatriculaAlunoPAF  'na prática é a matricula ao PAF
            ' Only the date part is stored, so summaries from the same day differ only by key.
            .DataSumario = dataSumario.Date
            .Sumario = textoSumario
            .TipoSumario = "PAF"
            .Save(UtilService.BuildBySubSonic(user, ip, 50))
        End With
    End Sub

    ''' <summary>
    ''' Lists the students placed at one company, with school year, class and placement record,
    ''' sorted by school year.
    ''' </summary>
    Public Function DaRelacaoAlunosEmpresa(idEmpresa As Integer) As List(Of DTORelacaoAlunosEmpresa)
        Dim lista As New List(Of DTORelacaoAlunosEmpresa)
        ' The SELECT and joins come from the query builder, but the WHERE is added as raw SQL. It
        ' ties the matricula's class to the curricular offer's class and passes the company id as
        ' the @idEmpresa parameter.
        Using dtAlunos As DataTable = MilaLia.Core.SQL.Q(MilaLia.Core.[Shared].BdItem.EnsinoBasico, _
            DB.Select("DISTINCT " & Matricula.Fk_AlunoColumn.QualifiedName & " AlunoId", _
                      Turma.AnoLectivoColumn.QualifiedName & " AnoLectivo", _
                      MatriculaAlunoCEFECT.Pk_MatriculaAlunoCEFECTColumn.QualifiedName & " Id", _
                      Turma.Fk_AnoColumn.QualifiedName & " AnoId", _
                      Turma.Pk_TurmaColumn.QualifiedName & " TurmaId", _
                      Turma.DesignacaoColumn.QualifiedName & " Turma") _
                .From(MatriculaAlunoCEFECT.Schema) _
                .InnerJoin(Matricula.Fk_AlunoColumn, MatriculaAlunoCEFECT.Fk_AlunoColumn) _
                .InnerJoin(MatrizCurricular.Fk_CursoColumn, MatriculaAlunoCEFECT.Fk_CursoColumn) _
                .InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn) _
                .InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn) _
                .BuildSqlStatement & " WHERE " & Matricula.Fk_TurmaColumn.QualifiedName & " = " & OfertaCurricular.Fk_TurmaColumn.QualifiedName & " AND " & MatriculaAlunoCEFECT.Fk_EmpresaColumn.QualifiedName & " = @idEmpresa ORDER BY " & Turma.AnoLectivoColumn.QualifiedName, MilaLia.Core.SQL.Parameter("idEmpresa", idEmpresa))

            ' One Entidade is reused for every row. LoadAluno reloads it before its Nome is read,
            ' so each DTO gets the current student's name.
            Dim objEntidade As New Entidade
            ' Year-level names are fetched once for all distinct AnoId values rather than once per
            ' row. An AnoId missing from the dictionary falls back to an empty NomeAnoEscolar.
            Dim nomesAno As Dictionary(Of Integer, InovarDal.DALIDENT.NomeAnoEscolar) = UtilService.HashNomeAnoEscolar(dtAlunos.Distinct("AnoId"))

            For Each row As DataRow In dtAlunos.Rows

                Dim idTurma As Integer = row.Try("TurmaId", 0)
                Dim turmaNomeAno As String = ""
                objEntidade.LoadAluno(row.Try("AlunoId", 0), 0)

                turmaNomeAno = nomesAno.Try(row.Try("AnoId", 0), New InovarDal.DALIDENT.NomeAnoEscolar).NomeAbreviadoParaTurma & " - " & row.Try("Turma")

                ' Builds the school-year label from the start year. For example, 1234 gives 1234 &
                ' "/" & Mid("1235", 3, 2), which is "1234/35".
                Dim AnoLectivo As String = row.Try("AnoLectivo", 0) & "/" & Mid(row.Try("AnoLectivo", 0) + 1, 3, 2)

                lista.Add(New DTORelacaoAlunosEmpresa(AnoLectivo, objEntidade.Nome, row.Try("AlunoId", 0), row.Try("Id", 0), turmaNomeAno, idTurma))

            Next

        End Using
        Return lista

    End Function 'DaRelacaoAlunosEmpresa

    ''' <summary>
    ''' A company can be deleted only while no placement record points to it. Only that table is
    ''' checked.
    ''' </summary>
    Public Function VerificaPodeApagarEmpresa(idEmpresa As Integer) As Boolean
        Dim dt As DataTable
        dt = DB.Select(MatriculaAlunoCEFECT.Columns.Pk_MatriculaAlunoCEFECT) _
                                            .From(MatriculaAlunoCEFECT.Schema) _
                                            .Where(MatriculaAlunoCEFECT.Columns.Fk_Empresa).IsEqualTo(idEmpresa).ExecuteDataSet.Tables(0)
        If dt.Rows.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function


    ''' <summary>
    ''' Returns the jury members of one PAF record sorted by name. A null grade is returned as 0, so
    ''' the DTO cannot tell a missing grade from a zero.
    ''' </summary>
    Public Function DaListaJurisPAF(idMatriculaAlunoPAF As Integer) As List(Of DTOJuriPAF)
        Dim listaJuris As New List(Of DTOJuriPAF)
        Dim dt As DataTable = DB.Select.From(MatriculaAlunoPAFJuri.Schema).Where(MatriculaAlunoPAFJuri.Columns.Fk_MatriculaAlunoPAF).IsEqualTo(idMatriculaAlunoPAF).OrderAsc(MatriculaAlunoPAFJuri.Columns.NomeJuri).ExecuteDataSet.Tables(0)

        For Each row As DataRow In dt.Rows
            Dim Nota_Juri As Double = 0
            If row(MatriculaAlunoPAFJuri.Columns.Nota) IsNot DBNull.Value Then
                Nota_Juri = row(MatriculaAlunoPAFJuri.Columns.Nota)
            End If
            listaJuris.Add(New DTOJuriPAF(row(MatriculaAlunoPAFJuri.Columns.Pk_MatriculaAlunoPAFJuri) _
                                          , row(MatriculaAlunoPAFJuri.Columns.Fk_MatriculaAlunoPAF) _
                                          , row(MatriculaAlunoPAFJuri.Columns.NomeJuri) _
                                          , Nota_Juri))
        Next

        Return listaJuris

    End Function

    ''' <summary>
    ''' The minutes are found by PAF record and not by their own key. That matches GravaActaJuriPAF,
    ''' which keeps one minutes row per PAF record.
    ''' </summary>
    Public Function DaActaJuriPAF(idMatriculaPAF As Integer) As String
        Dim acta = New MatriculaAlunoPAFJuriActum(MatriculaAlunoPAFJuriActum.Columns.Fk_MatriculaAlunoPAF, idMatriculaPAF)
        Return acta.Acta
    End Function

    ''' <summary>
    ''' Saves jury members in one batch. With web True the DTO's grade is always written. Otherwise
    ''' a new member starts at 0 and an existing member keeps its stored grade, so non-web callers
    ''' cannot change grades.
    ''' </summary>
    Public Sub GravaJuriPAF(lista As List(Of DTOJuriPAF), web As Boolean)
        Dim batch As New MatriculaAlunoPAFJuriCollection
        For Each item As DTOJuriPAF In lista

            Dim motivo As New MatriculaAlunoPAFJuri(item.PK_MatriculaAlunoPAFJuri)

            motivo.Fk_MatriculaAlunoPAF = item.FK_MatriculaAlunoPAF
            motivo.NomeJuri = item.NomeJuri

            If web Then
                motivo.Nota = item.Nota_Juri
            Else
                If motivo.IsNew Then
                    motivo.Nota = 0
                End If
            End If

            batch.Add(motivo)
        Next
        ' Unlike the other saves here, the batch is saved without a user and IP audit string.
        batch.BatchSave()
    End Sub

    ''' <summary>
    ''' Loads the PAF record's minutes by its foreign key, creating them if none exist, and replaces
    ''' the text.
    ''' </summary>
    Public Sub GravaActaJuriPAF(idMatriculaPAF As Integer, textoActa As String, user As String, ip As String)
        Dim acta = New MatriculaAlunoPAFJuriActum(MatriculaAlunoPAFJuriActum.Columns.Fk_MatriculaAlunoPAF, idMatriculaPAF)
        With acta
            .Fk_MatriculaAlunoPAF = idMatriculaPAF
            .Acta = textoActa
            .Save(UtilService.BuildBySubSonic(user, ip, 50))
        End With
    End Sub

    ''' <summary>
    ''' Logs only for a non-zero id, then deletes that jury member.
    ''' </summary>
    Public Sub ApagaJuriPAF(idJuriPAF As Integer, Utilizador As String, IP As String)
        If idJuriPAF <> 0 Then
            Dim log As New LogService(Utilizador, IP)
            log.SetLog("APAGOU JURI PAF", "Apagou juri PAF PK:" & idJuriPAF, Nothing, "")
        End If
        MatriculaAlunoPAFJuri.Delete(idJuriPAF)
    End Sub

    ''' <summary>
    ''' The argument is the matricula key. The PAF record is looked up from it, and key 0 means the
    ''' matricula has none, so nothing is logged or deleted.
    ''' </summary>
    Public Sub ApagaMatriculaPAF(pkMatricula As Integer, Utilizador As String, IP As String)
        Dim idMatriculaAlunoPAF As Integer = New MatriculaAlunoPAF(MatriculaAlunoPAF.Columns.Fk_Matricula, pkMatricula).Pk_MatriculaAlunoPAF
        If idMatriculaAlunoPAF = 0 Then
            Return ' não existe matrícula com...
        End If

        Dim log As New LogService(Utilizador, IP)
        log.SetLog("APAGOU MATRICULA PAF", "Apagou matricula PAF PK:" & idMatriculaAlunoPAF & ";FKMatricula:" & pkMatricula)

        ' Jury members hold the PAF record's key in Fk_MatriculaAlunoPAF, so they are deleted
        ' first and none is left pointing at a removed PAF record.
        MatriculaAlunoPAFJuri.Delete(MatriculaAlunoPAFJuri.Columns.Fk_MatriculaAlunoPAF, idMatriculaAlunoPAF)
        MatriculaAlunoPAF.Delete(idMatriculaAlunoPAF)
    End Sub

    ''' <summary>
    ''' Key 0 inserts a company and any other key updates it. The return value is the saved key,
    ''' which for a new company is available only after Save.
    ''' </summary>
    Public Function GravaEmpresa(idEmpresa As Integer, idEscola As Integer, emp As DTOListaEmpresas, user As String, ip As String) As Integer

        Dim objEmpresa As New Empresa(idEmpresa)
        With objEmpresa
            .Fk_Escola = idEscola
            .DesignacaoSocial = emp.DesignacaoSocial
            .Nif = emp.NIF

            .Morada = emp.Morada
            .Fk_CodigoPostal = emp.FK_CodigoPostal
            .Telefone = emp.Telefone
            .EMail = emp.Email
            .NaturezaJuridica = emp.NaturezaJuridica
            .ActividadePrincipal = emp.ActividadePrincipal
            .Cae = emp.CAE
            .RepresentanteEmpresa = emp.RepresentanteEmpresa
            .CargoRepresentante = emp.CargoRepresentante

            .Observacoes = emp.Observacoes

            .Save(UtilService.BuildBySubSonic(user, ip, 50))

            Return .Pk_Empresa

        End With

    End Function


    ''' <summary>
    ''' Returns all protocols of a company, ordered by protocol name.
    ''' </summary>
    Public Function DaListaIDProtocolosDaEmpresa(idEmpresa As Integer) As List(Of DTOProtocoloPorEmpresa)
        Return DB.Select.From(Protocolo.Schema).Where(Protocolo.Columns.Fk_Empresa).IsEqualTo(idEmpresa) _
                               .OrderAsc(Protocolo.Columns.ProtocoloX) _
                               .ExecuteTypedList(Of DTOProtocoloPorEmpresa)

    End Function

    ''' <summary>
    ''' Reports whether another protocol of the same company already has this name. Excluding
    ''' idProtocolo lets a protocol keep its own name on edit. For a new protocol, pass 0.
    ''' </summary>
    Public Function VerificaNomeProtocoloJaExiste(idEmpresa As Integer, protocolo As String, idProtocolo As Integer) As Boolean
        Dim dt As DataTable = DB.Select(InovarDal.DALENSINOBASICO.Protocolo.Columns.Pk_Protocolo) _
                               .From(InovarDal.DALENSINOBASICO.Protocolo.Schema).Where(InovarDal.DALENSINOBASICO.Protocolo.Columns.Fk_Empresa).IsEqualTo(idEmpresa) _
                               .And(InovarDal.DALENSINOBASICO.Protocolo.Columns.Pk_Protocolo).IsNotEqualTo(idProtocolo) _
                               .And(InovarDal.DALENSINOBASICO.Protocolo.Columns.ProtocoloX).IsEqualTo(protocolo).ExecuteDataSet.Tables(0)
        Return (dt.Rows.Count > 0)

    End Function

    ''' <summary>
    ''' Key 0 creates a protocol for the company and any other key renames and reassigns it. This
    ''' method does not check the name.
    ''' </summary>
    Public Sub GravaProtocolo(idProtocolo As Integer, idEmpresa As Integer, protocolo As String, user As String, ip As String)

        Dim objProtocolo As New InovarDal.DALENSINOBASICO.Protocolo(idProtocolo)
        With objProtocolo
            .Fk_Empresa = idEmpresa
            .ProtocoloX = protocolo
            .Save(UtilService.BuildBySubSonic(user, ip, 50))
        End With
    End Sub

    ''' <summary>
    ''' Creates a protocol with the same name for another company, then copies each clause of the
    ''' source protocol into it with the given school year.
    ''' </summary>
    Public Sub CopiaProtocoloEmpresa(IDProtocoloACopiar As Integer, IDNovaEmpresa As Integer, AnoLectivo As Integer, user As String, ip As String)
        Dim pAQCopiar As New Protocolo(IDProtocoloACopiar)
        Dim novoPr As New Protocolo(0)
        novoPr.Fk_Empresa = IDNovaEmpresa
        novoPr.ProtocoloX = pAQCopiar.ProtocoloX
        ' The new protocol must be saved before the loop, because the clause copies need its
        ' generated Pk_Protocolo.
        novoPr.Save(UtilService.BuildBySubSonic(user, ip, 50))

        ' Source clauses are read with the source protocol's own company, so clauses saved under
        ' another company are not copied.
        Dim listas = DaListaProtocolosEmpresaPeloIDProtocolo(pAQCopiar.Fk_Empresa, IDProtocoloACopiar)

        For Each x In listas
            ' Key 0 makes each clause a new row owned by the new company and protocol. The source
            ' clauses stay as they are.
            GravaClausulaProtocolo(0, IDNovaEmpresa, novoPr.Pk_Protocolo, AnoLectivo, x.TituloClausula, x.Clausula, x.Contrato, user, ip)
        Next

    End Sub

    ''' <summary>
    ''' A protocol can be deleted only while it has no clauses. Clauses must be removed first with
    ''' ApagaClausulaEmpresa.
    ''' </summary>
    Public Function VerificaPodeApagarProtocolo(idProtocolo As Integer) As Boolean
        Dim dt As DataTable
        dt = DB.Select(ProtocoloEmpresa.Columns.Pk_ProtocoloEmpresa) _
                                            .From(ProtocoloEmpresa.Schema) _
                                            .Where(ProtocoloEmpresa.Columns.Fk_Protocolo).IsEqualTo(idProtocolo).ExecuteDataSet.Tables(0)
        If dt.Rows.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Logs only for a non-zero id, then deletes the protocol.
    ''' </summary>
    Public Sub ApagaProtocolo(idProtocolo As Integer, Utilizador As String, IP As String)
        If idProtocolo <> 0 Then
            Dim log As New LogService(Utilizador, IP)
            log.SetLog("APAGOU PROTOCOLO", "Apagou protocolo PK:" & idProtocolo, Nothing, "")
        End If
        Protocolo.Delete(idProtocolo)
    End Sub

    ''' <summary>
    ''' Key 0 inserts a clause and any other key overwrites every field of that clause, including
    ''' which company and protocol it belongs to.
    ''' </summary>
    Public Sub GravaClausulaProtocolo(idClausula As Integer, idEmpresa As Integer, idProtocolo As Integer, anoLectivo As Integer, titulo As String, clausula As String, descricao As String, user As String, ip As String)

        Dim objProtocoloEmpresa As New ProtocoloEmpresa(idClausula)
        With objProtocoloEmpresa
            .Fk_Empresa = idEmpresa
            .AnoLectivo = anoLectivo
            .Clausula = clausula
            .TituloClausula = titulo
            .Contrato = descricao
            .Fk_Protocolo = idProtocolo
            .Save(UtilService.BuildBySubSonic(user, ip, 50))
        End With
    End Sub

    ''' <summary>
    ''' Logs only for a non-zero id, then deletes the clause.
    ''' </summary>
    Public Sub ApagaClausulaEmpresa(idClausula As Integer, Utilizador As String, IP As String)
        If idClausula <> 0 Then
            Dim log As New LogService(Utilizador, IP)
            log.SetLog("APAGOU CLAUSULA EMPRESA", "Apagou clausula PK:" & idClausula, Nothing, "")
        End If
        ProtocoloEmpresa.Delete(idClausula)
    End Sub

    ''' <summary>
    ''' Builds the placement summary of a matricula from the placement record of its student and
    ''' course. Company, monitor and teacher names come from their own records.
    ''' </summary>
    Public Function DaDadosMatriculaAlunoCEFECT(pkMatricula As Integer) As DTOAlunosCEFECT
        Dim serv As New MatriculaService
        Dim result As MatriculaService.MatriculaAlunoCurso = serv.GetAlunoCurso( _
             pkMatricula _
            )

        ' Columns are aliased to plain names so that the Try calls below can read them by those
        ' names.
        Dim dtInfo As DataTable = DB.Select(MatriculaAlunoCEFECT.Columns.Fk_Aluno + " Fk_Aluno", _
                                            MatriculaAlunoCEFECT.Columns.Fk_Empresa + " Fk_Empresa", _
                                            MatriculaAlunoCEFECT.Columns.Fk_Monitor + " Fk_Monitor", _
                                            MatriculaAlunoCEFECT.Columns.Fk_ProfessorOrientador + " Fk_ProfessorOrientador", _
                                            MatriculaAlunoCEFECT.Columns.Pk_MatriculaAlunoCEFECT + " Pk_MatriculaAlunoCEFECT") _
                                .From(MatriculaAlunoCEFECT.Schema) _
                                .Where(MatriculaAlunoCEFECT.Columns.Fk_Aluno).IsEqualTo(result.fkAluno) _
                                .And(MatriculaAlunoCEFECT.Columns.Fk_Curso).IsEqualTo(result.fkCurso) _
                                .ExecuteDataSet.Tables(0)

        Dim serialService As New GLOBAL_.UtilService

        Dim idAluno As Integer = 0
        Dim idEmpresa As Integer = 0
        Dim idMonitor As Integer = 0
        Dim idOrientador As Integer = 0
        Dim idMatriculaACEFECT As Integer = 0

        ' With no placement record, every id stays 0. The lookups below then load empty records,
        ' and the DTO gets blank names with zero ids, not an error.
        If dtInfo.Rows.Count > 0 Then
            idAluno = dtInfo.Rows(0).Try(Of Integer)("Fk_Aluno", 0)
            idEmpresa = dtInfo.Rows(0).Try(Of Integer)("Fk_Empresa", 0)
            idMonitor = dtInfo.Rows(0).Try(Of Integer)("Fk_Monitor", 0)
            idOrientador = dtInfo.Rows(0).Try(Of Integer)("Fk_ProfessorOrientador", 0)
            idMatriculaACEFECT = dtInfo.Rows(0).Try(Of Integer)("Pk_MatriculaAlunoCEFECT", 0)
        End If

        Dim ent As New Entidade
        ent.LoadAluno(idAluno, 0)
        Dim objEmpresa As New Empresa(idEmpresa)
        Dim Monitor As New MonitorEmpresa(idMonitor)
        Dim Orientador As New InovarDal.DALIDENT.Professor(idOrientador)

        Return New DTOAlunosCEFECT(idMatriculaACEFECT, ent.Processo, 0, idAluno, ent.Nome, idEmpresa, objEmpresa.DesignacaoSocial, idMonitor, Monitor.Nome, Monitor.NomeReduzido, idOrientador, Orientador.Nome, Orientador.NomeReduzido, pkMatricula)

    End Function

    ''' <summary>
    ''' Key 0 inserts a contract clause and any other key updates it. Returns the saved key, which
    ''' is new when the clause was just inserted.
    ''' </summary>
    Public Function GravaContratoAlunoEmpresa(pkContrato As Integer, pkMatriculaAlunoCEFECT As Integer, titulo As String, clausula As String, contrato As String, user As String, ip As String) As Integer
        Dim objContrato As New ContratoAlunoEmpresa(pkContrato)
        With objContrato
            .Fk_MatriculaAlunoCEFECT = pkMatriculaAlunoCEFECT
            .TituloClausula = titulo
            .Clausula = clausula
            .Contrato = contrato
            .Save(UtilService.BuildBySubSonic(user, ip, 50))
        End With

        Return objContrato.Pk_ContratoAlunoEmpresa

    End Function

    ''' <summary>
    ''' Returns every placement record key of a student across all courses. A value that cannot be
    ''' read becomes 0.
    ''' </summary>
    Public Function DaListaIdsMatriculaAlunoCEFECT(idAluno As Integer) As List(Of Integer)
        Dim dt As DataTable
        dt = DB.Select(MatriculaAlunoCEFECT.Pk_MatriculaAlunoCEFECTColumn.QualifiedName) _
                                            .From(MatriculaAlunoCEFECT.Schema) _
                                            .Where(MatriculaAlunoCEFECT.Columns.Fk_Aluno).IsEqualTo(idAluno) _
                                            .ExecuteDataSet.Tables(0)

        Dim lista As New List(Of Integer)
        For Each r As DataRow In dt.Rows
            lista.Add(r.Try(Of Integer)("PK_MatriculaAlunoCEFECT", 0))
        Next
        Return lista
    End Function

    ''' <summary>
    ''' Returns attendance for several placement records at once, ordered by date. A call with one
    ''' Integer resolves to the overload below, because Visual Basic prefers the overload that needs
    ''' no ParamArray expansion.
    ''' </summary>
    Public Function DaListaAssiduidadeAlunoCEFECT(ParamArray idsMatriculaAlunoCEFECT As Integer()) As List(Of DTOCEFECTAssiduidade)
        Return DB.Select.From(MatriculaAlunoAssiduidadeCEFECT.Schema) _
                               .Where(MatriculaAlunoAssiduidadeCEFECT.Columns.Fk_MatriculaAlunoCEFECT).In(idsMatriculaAlunoCEFECT) _
                               .OrderAsc(MatriculaAlunoAssiduidadeCEFECT.Columns.Data) _
                               .ExecuteTypedList(Of DTOCEFECTAssiduidade)

    End Function
    Public Function DaListaAssiduidadeAlunoCEFECT(idMatriculaAlunoCEFECT As Integer) As List(Of DTOCEFECTAssiduidade)

        Return DB.Select.From(MatriculaAlunoAssiduidadeCEFECT.Schema).Where(MatriculaAlunoAssiduidadeCEFECT.Columns.Fk_MatriculaAlunoCEFECT).IsEqualTo(idMatriculaAlunoCEFECT) _
                               .OrderAsc(MatriculaAlunoAssiduidadeCEFECT.Columns.Data) _
                               .ExecuteTypedList(Of DTOCEFECTAssiduidade)

    End Function

    ''' <summary>
    ''' Finds the company of a placement record, then that company's name. It returns an empty
    ''' string when the record has no company id.
    ''' </summary>
    Public Function DaNomeEmpresaPelaMatriculaAlunoCEFECT(idMatriculaAlunoCEFECT As Integer) As String
        Dim idEmpresa As Integer = DB.Select(MatriculaAlunoCEFECT.Fk_EmpresaColumn.QualifiedName) _
                                            .From(MatriculaAlunoCEFECT.Schema) _
                                            .Where(MatriculaAlunoCEFECT.Columns.Pk_MatriculaAlunoCEFECT).IsEqualTo(idMatriculaAlunoCEFECT) _
                                            .ExecuteScalar(Of Integer)
        If idEmpresa = 0 Then Return ""
        Return DB.Select(Empresa.DesignacaoSocialColumn.QualifiedName) _
        .From(Empresa.Schema) _
        .Where(Empresa.Columns.Pk_Empresa).IsEqualTo(idEmpresa) _
        .ExecuteScalar(Of String)

    End Function

    ''' <summary>
    ''' Key 0 inserts an attendance entry and any other key updates it. The time of day is dropped
    ''' from Data. LogUtilizadorIP goes to Save as is, so the caller must build the audit string.
    ''' </summary>
    Public Function GravaAssiduidadeAlunoCEFECT(idMatriculaAssiduidade As Integer, idMatriculaCEFECT As Integer, Data As Date, Horas As Double, LogUtilizadorIP As String) As Integer
        Dim AssiduidadeMatricula As New MatriculaAlunoAssiduidadeCEFECT(idMatriculaAssiduidade)
        AssiduidadeMatricula.Fk_MatriculaAlunoCEFECT = idMatriculaCEFECT
        AssiduidadeMatricula.Data = Data.Date
        AssiduidadeMatricula.Horas = Horas
        AssiduidadeMatricula.Save(LogUtilizadorIP)

        Return AssiduidadeMatricula.Pk_MatriculaAlunoAssiduidadeCEFECT

    End Function

    ''' <summary>
    ''' For each placement record, walks every day from DataDe to DataAte inclusive and inserts one
    ''' entry of Horas on each listed weekday that has no entry yet. For example, a Monday-to-Sunday
    ''' range with Monday and Wednesday listed gives two new rows per record. An empty weekday list,
    ''' or DataDe after DataAte, inserts nothing.
    ''' </summary>
    Public Sub GravaAssiduidadeAlunoCEFECT(ListaIDMatriculaAlunoCEFECT As List(Of Integer), DataDe As Date, DataAte As Date, Horas As Double, LDiasSemana As List(Of DayOfWeek), LogUtilizadorIP As String)

        For ii As Integer = 0 To ListaIDMatriculaAlunoCEFECT.Count - 1
            Dim idMatriculaAlunoCEFECT As Integer = ListaIDMatriculaAlunoCEFECT(ii)
            Dim CurrentDate As Date = DataDe.Date

            Do While CurrentDate <= DataAte.Date
                If LDiasSemana.Contains(CurrentDate.DayOfWeek) = False Then
                    CurrentDate = CurrentDate.AddDays(1)
                    Continue Do
                End If

                ' A day that already has an entry is skipped, not overwritten, so rerunning the
                ' same range adds nothing and keeps hours entered before.
                If Me.CheckJaExisteAssiduidadeNoDia(CurrentDate, idMatriculaAlunoCEFECT) Then
                    'Este dia de semana não vai ser alterado para que não se apaguem as horas que já registei...

                    CurrentDate = CurrentDate.AddDays(1)
                    Continue Do
                End If

                Me.GravaAssiduidadeAlunoCEFECT(0, idMatriculaAlunoCEFECT, CurrentDate, Horas, LogUtilizadorIP)

                CurrentDate = CurrentDate.AddDays(1)

            Loop

        Next

    End Sub

    Private Function CheckJaExisteAssiduidadeNoDia(Dia As Date, IDMatriculaAlunoCEFECT As Integer) As Boolean
        Dim serv As New BriteRix.DAL.UtilService

        Dim strSql As String = DB.Select(MatriculaAlunoAssiduidadeCEFECT.Pk_MatriculaAlunoAssiduidadeCEFECTColumn.QualifiedName) _
                                    .From(MatriculaAlunoAssiduidadeCEFECT.Schema).BuildSqlStatement
        strSql &= "WHERE (" & MatriculaAlunoAssiduidadeCEFECT.Fk_MatriculaAlunoCEFECTColumn.QualifiedName & " = @IDMatriculaAlunoCEFECT) AND " & _
                            BriteRix.DAL.UtilService.SQLDateEqual( _
                                MatriculaAlunoAssiduidadeCEFECT.Columns.Data, _
                                "@Dia" _
                            ) & " "
        strSql &= "GROUP BY " & MatriculaAlunoAssiduidadeCEFECT.Pk_MatriculaAlunoAssiduidadeCEFECTColumn.QualifiedName

        ' The query runs on the connection string of the SubSonic provider named here, with the
        ' record id and the day passed as parameters, not concatenated into the SQL.
        Dim dt As DataTable = MilaLia.Core.SQL.Q(SubSonic.DataService.GetInstance("SubSonicProviderEnsinoBasico").DefaultConnectionString, _
                            strSql, _
                            MilaLia.Core.SQL.Parameter("IDMatriculaAlunoCEFECT", IDMatriculaAlunoCEFECT), _
                            MilaLia.Core.SQL.Parameter("Dia", Dia.Date) _
                        )
        If dt.Rows.Count > 0 Then
            ' True only when a row came back with a non-zero key.
            Return (dt.Rows(0).Try(Of Integer)("Pk_MatriculaAlunoAssiduidadeCEFECT", 0) <> 0)
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Logs only for a non-zero id, then deletes the attendance entry.
    ''' </summary>
    Public Sub ApagaAssiduidadeAlunoCEFECT(id As Integer, Utilizador As String, IP As String)
        If id <> 0 Then
            Dim log As New LogService(Utilizador, IP)
            log.SetLog("APAGOU ASSIDUIDADE ECT", "Apagou assiduidade ECT PK:" & id, Nothing, "")
        End If
        MatriculaAlunoAssiduidadeCEFECT.Delete(id)
    End Sub

    ''' <summary>
    ''' Logs only for a non-zero id, then deletes the summary. The same call removes summaries of
    ''' any type, not only PAF.
    ''' </summary>
    Public Sub ApagaSumarioPAF(idSumario As Integer, Utilizador As String, IP As String)
        If idSumario <> 0 Then
            Dim log As New LogService(Utilizador, IP)
            log.SetLog("APAGOU SUMARIO PAF", "Apagou sumario PAF PK:" & idSumario, Nothing, "")
        End If
        SumarioOrientadorAluno.Delete(idSumario)
    End Sub


End Class
End Namespace
