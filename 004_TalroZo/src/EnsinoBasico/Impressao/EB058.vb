' Builds the DataTables behind class-listing printouts. EB058, EB058B and EB058C only forward
' their arguments to EB009, EB009B or EB058 with some flags fixed. EB009E assembles its own table:
' it reads the enrolments of one class, batch-loads year names, student identities, situations,
' EMR ids and PLNM parameters for the whole set, then turns each enrolment into one output row.
' Finally it optionally sorts that table by number.
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace EnsinoBasico.Impressao
    Public Class EB058

        ''' <summary>
        ''' Returns EB009.Listar unchanged, with True inserted as the sixth argument before
        ''' paraProfissional.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, anoLectivo As Integer, ordemProcesso As Boolean, diaContagemDN As Integer, nomeAbreviado As Boolean, Optional paraProfissional As Boolean = False) As DataTable
            Return (New EB009()).Listar(pkTurma, anoLectivo, ordemProcesso, diaContagemDN, nomeAbreviado, True, paraProfissional)
        End Function

    End Class

    Public Class EB058B
        ''' <summary>
        ''' The argument order differs from EB058: a fixed False goes after ordemProcesso and a
        ''' fixed True goes last.
        ''' </summary>
        Public Function Listar(idTurma As Integer, anoLectivo As Integer, ordemProcesso As Boolean, diaContagemDN As Integer, nomeAbreviado As Boolean) As DataTable
            Return (New EB009B()).Listar(idTurma, anoLectivo, ordemProcesso, False, diaContagemDN, nomeAbreviado, True)
        End Function
    End Class
    Public Class EB058C
        ''' <summary>
        ''' Gives the same result as EB058.Listar with paraProfissional left at False.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, anoLectivo As Integer, ordemProcesso As Boolean, diaContagemDN As Integer, nomeAbreviado As Boolean) As DataTable
            Return (New EB058()).Listar(pkTurma, anoLectivo, ordemProcesso, diaContagemDN, nomeAbreviado, False)
        End Function
    End Class

    Public Class EB009E
        ''' <summary>
        ''' Listar fills rows by position with Rows.Add, so any column added, removed or reordered
        ''' here must be changed there in the same order.
        ''' </summary>
        Private Function CriarDT() As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("NumMatricula", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Idade", GetType(Integer))
            dt.Columns.Add("DataNascimento", GetType(Date))
            dt.Columns.Add("Ano", GetType(String))
            dt.Columns.Add("Nivel", GetType(String))
            dt.Columns.Add("Situacao", GetType(String))
            dt.Columns.Add("Repetentes", GetType(String))
            dt.Columns.Add("ASE", GetType(String))
            dt.Columns.Add("NEE", GetType(String))
            dt.Columns.Add("EMR", GetType(String))
            dt.Columns.Add("PLNM", GetType(String))
            dt.Columns.Add("NumProcesso", GetType(Integer))
            dt.Columns.Add("FK_Aluno", GetType(Integer))
            dt.Columns.Add("FK_Matricula", GetType(Integer))
            dt.AcceptChanges()
            Return dt
        End Function
        ''' <summary>
        ''' Returns one row per enrolment of idTurma. comEMR and comPLNM decide whether those two
        ''' columns are filled or left empty, and ordenar decides whether the table is sorted before
        ''' returning.
        ''' </summary>
        Public Function Listar(idTurma As Integer, anoLectivo As Integer, ordemProcesso As Boolean, diaContagemDN As Integer, nomeAbreviado As Boolean, ordenar As Boolean, comEMR As Boolean, comPLNM As Boolean) As DataTable
            Dim dt = CriarDT()
            ' Filters only by class; anoLectivo is used later for the repeater check, the age and
            ' the PLNM lookup. The aliases given here are the names the loop reads back with
            ' row.Try.
            Dim dtDadosAluno = DB.Select($"DISTINCT {Matricula.Columns.Pk_Matricula} PK_Matricula", $"{Matricula.Columns.Fk_Aluno} IDAluno",
                                          $"{Matricula.Columns.NumeroOrdemTurma} NumeroOrdem",
                                          $"{Matricula.Columns.Fk_SituacaoDaMatricula} IDSituacao",
                                          $"{Matricula.Columns.DataSituacaoDaMatricula} DataSituacao",
                                          $"{Matricula.Columns.Fk_Nivel} IDNivel",
                                          $"{Matricula.Columns.Fk_AnoNaTurma} IDAnoNaTurma",
                                          $"ISNULL({Matricula.Columns.AlunoComNEE}, 0) NEE",
                                          $"ISNULL({Matricula.Columns.EscalaoAse}, '') ASE",
                                          $"ISNULL({Matricula.Columns.AlunoPIEF}, 0) AlunoPIEF",
                                          $"{Matricula.Columns.NivelPIEF}") _
                                    .From(Matricula.Schema) _
                                    .Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma) _
                                    .ExecuteDataSet.Tables(0)

            Dim tservice As New TurmaServiceNovoLayout
            Dim service As New MatriculasNovoLayoutService
            Dim servicoUtil As New GLOBAL_.UtilService

            ' Distinct ids are collected so each lookup below runs once for the whole class
            ' instead of once per row.
            Dim listaAno = dtDadosAluno.Distinct("IDAnoNaTurma")

            'Ano normal NIE ou PIEF
            Dim listaNivel = dtDadosAluno.Distinct("IDNivel")
            Dim listaNivelPIEF = dtDadosAluno.Distinct("NivelPIEF")

            'nome dos alunos
            Dim listaAlunos = dtDadosAluno.Distinct("IDAluno")
            ' Year, level and PIEF level ids share one lookup, because the loop searches it both
            ' by idNivel and by an IDAnoNaTurma that may have been replaced by a PIEF level.
            Dim listaDadosAno = servicoUtil.DaListaNomeAnoEscolar((listaAno.Concat(listaNivel)).Concat(listaNivelPIEF).ToList)
            Dim listaDadosAluno = UtilService.DaIdentAlunos(listaAlunos)


            Dim listaSituacoes = UtilService.HashSituacao(dtDadosAluno.Distinct("IDSituacao"))
            Dim listaAnosIguaisTurma As Dictionary(Of String, Boolean) = New Dictionary(Of String, Boolean)
            ' Keyed by NivelEnsino; only the Uneca entry is read, and it is read for every row.
            Dim listaTodosAsAnos As Dictionary(Of NivelEnsino, Boolean) = tservice.VerificaAnoTurmaPelaTurma(idTurma)
            Dim m As New EnsinoSecundario.MatriculasService
            ' School 1's configuration decides whether the number column shows the class order
            ' number or the process number.
            Dim config As Configuracao = New Configuracao(Configuracao.Columns.Fk_Escola, 1)

            Dim listIDMatriculasEMR As List(Of Integer) = tservice.DaIdsMatriculaComEMR(idTurma)
            ' Maps enrolment id to a PLNM enrolment-line id for the listed students in this class
            ' and year. The next call then loads the parameters for all those line ids at once.
            Dim listaPLNM As Dictionary(Of Integer, Integer) = CurriculosServiceNovoLayout.GetDCIdMatriculaIdLinhaMatriculaPLNM(MatriculaService.GetMatriculasAlunos(listaAlunos, idTurma, anoLectivo).Keys.ToList())
            Dim listParamentrosMega As List(Of InovarDal.IdentOrmModel.ParametroMega) = InovarDal.DataAcessFactorys.ParametroMegaFactory.GetListaParametros(MilaLia.Core.Shared.AppItem.per, listaPLNM.Values.ToList())

            For Each row As DataRow In dtDadosAluno.Rows
                ' Try with a default turns missing or null values into 0.
                Dim pkMatricula As Integer = row.Try("PK_Matricula", 0)
                Dim idAluno As Integer = row.Try("IDAluno", 0)
                Dim idNivel As Integer = row.Try("IDNivel", 0)
                Dim IDAnoNaTurma As Integer = row.Try("IDAnoNaTurma", 0)

                Dim EPIEF As Boolean = row.Try(Of Boolean)("AlunoPIEF", False)
                Dim NivelPIEF As Integer = row.Try("NivelPIEF", 0)

                ' For a PIEF student with a level, the Ano column uses that level. For example,
                ' AlunoPIEF = 1 and NivelPIEF = 12 shows the designation for id 12, while
                ' NivelPIEF = 0 keeps the class year.
                If EPIEF AndAlso NivelPIEF > 0 Then
                    IDAnoNaTurma = NivelPIEF
                End If

                Dim dadosAluno As InovarDal.DALIDENT.IdentAluno = listaDadosAluno(idAluno)
                Dim dadosSituacao As InovarDal.DALMISI.SituacaoMatricula = listaSituacoes(row.Try("IDSituacao", 0))

                Dim designacaoNIvel As String = ""
                ' An id with no designation leaves the column empty instead of failing.
                If listaDadosAno.ContainsKey(idNivel) Then
                    designacaoNIvel = listaDadosAno(idNivel).Designacao
                End If
                Dim designacaoAno As String = ""
                If listaDadosAno.ContainsKey(IDAnoNaTurma) Then
                    designacaoAno = listaDadosAno(IDAnoNaTurma).Designacao
                End If

                ' When the class has the Uneca level set, every row shows "--" as its year,
                ' whatever the lookup found.
                If listaTodosAsAnos(NivelEnsino.Uneca) Then
                    designacaoAno = "--"
                End If

                Dim repetente As String = ""
                ' Makes one service call per enrolment, so a larger class means more calls.
                If m.VerificaSeAlunoERepetente(idAluno, idNivel, anoLectivo) Then
                    repetente = "X"
                End If

                Dim idade As Integer = servicoUtil.CalculaIdade(dadosAluno.Pk_IdentAluno, diaContagemDN, anoLectivo, idNivel)
                Dim nomeAluno As String = dadosAluno.Nome
                If nomeAbreviado Then
                    nomeAluno = servicoUtil.ReduzNomeEColocaPriLetraMaiuscula(dadosAluno.Nome)
                End If

                ' The order number within the class is the default. The configuration can replace
                ' it with the process number, and that value is what a sort by "NumMatricula" then
                ' uses.
                Dim numeroNaPauta As Integer = row.Try("NumeroOrdem", 0)
                If config.NumeroNaPautaProcesso Then
                    numeroNaPauta = dadosAluno.NumeroProcesso
                End If

                Dim emr As String = ""
                Dim plnm As String = ""
                If comEMR Then
                    ' Marks "X" only when this enrolment id appears in the list fetched for the
                    ' class.
                    emr = If(listIDMatriculasEMR.Any(Function(x) x = pkMatricula), "X", "")
                End If
                If comPLNM Then
                    ' No PLNM line, or no parameter for it, leaves the column empty. A parameter
                    ' that is blank shows "X", and any other parameter shows its own text.
                    Dim idLinhaMatricula = listaPLNM.Try(pkMatricula, 0)
                    If idLinhaMatricula <> 0 Then
                        Dim paramMega = listParamentrosMega.FirstOrDefault(Function(x) x.IdLinhaMatricula = idLinhaMatricula)
                        If paramMega IsNot Nothing Then
                            plnm = If(String.IsNullOrWhiteSpace(paramMega.Parametro), "X", paramMega.Parametro)
                        End If
                    End If
                End If
                ' The values follow CriarDT's column order. NEE becomes "X" when it holds true and
                ' "--" otherwise, and a null NEE from ISNULL reads as 0.
                dt.Rows.Add(numeroNaPauta, nomeAluno, idade, dadosAluno.Nascimento.To_ddmmyyyy_ZeroPadded, designacaoAno, designacaoNIvel, dadosSituacao.Abreviatura, repetente,
                            row.Try("ASE"),
                            If(servicoUtil.TryGetValue(Of Boolean)(row("NEE"), False), "X", "--"),
                            emr, plnm, dadosAluno.NumeroProcesso, dadosAluno.Pk_IdentAluno, row.Try("PK_Matricula", 0))

            Next
            dt.AcceptChanges()

            If ordenar Then
                ' With ordemProcesso the table is sorted by process number. Otherwise it is sorted
                ' by NumMatricula, which holds whichever number the configuration chose above.
                Return GLOBAL_.UtilService.SortDT(Of Integer)(dt, If(ordemProcesso, "NumProcesso", "NumMatricula"), True)
            Else
                Return dt
            End If

        End Function

    End Class
End Namespace
