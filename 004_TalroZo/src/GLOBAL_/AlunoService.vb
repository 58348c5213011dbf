' Looks up student data across the identity, enrolment and image databases and shapes it into
' dictionaries, DTO lists and DataTables for class rosters, photo listings and student searches.
' Student ids come either from enrolments (Matricula, joined to Turma to filter by school year) or
' straight from the identity table, and are then used to fetch process numbers, names and image
' ids. The search methods turn a text, a number or a list of process numbers into student ids and
' all hand those ids to FillListaAlunosProcura to build the result DTOs. The DataTable methods
' wrap the list methods, adding a "Com Foto"/"Sem Foto" label based on whether the image id is
' non-zero.
Imports i9.Services
Imports TalroZo.DALDTOs
Imports InovarDal
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMAGENS
Imports InovarDal.DALPROFISSIONAL
Imports InovarDal.DALENSINOBASICO
Imports System.Data.SqlClient
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports SubSonic
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.EnsinoBasico.TempoLetivoService

Namespace GLOBAL_

    Partial Public Class AlunoService
        Private Shared lockObj As New Object()
        Private Shared _DTDadosEEParaPesquisa As New DataTable

        ''' <summary>
        ''' Scalar query on the identity database reading the Nome column of the student whose
        ''' primary key is idAluno.
        ''' </summary>
        Public Shared Function GetNomeAluno(idAluno As Integer) As String
            Return DALIDENT.DB.Select(IdentAluno.Columns.Nome).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(idAluno).ExecuteScalar(Of String)
        End Function

        Public Function GetProcessosAlunos(LpksAlunos As List(Of Integer)) As Dictionary(Of Integer, Integer)
            ' Returning early on an empty list avoids building an empty IN clause.
            If LpksAlunos.Count = 0 Then Return New Dictionary(Of Integer, Integer)

            Dim query As String

            query = "SELECT " & IdentAluno.Columns.Pk_IdentAluno & ", " & IdentAluno.Columns.NumeroProcesso & " "
            query += "FROM " & DALIDENT.Tables.IdentAluno & " "
            ' The IN list text comes from UtilService.BuildIN and is concatenated into the query
            ' string.
            query += "WHERE (" & IdentAluno.Columns.Pk_IdentAluno & " IN " & UtilService.BuildIN(LpksAlunos, "") & ")"

            ' Runs the raw query on the identity connection with no parameters and maps each row
            ' to student primary key → process number.
            Return Global.MilaLia.Core.SQL.Q(Global.InovarDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, query, Global.MilaLia.Core.SQL.EmptyParam).ToDictionary(Of Integer, Integer)(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso)

        End Function

        ''' <summary>
        ''' Needs two loads: the enrolment gives Fk_Aluno, and the student record loaded from that
        ''' key gives the process number.
        ''' </summary>
        Public Shared Function DaNumeroProcessoPelaMatricula(idMatricula As Integer) As Integer
            Dim MatriculaAtual As New Matricula(idMatricula)
            Dim AlunoPK As Integer = MatriculaAtual.Fk_Aluno
            Dim AlunoAtual As New IdentAluno(AlunoPK)
            Return AlunoAtual.NumeroProcesso
        End Function

        ''' <summary>
        ''' Only the enrolment is loaded; its student foreign key is returned as is.
        ''' </summary>
        Public Shared Function DaIDAlunoPelaMatricula(idMatricula As Integer) As Integer
            Dim MatriculaAtual As New Matricula(idMatricula)
            Return MatriculaAtual.Fk_Aluno
        End Function

        Public Shared Function DAAlunosDaTurma(idTurma As Integer) As Dictionary(Of Integer, String)
            Dim ret As New Dictionary(Of Integer, String)

            ' A student with several enrolments in the same class appears once, because the ids
            ' are made distinct.
            Dim lsAlunos As List(Of Integer) = DALENSINOBASICO.DB.Select.From(Matricula.Schema).Where(Matricula.Columns.Fk_Turma).IsEqualTo(idTurma).ExecuteDataSet.Tables(0).Distinct(Matricula.Columns.Fk_Aluno)
            ' A class with no enrolments returns an empty dictionary before any identity query
            ' runs.
            If lsAlunos.Count = 0 Then Return ret

            Dim dt As DataTable = DALIDENT.DB.Select(IdentAluno.Columns.NumeroProcesso, IdentAluno.Columns.Nome).From(IdentAluno.Schema).Where(IdentAluno.Columns.Pk_IdentAluno).In(lsAlunos).ExecuteDataSet.Tables(0)

            For Each dr As DataRow In dt.Rows
                ' Keyed by process number, not primary key; a missing number becomes 0, and a
                ' later row with the same key overwrites the earlier one.
                ret(dr.Try(IdentAluno.Columns.NumeroProcesso, 0)) = dr.Try(IdentAluno.Columns.Nome, "")
            Next
            Return ret
        End Function

        ''' <summary>
        ''' Marked obsolete with error set to True, so any code that calls it fails to compile.
        ''' </summary>
        <Obsolete("Usar a função DaListaAlunosComSemFotos que não traz a foto", True)>
        Public Function DaListaAlunosFotos(Processo As Integer, Letra As String, IDEscola As Integer, anoLectivo As Integer) As List(Of DTOFotosAlunos)
            Dim dsAluno As New DataSet
            Dim lsFoto As New List(Of DTOFotosAlunos)
            Dim Work As New UtilService
            ' A non-zero Processo searches by exact number within the school, and Letra and
            ' anoLectivo are ignored.
            If Processo <> 0 Then
                dsAluno = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso, IdentAluno.Columns.Nome).From(IdentAluno.Schema).Where(IdentAluno.Columns.NumeroProcesso).IsEqualTo(Processo).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(IdentAluno.Columns.Nome).ExecuteDataSet
            Else
                Dim lsAlunos As New List(Of Integer)
                ' With a positive year, only students enrolled in a class of that year are kept.
                If anoLectivo > 0 Then
                    lsAlunos = DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno & " Fk_Aluno").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0).Distinct(Of Integer)("Fk_Aluno")
                End If
                ' Letra is passed straight to LIKE, so the caller supplies any wildcard
                ' characters.
                Dim qs As SqlQuery = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso, IdentAluno.Columns.Nome).From(IdentAluno.Schema).Where(IdentAluno.Columns.Nome).Like(Letra).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola)
                If anoLectivo > 0 Then qs.And(IdentAluno.Columns.Pk_IdentAluno).In(lsAlunos)
                dsAluno = qs.OrderAsc(IdentAluno.Columns.Nome).ExecuteDataSet
            End If
            For Each row As DataRow In dsAluno.Tables(0).Rows
                ' Runs one image query per student row and converts the stored bytes into an
                ' image.
                Dim ImagemAtual As New Imagem(Imagem.Fk_AlunoColumn.ColumnName, row("PK_IdentAluno"))
                lsFoto.Add(New DTOFotosAlunos(CInt(row("PK_IdentAluno")), CInt(row("NumeroProcesso")), row.Try("Nome", ""), row.Try("Nome", ""), Work.ConvertByteArrayToImage(ImagemAtual.ImagemX), ImagemAtual.Pk_Imagem))
            Next
            Return lsFoto
        End Function

        ''' <summary>
        ''' Also obsolete with error set to True; it only reshapes the output of DaListaAlunosFotos.
        ''' </summary>
        <Obsolete("Usar a função DaListaAlunosComSemFotosDataTable que não traz a foto", True)>
        Public Function DaListaAlunosFotosDataTable(Processo As Integer, Letra As String, IDEscola As Integer, anoLectivo As Integer) As DataTable

            Dim dtDadosReporting As New DataTable

            dtDadosReporting.Columns.Add("PK_Aluno", GetType(Integer))
            dtDadosReporting.Columns.Add("Processo", GetType(Integer))
            dtDadosReporting.Columns.Add("Nome", GetType(String))
            dtDadosReporting.Columns.Add("NomeAluno", GetType(String))
            dtDadosReporting.Columns.Add("Foto", GetType(Drawing.Image))
            dtDadosReporting.Columns.Add("PK_Imagem", GetType(Integer))
            dtDadosReporting.Columns.Add("TemFoto", GetType(String))

            dtDadosReporting.AcceptChanges()
            Dim lisAFs As List(Of DTOFotosAlunos) = DaListaAlunosFotos(Processo, Letra, IDEscola, anoLectivo)
            For Each s As DTOFotosAlunos In lisAFs
                Dim SemFoto As String = "Sem Foto"
                ' The photo label comes from the image id alone: a non-zero PK_Imagem means "Com
                ' Foto".
                If s.PK_Imagem <> 0 Then SemFoto = "Com Foto"
                dtDadosReporting.Rows.Add(s.PK_Aluno, s.Processo, s.Nome, s.NomeAluno, s.Foto, s.PK_Imagem, SemFoto)
            Next

            Return dtDadosReporting

        End Function

        ''' <summary>
        ''' Same filters as DaListaAlunosFotos, but photo bytes are never loaded: Foto is Nothing,
        ''' and image ids are fetched in one batched lookup.
        ''' </summary>
        Public Function DaListaAlunosComSemFotos(Processo As Integer, Letra As String, IDEscola As Integer, anoLectivo As Integer) As List(Of DTOFotosAlunos)
            Dim dsAluno As New DataSet
            Dim Work As New UtilService

            If Processo <> 0 Then
                dsAluno = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso, IdentAluno.Columns.Nome).From(IdentAluno.Schema).Where(IdentAluno.Columns.NumeroProcesso).IsEqualTo(Processo).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(IdentAluno.Columns.Nome).ExecuteDataSet
            Else
                Dim lsAlunos As New List(Of Integer)
                If anoLectivo > 0 Then
                    lsAlunos = DALENSINOBASICO.DB.Select(Matricula.Columns.Fk_Aluno & " Fk_Aluno").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteDataSet.Tables(0).Distinct(Of Integer)("Fk_Aluno")
                    ' If no one is enrolled in that year, an empty list is returned instead of
                    ' running the name query with an empty IN.
                    If lsAlunos.Count = 0 Then Return New List(Of DTOFotosAlunos)
                End If
                Dim qs As SqlQuery = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno, IdentAluno.Columns.NumeroProcesso, IdentAluno.Columns.Nome).From(IdentAluno.Schema).Where(IdentAluno.Columns.Nome).Like(Letra).And(IdentAluno.Columns.Fk_Escola).IsEqualTo(IDEscola)
                If anoLectivo > 0 Then qs.And(IdentAluno.Columns.Pk_IdentAluno).In(lsAlunos)
                dsAluno = qs.OrderAsc(IdentAluno.Columns.Nome).ExecuteDataSet
            End If
            ' Distinct primary keys let HashIdAlunoIdImagem resolve every image id in one pass
            ' instead of once per row.
            Dim ls As List(Of Integer) = dsAluno.Tables(0).Distinct(IdentAluno.Columns.Pk_IdentAluno).ToList
            Dim HashAlunoIdFoto As Dictionary(Of Integer, Integer) = HashIdAlunoIdImagem(ls)

            Dim lsFoto As New List(Of DTOFotosAlunos)
            For Each row As DataRow In dsAluno.Tables(0).Rows
                Dim paluno As Integer = row.Try(IdentAluno.Columns.Pk_IdentAluno, 0)
                ' A student with no image gets 0, which later produces the "Sem Foto" label.
                Dim idImagem As Integer = HashAlunoIdFoto.Try(paluno, 0)
                ' The name fills both the Nome and NomeAluno fields of the DTO.
                lsFoto.Add(New DTOFotosAlunos(paluno, row.Try("NumeroProcesso", 0), row.Try("Nome", ""), row.Try("Nome", ""), Nothing, idImagem))
            Next

            Return lsFoto
        End Function
        ''' <summary>
        ''' Same columns as the obsolete DataTable version except Foto, since no image data is
        ''' loaded.
        ''' </summary>
        Public Function DaListaAlunosComSemFotosDataTable(Processo As Integer, Letra As String, IDEscola As Integer, anoLectivo As Integer) As DataTable
            Dim dtDadosReporting As New DataTable

            dtDadosReporting.Columns.Add("PK_Aluno", GetType(Integer))
            dtDadosReporting.Columns.Add("Processo", GetType(Integer))
            dtDadosReporting.Columns.Add("Nome", GetType(String))
            dtDadosReporting.Columns.Add("NomeAluno", GetType(String))
            dtDadosReporting.Columns.Add("PK_Imagem", GetType(Integer))
            dtDadosReporting.Columns.Add("TemFoto", GetType(String))

            dtDadosReporting.AcceptChanges()
            Dim lisAFs As List(Of DTOFotosAlunos) = DaListaAlunosComSemFotos(Processo, Letra, IDEscola, anoLectivo)
            For Each s As DTOFotosAlunos In lisAFs
                Dim SemFoto As String = "Sem Foto"
                ' For example, PK_Imagem 57 gives "Com Foto" and 0 gives "Sem Foto".
                If s.PK_Imagem <> 0 Then SemFoto = "Com Foto"
                dtDadosReporting.Rows.Add(s.PK_Aluno, s.Processo, s.Nome, s.NomeAluno, s.PK_Imagem, SemFoto)
            Next

            Return dtDadosReporting


        End Function

        Public Function HashIdAlunoIdImagem(idsAlunos As List(Of Integer)) As Dictionary(Of Integer, Integer)
            'objetivo é para cada idAluno buscar o idImagem
            Dim ret As New Dictionary(Of Integer, Integer)
            ' A null or empty id list returns an empty dictionary without querying.
            If idsAlunos Is Nothing OrElse Not idsAlunos.Any Then Return ret

            ' The ids go through GetSplittedList with size 2000, and each resulting sublist gets
            ' its own IN query on the image database.
            For Each ls As List(Of Integer) In New UtilService().GetSplittedList(idsAlunos, 2000)
                Dim dt As DataTable = DALIMAGENS.DB.Select(Imagem.Columns.Fk_Aluno, Imagem.Columns.Pk_Imagem).From(Imagem.Schema).Where(Imagem.Columns.Fk_Aluno).In(ls).ExecuteDataSet.Tables(0)

                For Each dr As DataRow In dt.Rows
                    ' If a student has several images, the last row read sets the value.
                    ret(dr.Try(Imagem.Columns.Fk_Aluno, 0)) = dr.Try(Imagem.Columns.Pk_Imagem, 0)
                Next
            Next
            Return ret

        End Function

        ''' <summary>
        ''' Resolves the search text to a list of student ids in one of three ways, then builds the
        ''' DTOs through FillListaAlunosProcura.
        ''' </summary>
        Public Function DaListaAlunosProcura(pkEscola As Integer, todosNiveisEnsino As Boolean, procura As String, anoLectivo As Integer, procuraNoAgregado As Boolean, inicioAnoLectivo As DateTime, fimAnoLectivo As DateTime, temEFA As Boolean, temProfissional As Boolean, temRecorrente As Boolean, nomeTurmaComTipoEnsino as Boolean) As List(Of DTOProcuraAlunos)

            Dim lConsult As New List(Of DTOProcuraAlunos)
            Dim servicoUtil As New UtilService
            Dim lsAlunos As New List(Of Integer)
            Dim servicoEntidade As New Entidade

            ' Despite its name, temLetra is True when the trimmed text is an integer; temNumero
            ' holds that integer.
            Dim temLetra As Boolean = Trim(procura).IsInteger
            Dim temNumero As Integer = servicoUtil.CInteger(procura)
            '*** TEM NUMERO
            If temLetra AndAlso Not temNumero = Nothing Then 'Só aqui que entra em Procura por numero
                ' Only numeric, non-zero text searches by number; for example, "0" gives temNumero
                ' 0 and falls through to the text branch.
                lsAlunos = servicoEntidade.DaDataTableListaPK_AlunosFiltroNumero(temNumero, pkEscola, procuraNoAgregado, temProfissional, temRecorrente)
            Else
                '*** TEM LETRA
                If todosNiveisEnsino Then
                    ' When every education level is searched, Entidade filters the text directly
                    ' into student ids.
                    lsAlunos = servicoEntidade.DaDataSetListaPK_AlunosFiltroTexto(procura, pkEscola, procuraNoAgregado, temProfissional, temRecorrente)
                Else
                    Dim joins As String = Nothing
                    ' Otherwise Entidade builds a WHERE fragment from the text, and that fragment
                    ' plus joins go to DaListaAlunosSistemaEnsino to apply the school-year and
                    ' subsystem limits.
                    Dim wheree As String = servicoEntidade.DaQueryListaPK_AlunosFiltroTexto(procura, pkEscola, procuraNoAgregado, temProfissional, temRecorrente, joins)
                    lsAlunos = DaListaAlunosSistemaEnsino(wheree, anoLectivo, inicioAnoLectivo, fimAnoLectivo, temEFA, temProfissional, temRecorrente, joins)
                End If
            End If

            ' All three branches end in the same DTO builder, which also receives the original
            ' search text and flags.
            Return FillListaAlunosProcura(lsAlunos, pkEscola, procura, anoLectivo, procuraNoAgregado, inicioAnoLectivo, fimAnoLectivo, temEFA, temProfissional, temRecorrente, todosNiveisEnsino, nomeTurmaComTipoEnsino)
        End Function

        Public Function DaAlunoProcuraPorProcesso(pkEscola As Integer, processo As Integer, anoLectivo As Integer,
                                            inicioAnoLectivo As DateTime, fimAnoLectivo As DateTime, temEFA As Boolean, temProfissional As Boolean, temRecorrente As Boolean, nomeTurmaComTipoEnsino As Boolean) As DTOProcuraAlunos

            ' The process number lookup is not limited to pkEscola; the school is only passed on
            ' to the DTO builder.
            Dim idAluno As Integer = DALIDENT.DB.Select(IdentAluno.Columns.Pk_IdentAluno).
                From(IdentAluno.Schema).
                Where(IdentAluno.Columns.NumeroProcesso).IsEqualTo(processo).
                ExecuteScalar(Of Integer)

            ' For an Integer, Nothing equals 0, so no match (or a primary key of 0) returns
            ' Nothing.
            If idAluno = Nothing Then Return Nothing

            Dim lItems = FillListaAlunosProcura(New List(Of Integer) From {idAluno}, pkEscola, processo.ToString, anoLectivo, False, inicioAnoLectivo, fimAnoLectivo, temEFA, temProfissional, temRecorrente, False, nomeTurmaComTipoEnsino)
            Return lItems.FirstOrDefault

        End Function



        ''' <summary>
        ''' Convenience overload that gets the year's start and end dates from AnoLectivoService,
        ''' fixes the school at 1 and reads the subsystem flags from SubSistema.
        ''' </summary>
        Public Function DaAlunosProcuraPorProcessos(processos As List(Of Integer), anoLetivo As Integer) As List(Of DTOProcuraAlunos)

            Dim servicoAnoLectivo As New TalroZo.EnsinoBasico.AnoLectivoService
            Dim dates As TalroZo.EnsinoBasico.AnoLectivoService.AnoLectivoComLimites = servicoAnoLectivo.DaDatasLimitesDoAnoLectivo(anoLetivo, Nothing)

            Return DaAlunosProcuraPorProcessos(1, processos, anoLetivo, dates.Inicio, dates.Termo, SubSistema.TemEfa, SubSistema.TemProfissional(False), SubSistema.TemRecorrente)
        End Function

        ''' <summary>
        ''' Searches by name with the same defaults, across all education levels and with the class
        ''' name including the education type.
        ''' </summary>
        Public Function DaAlunosProcuraPorNome(texto As String, anoLetivo As Integer) As List(Of DTOProcuraAlunos)

            Dim servicoAnoLectivo As New TalroZo.EnsinoBasico.AnoLectivoService
            Dim dates As TalroZo.EnsinoBasico.AnoLectivoService.AnoLectivoComLimites = servicoAnoLectivo.DaDatasLimitesDoAnoLectivo(anoLetivo, Nothing)

            Dim lista = DaListaAlunosProcura(1, True, texto, anoLetivo, False,
                                             dates.Inicio, dates.Termo, SubSistema.TemEfa, SubSistema.TemProfissional(False), SubSistema.TemRecorrente, True)
            Return lista
        End Function

        Public Function DaAlunosProcuraPorProcessos(pkEscola As Integer, processos As List(Of Integer), anoLectivo As Integer,
                                               inicioAnoLectivo As DateTime, fimAnoLectivo As DateTime, temEFA As Boolean, temProfissional As Boolean, temRecorrente As Boolean) As List(Of DTOProcuraAlunos)

            ' A null or empty list returns an empty result without querying.
            If processos Is Nothing OrElse Not processos.Any Then Return New List(Of DTOProcuraAlunos)

            ' The "Distinct" prefix keeps each student id once even when process numbers repeat.
            Dim lsIdsAlunos = DALIDENT.DB.Select("Distinct " & IdentAluno.Columns.Pk_IdentAluno).
                From(IdentAluno.Schema).
                Where(IdentAluno.Columns.NumeroProcesso).In(processos).
                    ExecuteDataSet.Tables(0).ColumnAsList(Of Integer)

            ' An empty search text is passed because the ids are already resolved; the class name
            ' always includes the education type here.
            Return FillListaAlunosProcura(lsIdsAlunos, pkEscola, "", anoLectivo, False, inicioAnoLectivo, fimAnoLectivo, temEFA, temProfissional, temRecorrente, False, True)

        End Function


    End Class

End Namespace
