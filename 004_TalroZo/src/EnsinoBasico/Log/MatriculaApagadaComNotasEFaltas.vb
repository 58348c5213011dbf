' Builds the history of deleted enrolments and returns one DTOLog per deletion. GetLog walks every
' log type listed for ApagaMatricula and reads each logged snapshot DataTable. It filters each
' snapshot by the query's student name and process number. It then rebuilds the enrolment, the
' class and the per-subject detail (vocational modules, absences and grades) into the nested DTO
' classes. When the professional subsystem is present, it also reads deletions from that
' database's D_Log table and appends lighter entries that carry only the student. DTOLog holds the
' rebuilt payload and exposes it through FriendlyID and PrettyPrint.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace EnsinoBasico.Log
    ''' <summary>
    ''' Pairs the LogType and Filters metadata with GetLog, which reads every log source and builds
    ''' all the DTOLog entries.
    ''' </summary>
    Class MatriculaApagadaComNotasEFaltas
        Implements ILogType

        ''' <summary>
        ''' Selects which logged kinds GetLog reads: API.ListarTipos expands this value into the
        ''' types whose entries are loaded.
        ''' </summary>
        Public ReadOnly Property LogType As API.Tipo
            Get
                Return API.Tipo.ApagaMatricula
            End Get
        End Property

        ''' <summary>
        ''' Declares the two filters this log type honours. GetLog reads the matching fields,
        ''' query.NomeAluno and query.NumeroProcesso, and an empty name or a process number of 0
        ''' turns the respective filter off.
        ''' </summary>
        Public ReadOnly Property Filters As API.Filtro()
            Get
                Return {API.Filtro.NomeAluno, API.Filtro.NumeroProcesso}
            End Get
        End Property

        ''' <summary>
        ''' Returns the basic-education entries first, in the order LogService yields them, followed
        ''' by the professional entries newest first; no overall sort is applied. Each snapshot that
        ''' survives yields exactly one DTOLog. Snapshots that are empty, lack the student column or
        ''' fail a filter yield none.
        ''' </summary>
        Public Function GetLog(query As API.Data) As IEnumerable(Of I) Implements ILogType.GetLog
            Dim logs As New List(Of I)

            ' A single service instance serves every type in the outer loop.
            Dim logService As New LogService("", "")
            For Each tipo In API.ListarTipos(Me.LogType)
                ' Each LogItem carries the caller, time and IP of the logged action in CreatedBy,
                ' CreatedOn and IP, and the deleted data as a DataTable in Obj.
                For Each log As LogService.LogItem In logService.GetLogsAsDataTableWithDetails(tipo)
                    Dim dt As DataTable = log.Obj

                    ' An empty snapshot has no row to read the enrolment from, so it is dropped
                    ' instead of producing a blank entry.
                    If dt.Rows.Count = 0 Then
                        Continue For
                    End If

                    ' These audit fields describe the logged action itself, while the enrolment's
                    ' own CreatedBy and ModifiedBy are copied into AMatricula below.
                    Dim dataLog As New DTOLog With {.CreatedBy = log.CreatedBy, .CreatedOn = log.CreatedOn, .IP = log.IP}
                    ' Enrolment, student and class fields are taken from the first row only. The
                    ' remaining rows are read later for subject-level data grouped by
                    ' LinhaMatricula id.
                    Dim row = dt.Rows(0)

                    ' A snapshot whose table lacks the student foreign key column cannot be tied
                    ' to a student, so it is skipped.
                    If DataTables.ColumnNames(dt).Exists(Function(x) x = DALENSINOBASICO.Matricula.Columns.Fk_Aluno) = False Then
                        Continue For
                    End If

                    Dim idAluno = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)

                    ' The name and process number used for filtering and display come from this
                    ' lookup of the current student record, not from the snapshot.
                    Dim aluno As New DALIDENT.IdentAluno(idAluno)
                    ' Example: query.NumeroProcesso = 0 accepts every entry. A value of 1234
                    ' accepts only a student whose current process number is 1234, so a student
                    ' with 5678 is skipped.
                    Dim validarNumeroProcesso = (query.NumeroProcesso > 0 AndAlso aluno.NumeroProcesso = query.NumeroProcesso) OrElse query.NumeroProcesso = 0
                    ' The name filter is a substring match after both sides go through
                    ' StringExt.NormComp2. An empty query name accepts everyone, while a set query
                    ' name rejects students with no name. Example: the query "abc" matches any
                    ' stored name that contains "abc" after both are normalised.
                    Dim validarNome = (Not query.NomeAluno.NullOrEmpty AndAlso Not aluno.Nome.NullOrEmpty AndAlso StringExt.NormComp2(aluno.Nome).Contains(StringExt.NormComp2(query.NomeAluno))) OrElse query.NomeAluno.NullOrEmpty

                    ' Both filters must pass. If either fails, the snapshot is dropped before the
                    ' class and subject lookups run.
                    If validarNumeroProcesso = False OrElse validarNome = False Then
                        Continue For
                    End If

                    dataLog.Data.OAluno = New DTO.Aluno With {
                        .IdAluno = idAluno,
                        .Nome = aluno.Nome,
                        .NumeroProcesso = aluno.NumeroProcesso
                    }

                    ' The class is looked up by the id saved in the snapshot to obtain its current
                    ' designation, which FriendlyID later shows.
                    Dim idTurma = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_Turma, 0)
                    Dim turma As New DALENSINOBASICO.Turma(idTurma)
                    dataLog.Data.ATurma = New DTO.Turma With {.IdTurma = idTurma, .Designacao = turma.Designacao}

                    ' Copies every enrolment column from the first row. The third argument of each
                    ' DataRows.Try gives the value used for that type: False, 0, 0.0, empty text,
                    ' "0" for IdMatriculaMISI, or a fixed date.
                    dataLog.Data.AMatricula = New DTO.Matricula With {.AbandonouApoio = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.AbandonouApoio, False), .ActividadeOrientacao = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.ActividadeOrientacao, False), .AdmitidoExameCasosEspeciais = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.AdmitidoExameCasosEspeciais, False), .AlunoComNEE = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.AlunoComNEE, False), .AlunoPIEF = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.AlunoPIEF, False), .AutorizaSairAlmoco = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.AutorizaSairAlmoco, False), .AutorizaSairLivre = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.AutorizaSairLivre, False), .AutorizaSairTempo = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.AutorizaSairTempo, False), .CapitacaoAgregadoFamiliar = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.CapitacaoAgregadoFamiliar, 0.0), .Cei = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Cei, False), .CreatedBy = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.CreatedBy, String.Empty), .CreatedOn = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.CreatedOn, New DateTime(1900, 1, 1)), .CurriculoAlternativo = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.CurriculoAlternativo, False), .DataConclusaoPIEF = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.DataConclusaoPIEF, New DateTime(1900, 1, 1)), .DataInicioContrato = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.DataInicioContrato, New DateTime(1900, 1, 1)), .DataMatricula = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.DataMatricula, New DateTime(1900, 1, 1)), .DataSituacaoDaMatricula = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.DataSituacaoDaMatricula, New DateTime(1900, 1, 1)), .DelegadoTurma = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.DelegadoTurma, False), .Despacho50_2005 = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Despacho50_2005, 0), .EncaminhadoEncEdc = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.EncaminhadoEncEdc, False), .EncaminhadoInicio = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.EncaminhadoInicio, New DateTime(1900, 1, 1)), .EncaminhadoOrganismoEstatal = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.EncaminhadoOrganismoEstatal, False), .EncaminhadoValidade = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.EncaminhadoValidade, New DateTime(1900, 1, 1)), .EnsinoArtisticoIntegrado = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.EnsinoArtisticoIntegrado, False), .EscalaoAbonoFamilia = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.EscalaoAbonoFamilia, 0), .EscalaoAse = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.EscalaoAse, ""), .EscalaoEIniciativas = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.EscalaoEIniciativas, ""), .ExportaAlunoMISI = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.ExportaAlunoMISI, False), .Extra = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Extra, ""), .HorasActividade = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.HorasActividade, 0.0), .HorasApoio = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.HorasApoio, 0.0), .HorasSPO = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.HorasSPO, 0.0), .IdMatriculaMISI = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.IDMatriculaMISI, "0"), .ModifiedBy = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.ModifiedBy, String.Empty), .ModifiedOn = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.ModifiedOn, New DateTime(1900, 1, 1)), .NaoSujeitoAvaliacao = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.NaoSujeitoAvaliacao, False), .NumeroOrdemTurma = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma, 0), .Observacoes = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Observacoes, ""), .RepresentanteDosPais = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.RepresentanteDosPais, False), .SubdelegadoTurma = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.SubdelegadoTurma, False), .TemComputador = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.TemComputador, False), .TemInternet = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.TemInternet, False), .TrabalhadorEstudante = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.TrabalhadorEstudante, False), .TransitaExtenso = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.TransitaExtenso, ""), .UsaTransporte = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.UsaTransporte, False), .Zona = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Zona, 0), .IdAlineaAverbamento = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_AlineaAverbamento, 0), .IdAnoNaTurma = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_AnoNaTurma, 0), .IdEncarregadoEducacao = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao, 0), .IdMatricula = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0), .IdMotivoNaoSujeitoAvaliacao = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_MotivoNaoSujeitoAvaliacao, 0), .IdNivel = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_Nivel, 0), .IdSituacaoDaMatricula = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, 0), .IdTipoContratoME = DataRows.Try(row, DALENSINOBASICO.Matricula.Columns.Fk_TipoContratoME, 0)}

                    ' Tracks the subject lines already turned into a Disciplina, so rows that
                    ' repeat the same line add it only once.
                    Dim idsLinhasProcessadas As New List(Of Integer)

                    ' A LinhaMatricula id can appear on several rows, so the distinct ids drive
                    ' the loop. An id of 0 marks a row with no subject line and is skipped.
                    For Each idLinha As Integer In DataTables.Distinct(dt, DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula)
                        If idLinha = 0 Then
                            Continue For
                        End If
                        ' Gathers every row for this line; these rows feed the module, absence and
                        ' grade collections below.
                        Dim linhas = dt.Select(DALENSINOBASICO.LinhaMatricula.Columns.Pk_LinhaMatricula & " = " & idLinha)
                        For Each linha In linhas

                            ' Only the first row of a line builds the Disciplina, using all of
                            ' linhas; later rows are skipped. Example: three rows with id 7 give
                            ' one Disciplina, and the second and third iterations continue here.
                            If idsLinhasProcessadas.Contains(idLinha) Then
                                Continue For
                            End If


                            ' Follows the foreign keys from OfertaTurno through OfertaCurricular
                            ' and MatrizCurricular to Disciplina to get the subject name and
                            ' option group. The shift number comes from the OfertaTurno itself.
                            Dim aOfertaTurno As New DALENSINOBASICO.OfertaTurno(DataRows.Try(linha, DALENSINOBASICO.LinhaMatricula.Columns.Fk_OfertaTurno, 0))
                            Dim aOfertaCurricular As New DALENSINOBASICO.OfertaCurricular(aOfertaTurno.Fk_OfertaCurricular)
                            Dim aMatrizCurricular As New DALENSINOBASICO.MatrizCurricular(aOfertaCurricular.Fk_MatrizCurricular)
                            Dim aDisciplina As New DALENSINOBASICO.Disciplina(aMatrizCurricular.Fk_Disciplina)
                            ' Resolves the line's situation id to the abbreviation stored in
                            ' Situacao.
                            Dim aDALMISISituacaoMatricula As New DALMISI.SituacaoMatricula(DataRows.Try(linha, DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0))
                            ' DataSituacao, IdSituacao and Transita come from the snapshot row,
                            ' while the subject id, name and option group come from current
                            ' records.
                            Dim aDisciplinaDTO As New DTO.Disciplina With {.IdDisciplina = aDisciplina.Pk_Disciplina, .IdGrupoOpcaoDisciplinar = aMatrizCurricular.Fk_GrupoOpcaoDisciplinar, .Nome = aDisciplina.NomeExtenso, .DataSituacao = DataRows.Try(linha, DALENSINOBASICO.LinhaMatricula.Columns.DataSituacao, New DateTime(1900, 1, 1)), .IdSituacao = DataRows.Try(linha, DALENSINOBASICO.LinhaMatricula.Columns.Fk_SituacaoMatricula, 0), .NumeroTurno = aOfertaTurno.Numero, .Transita = DataRows.Try(linha, DALENSINOBASICO.LinhaMatricula.Columns.TransitaAno, False), .Situacao = aDALMISISituacaoMatricula.Abreviatura}

                            ' Numbered audit columns mark which groups of data are present: suffix
                            ' 1 belongs to the subject line, 4 to modules, 3 to absences and 2 to
                            ' grades. Each block below runs only when its column exists.
                            If dt.Columns.Contains("CreatedBy1") Then
                                aDisciplinaDTO.CreatedBy = DataRows.Try(linha, "CreatedBy1")
                                aDisciplinaDTO.CreatedOn = DataRows.Try(linha, "CreatedOn1", New DateTime(1900, 1, 1))

                                aDisciplinaDTO.ModifiedBy = DataRows.Try(linha, "ModifiedBy1")
                                aDisciplinaDTO.ModifiedOn = DataRows.Try(linha, "ModifiedOn1", New DateTime(1900, 1, 1))
                            End If
                            ' Runs before the absence block because absences look up their module
                            ' in aDisciplinaDTO.Modulos. Without these columns the list stays
                            ' empty and no absence gets a Modulo.
                            If dt.Columns.Contains("CreatedBy4") Then
                                Dim idsModulosProcessados As New List(Of Integer)

                                ' Takes the distinct module ids from this line's rows; 0 means the
                                ' row carries no module.
                                For Each idModulo As Integer In linhas.Select(Function(x) DataRows.Try(x, DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_MatrizModuloVocacional, 0)).Distinct
                                    If idModulo = 0 Then
                                        Continue For
                                    End If
                                    For Each linhaModuloVocacional In linhas.Where(Function(x) DataRows.Try(x, DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_MatrizModuloVocacional, 0) = idModulo)
                                        ' As in the line loop, only the first row for a module id
                                        ' is used, so a module repeated across rows is added once.
                                        If idsModulosProcessados.Contains(idModulo) Then
                                            Continue For
                                        End If


                                        ' Code, number and description come from the current
                                        ' MatrizModuloVocacional record, while situation, date and
                                        ' audit fields come from the snapshot row.
                                        Dim aModulo As New DALENSINOBASICO.MatrizModuloVocacional(idModulo)
                                        Dim aSituacao As New DALMISI.SituacaoMatricula(DataRows.Try(linhaModuloVocacional, DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_Situacao, 0))
                                        aDisciplinaDTO.Modulos.Add(New DTO.ModuloVocacional With {.Cod = aModulo.Cod, .DataSituacao = DataRows.Try(linhaModuloVocacional, DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.DataSituacao, New DateTime(1900, 1, 1)), .Descricao = aModulo.Descricao, .IdModulo = idModulo, .IdSituacao = DataRows.Try(linhaModuloVocacional, DALENSINOBASICO.LinhaMatriculaModuloVocacional.Columns.Fk_Situacao, 0), .Numero = aModulo.Numero, .Situacao = aSituacao.Abreviatura, .CreatedBy = DataRows.Try(linhaModuloVocacional, "CreatedBy4"), .CreatedOn = DataRows.Try(linhaModuloVocacional, "CreatedOn4", New DateTime(1900, 1, 1)), .ModifiedBy = DataRows.Try(linhaModuloVocacional, "ModifiedBy4"), .ModifiedOn = DataRows.Try(linhaModuloVocacional, "ModifiedOn4", New DateTime(1900, 1, 1))})
                                        idsModulosProcessados.Add(idModulo)
                                    Next
                                Next
                            End If
                            If dt.Columns.Contains("CreatedBy3") Then
                                Dim idsFaltasProcessadas As New List(Of Integer)
                                ' Takes the distinct absence ids from this line's rows; 0 means
                                ' the row has no absence.
                                For Each idFalta As Integer In linhas.Select(Function(x) DataRows.Try(x, DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta, 0)).Distinct
                                    If idFalta = 0 Then
                                        Continue For
                                    End If
                                    For Each linhafalta In linhas.Where(Function(x) DataRows.Try(x, DALENSINOBASICO.MatriculaFaltum.Columns.Pk_MatriculaFalta, 0) = idFalta)
                                        ' Each absence is added once, even when several rows
                                        ' repeat it.
                                        If idsFaltasProcessadas.Contains(idFalta) Then
                                            Continue For
                                        End If
                                        Dim tipoFalta = New DTO.Falta With {.CreatedBy = DataRows.Try(linhafalta, "CreatedBy3"), .CreatedOn = DataRows.Try(linhafalta, "CreatedOn3", New DateTime(1900, 1, 1)), .Dia = DataRows.Try(linhafalta, DALENSINOBASICO.MatriculaFaltum.Columns.DataFalta, New DateTime(1900, 1, 1)), .HoraInicio = DataRows.Try(linhafalta, DALENSINOBASICO.MatriculaFaltum.Columns.HoraInicio), .HoraTermo = DataRows.Try(linhafalta, DALENSINOBASICO.MatriculaFaltum.Columns.HoraTermo), .IdTipo = DataRows.Try(linhafalta, DALENSINOBASICO.MatriculaFaltum.Columns.Fk_TipoFalta, 0), .ModifiedBy = DataRows.Try(linhafalta, "ModifiedBy3"), .ModifiedOn = DataRows.Try(linhafalta, "ModifiedOn3", New DateTime(1900, 1, 1))}

                                        ' Adds the letter of the absence type from TipoFaltum
                                        ' alongside the numeric id.
                                        Dim tip As New DALMISI.TipoFaltum(tipoFalta.IdTipo)
                                        tipoFalta.Tipo = tip.Letra

                                        Dim idMatrizModuloVocacional As Integer = DataRows.Try(linhafalta, DALENSINOBASICO.MatriculaFaltum.Columns.Fk_MatrizModuloVocacional, 0)

                                        ' Links the absence to a module already collected for this
                                        ' subject. If no module matches, FirstOrDefault leaves
                                        ' Modulo as Nothing. Example: if module 12 was added
                                        ' above, an absence with Fk_MatrizModuloVocacional 12
                                        ' points to that same ModuloVocacional instance.
                                        If idMatrizModuloVocacional > 0 Then
                                            tipoFalta.Modulo = aDisciplinaDTO.Modulos.FirstOrDefault(Function(x) x.IdModulo = idMatrizModuloVocacional)
                                        End If

                                        aDisciplinaDTO.Faltas.Add(tipoFalta)
                                        idsFaltasProcessadas.Add(idFalta)
                                    Next
                                Next
                            End If

                            If dt.Columns.Contains("CreatedBy2") Then
                                Dim idsLinhasNotasProcessadas As New List(Of Integer)

                                ' Grade rows are picked by their own Fk_LinhaMatricula column
                                ' rather than the line's primary key, then deduplicated by
                                ' Pk_LinhaMatriculaNota.
                                For Each linhaNota In linhas.Where(Function(x) DataRows.Try(x, DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_LinhaMatricula, 0) = idLinha)
                                    Dim idLinhaNota = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0)

                                    ' A grade repeated across rows is added once.
                                    If idsLinhasNotasProcessadas.Contains(idLinhaNota) Then
                                        Continue For
                                    End If

                                    'Avaliacao Normal ou Intercalar
                                    'Não há formas de diferenciar
                                    Dim aNota As New DTO.Avaliacao With {
                                        .CreatedBy = DataRows.Try(linhaNota, "CreatedBy2"),
                                        .CreatedOn = DataRows.Try(linhaNota, "CreatedOn2", New DateTime(1900, 1, 1)),
                                        .ModifiedBy = DataRows.Try(linhaNota, "ModifiedBy2"),
                                        .ModifiedOn = DataRows.Try(linhaNota, "ModifiedOn2", New DateTime(1900, 1, 1)),
                                        .IdAlinea1P = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea1Periodo, 0),
                                        .IdAlinea2P = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea2Periodo, 0),
                                        .IdAlinea3P = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Fk_Alinea3Periodo, 0),
                                        .Nota1P = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1P),
                                        .Nota1PDescricao = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PDescricao),
                                        .Nota1PPositiva = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota1PPositiva, False),
                                        .Nota2P = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2P),
                                        .Nota2PDescricao = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PDescricao),
                                        .Nota2PPositiva = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota2PPositiva, False),
                                        .Nota3P = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3P),
                                        .Nota3PDescricao = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PDescricao),
                                        .Nota3PPositiva = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Nota3PPositiva, False),
                                        .NotaProposta1P = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.NotaProposta1P),
                                        .NotaProposta1PDescricao = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.NotaProposta1PDescricao),
                                        .NotaProposta1PPositiva = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.NotaProposta1PPositiva, False),
                                        .NotaProposta2P = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.NotaProposta2P),
                                        .NotaProposta2PDescricao = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.NotaProposta2PDescricao),
                                        .NotaProposta2PPositiva = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.NotaProposta2PPositiva, False),
                                        .NotaProposta3P = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.NotaProposta3P),
                                        .NotaProposta3PDescricao = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.NotaProposta3PDescricao),
                                        .NotaProposta3PPositiva = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.NotaProposta3PPositiva, False),
                                        .Sintese1Periodo = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Sintese1Periodo),
                                        .Sintese2Periodo = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Sintese2Periodo),
                                        .Sintese3Periodo = DataRows.Try(linhaNota, DALENSINOBASICO.LinhaMatriculaNota.Columns.Sintese3Periodo)
                                    }
                                    aDisciplinaDTO.Notas.Add(aNota)
                                    idsLinhasNotasProcessadas.Add(idLinhaNota)
                                Next
                            End If

                            ' The Disciplina is added only after all its collections are filled.
                            ' Its id is then recorded so the remaining rows of linhas are skipped.
                            dataLog.Data.AsDisciplinas.Add(aDisciplinaDTO)
                            idsLinhasProcessadas.Add(idLinha)
                        Next
                    Next
                    ' Every snapshot that passed the filters yields an entry, even when it has no
                    ' subject lines.
                    logs.Add(dataLog)
                Next
            Next

            'PROFISSIOANL
            If SubSistema.TemProfissional(False) = True Then
                ' Professional deletions are read from D_Log in the BdProfissional database. These
                ' entries carry only the student, with no enrolment, class or subject detail.
                Dim consulta As String

                ' The student id is cut out of Descricao: CHARINDEX finds "do Aluno: ", adding 10
                ' skips those ten characters, and up to 30 following characters are taken.
                ' Example: a Descricao ending in "do Aluno: 42" gives PKAluno "42".
                consulta = "SELECT IP, CreatedOn, CreatedBy, SUBSTRING(Descricao, CHARINDEX('do Aluno: ', Descricao) + 10, 30) as PKAluno "
                consulta += "FROM D_Log "
                consulta += "WHERE (Tipo = 'APAGOU MATRICULA') "
                ' The process number filter runs in SQL by first resolving the number to a student
                ' id and comparing that id with the same extracted substring. A number of 0 leaves
                ' the query unfiltered.
                If query.NumeroProcesso > 0 Then
                    Dim idAluno = New AlunoService().DaIDAlunoPeloProcesso(query.NumeroProcesso, 1)
                    consulta &= "AND (SUBSTRING(Descricao, CHARINDEX('do Aluno: ', Descricao) + 10, 30) = '" & idAluno & "') "
                End If
                ' The newest deletions come first within this part of the list.
                consulta &= "ORDER BY CreatedOn DESC "

                Dim dt = SQL.Q([Shared].BdItem.BdProfissional, consulta, SQL.EmptyParam)

                For Each row As DataRow In dt.Rows
                    ' Rows whose extracted text gives 0 are skipped, since no student can be
                    ' loaded for them.
                    Dim idAluno = DataRows.Try(row, "PKAluno", 0)
                    If idAluno = 0 Then
                        Continue For
                    End If
                    Dim aluno As New DALIDENT.IdentAluno(idAluno)
                    ' The name filter is applied here in memory with the same normalised substring
                    ' rule as the basic entries, because the SQL filters only by process number.
                    If query.NomeAluno.NullOrEmpty = False Then
                        If aluno.Nome.NullOrEmpty Then Continue For
                        If StringExt.NormComp2(aluno.Nome).Contains(StringExt.NormComp2(query.NomeAluno)) = False Then Continue For
                    End If

                    ' Audit fields come straight from the D_Log columns, with empty text and a
                    ' fixed date as the DataRows.Try defaults.
                    Dim dataLog As New DTOLog With {.CreatedBy = DataRows.Try(Of String)(row, "CreatedBy", ""), .CreatedOn = DataRows.Try(row, "CreatedOn", New DateTime(1900, 1, 1, 0, 0, 0)), .IP = DataRows.Try(row, "IP", "")}

                    ' The prefix lets these entries be told apart from basic-education ones in
                    ' FriendlyID and PrettyPrint. ATurma keeps its default empty Turma.
                    dataLog.Data.OAluno = New DTO.Aluno With {.IdAluno = idAluno, .Nome = String.Concat("(Profissional) ", aluno.Nome), .NumeroProcesso = aluno.NumeroProcesso}

                    logs.Add(dataLog)
                Next
            End If

            Return logs
        End Function

        ''' <summary>
        ''' Holds the payload rebuilt for each entry and dumped by PrettyPrint. Every property
        ''' starts as a new instance, so FriendlyID can read OAluno and ATurma even on entries that
        ''' never assign them.
        ''' </summary>
        Friend Class DTO
            Property OAluno As Aluno = New Aluno
            Property AAvaliacao As Avaliacao = New Avaliacao
            Property AAvaliacaoIntercalar As AvaliacaoIntercalar = New AvaliacaoIntercalar
            Property AsDisciplinas As List(Of Disciplina) = New List(Of Disciplina)
            Property AMatricula As Matricula = New Matricula
            Property ATurma As Turma = New Turma

            ''' <summary>
            ''' Student identity; GetLog fills the name and process number from the current student
            ''' record.
            ''' </summary>
            Class Aluno
                Inherits BaseDTO

                Property IdAluno As Integer
                Property Nome As String
                Property NumeroProcesso As Integer
            End Class

            ''' <summary>
            ''' One grade row per LinhaMatriculaNota, with final and proposed marks, descriptions
            ''' and pass flags for the three periods.
            ''' </summary>
            Class Avaliacao
                Inherits BaseDTO

                Property IdAlinea1P As Integer
                Property IdAlinea2P As Integer
                Property IdAlinea3P As Integer
                Property Nota1P As String
                Property Nota1PDescricao As String
                Property Nota1PPositiva As Boolean
                Property Nota2P As String
                Property Nota2PDescricao As String
                Property Nota2PPositiva As Boolean
                Property Nota3P As String
                Property Nota3PDescricao As String
                Property Nota3PPositiva As Boolean
                Property NotaProposta1P As String
                Property NotaProposta1PDescricao As String
                Property NotaProposta1PPositiva As Boolean
                Property NotaProposta2P As String
                Property NotaProposta2PDescricao As String
                Property NotaProposta2PPositiva As Boolean
                Property NotaProposta3P As String
                Property NotaProposta3PDescricao As String
                Property NotaProposta3PPositiva As Boolean
                Property Sintese1Periodo As String
                Property Sintese2Periodo As String
                Property Sintese3Periodo As String
            End Class

            ''' <summary>
            ''' Has the same shape as Avaliacao, except that its Positiva fields are strings rather
            ''' than booleans.
            ''' </summary>
            Class AvaliacaoIntercalar
                Inherits BaseDTO

                Property IdAlinea1P As Integer
                Property IdAlinea2P As Integer
                Property IdAlinea3P As Integer
                Property Nota1P As String
                Property Nota1PDescricao As String
                Property Nota1PPositiva As String
                Property Nota2P As String
                Property Nota2PDescricao As String
                Property Nota2PPositiva As String
                Property Nota3P As String
                Property Nota3PDescricao As String
                Property Nota3PPositiva As String
                Property NotaProposta1P As String
                Property NotaProposta1PDescricao As String
                Property NotaProposta1PPositiva As String
                Property NotaProposta2P As String
                Property NotaProposta2PDescricao As String
                Property NotaProposta2PPositiva As String
                Property NotaProposta3P As String
                Property NotaProposta3PDescricao As String
                Property NotaProposta3PPositiva As String
                Property Sintese1Periodo As String
                Property Sintese2Periodo As String
                Property Sintese3Periodo As String
            End Class

            ''' <summary>
            ''' One subject line of the enrolment. The three lists are created with the object so
            ''' GetLog can Add to them directly, and they stay empty when the snapshot lacks their
            ''' column groups.
            ''' </summary>
            Class Disciplina
                Inherits BaseDTO

                Property IdDisciplina As Integer
                Property IdGrupoOpcaoDisciplinar As Integer
                Property NumeroTurno As Integer
                Property Nome As String
                Property IdSituacao As Integer
                Property Situacao As String
                Property DataSituacao As Date
                Property Transita As Boolean

                Property Modulos As New List(Of ModuloVocacional)
                Property Faltas As New List(Of Falta)
                Property Notas As New List(Of Avaliacao)
            End Class

            ''' <summary>
            ''' Enrolment fields copied column by column from the first snapshot row, including the
            ''' enrolment's own audit fields inherited from BaseDTO.
            ''' </summary>
            Class Matricula
                Inherits BaseDTO

                Property IdMatricula As Integer
                Property NumeroOrdemTurma As Integer
                Property IdEncarregadoEducacao As Integer
                Property Observacoes As String
                Property AutorizaSairLivre As Boolean
                Property AutorizaSairAlmoco As Boolean
                Property AutorizaSairTempo As Boolean
                Property TrabalhadorEstudante As Boolean
                Property EscalaoAse As String
                Property UsaTransporte As Boolean
                Property Zona As Integer
                Property TemComputador As Boolean
                Property TemInternet As Boolean
                Property HorasApoio As Double
                Property AbandonouApoio As Boolean
                Property ActividadeOrientacao As Boolean
                Property HorasActividade As Double
                Property IdNivel As Integer
                Property AlunoComNEE As Boolean
                Property IdAnoNaTurma As Integer
                Property HorasSPO As Double
                Property NaoSujeitoAvaliacao As Boolean
                Property IdMotivoNaoSujeitoAvaliacao As Integer
                Property Despacho50_2005 As Integer
                Property EscalaoAbonoFamilia As Integer
                Property EscalaoEIniciativas As String
                Property RepresentanteDosPais As Boolean
                Property IdSituacaoDaMatricula As Integer
                Property DataSituacaoDaMatricula As DateTime
                Property CurriculoAlternativo As Boolean
                Property DataMatricula As DateTime
                Property AlunoPIEF As Boolean
                Property TransitaExtenso As String
                Property IdMatriculaMISI As String
                Property IdTipoContratoME As Integer
                Property EncaminhadoOrganismoEstatal As Boolean
                Property EncaminhadoEncEdc As Boolean
                Property EncaminhadoInicio As Date
                Property EncaminhadoValidade As Date
                Property CapitacaoAgregadoFamiliar As Double
                Property DataInicioContrato As Date
                Property DelegadoTurma As Boolean
                Property SubdelegadoTurma As Boolean
                Property AdmitidoExameCasosEspeciais As Boolean
                Property IdAlineaAverbamento As Integer
                Property Cei As Boolean
                Property DataConclusaoPIEF As Date
                Property ExportaAlunoMISI As Boolean
                Property Extra As String
                Property EnsinoArtisticoIntegrado As Boolean
            End Class

            ''' <summary>
            ''' Unlike the other nested types, Turma does not inherit BaseDTO, so it carries no
            ''' audit fields.
            ''' </summary>
            Class Turma
                Property IdTurma As Integer
                Property Designacao As String
            End Class

            ''' <summary>
            ''' One absence. Tipo holds the TipoFaltum letter, and Modulo points to an entry in the
            ''' owning Disciplina's Modulos list or is Nothing.
            ''' </summary>
            Class Falta
                Inherits BaseDTO

                Property Dia As Date
                Property Tipo As String
                Property IdTipo As Integer
                Property HoraInicio As String
                Property HoraTermo As String
                Property Modulo As ModuloVocacional
            End Class

            ''' <summary>
            ''' A vocational module of a subject line; Falta.Modulo shares these same instances.
            ''' </summary>
            Class ModuloVocacional
                Inherits BaseDTO

                Property IdModulo As Integer
                Property IdSituacao As Integer
                Property Situacao As String
                Property DataSituacao As Date
                Property Cod As String
                Property Numero As Integer
                Property Descricao As String
            End Class
        End Class

        ''' <summary>
        ''' The entry GetLog returns: its audit fields describe the logged action, and Data holds
        ''' the rebuilt payload.
        ''' </summary>
        Public Class DTOLog
            Implements I
            ''' <summary>
            ''' Created together with the object, so Data is never Nothing and GetLog can assign its
            ''' members right after construction.
            ''' </summary>
            Private _Data As New DTO

            ''' <summary>
            ''' Friend access keeps the payload reachable only inside this assembly; other code sees
            ''' it through FriendlyID and PrettyPrint.
            ''' </summary>
            Friend ReadOnly Property Data As DTO
                Get
                    Return Me._Data
                End Get
            End Property

            Public Property CreatedBy As String Implements I.CreatedBy

            Public Property CreatedOn As Date Implements I.CreatedOn

            ''' <summary>
            ''' Joins the name, process number and class designation. Example: a basic entry may
            ''' give "name, 1234, 7A", while a professional entry ends with an empty piece because
            ''' its Turma designation is Nothing.
            ''' </summary>
            Public Function FriendlyID() As String Implements I.FriendlyID
                Return String.Join(", ", {Me._Data.OAluno.Nome, Me._Data.OAluno.NumeroProcesso, Me._Data.ATurma.Designacao})
            End Function

            Public Function PrettyPrint() As String Implements I.PrettyPrint
                ' Dumps the whole DTO graph as text through ServiceStack.Text, including
                ' disciplines, modules, absences and grades.
                Return ServiceStack.Text.TypeSerializer.Dump(Me._Data)
            End Function

            Public Property IP As String Implements I.IP
        End Class
    End Class
End Namespace
