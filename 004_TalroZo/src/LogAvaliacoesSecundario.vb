' Records grade snapshots for secondary-school enrolments as JSON logs and reads them back as flat
' structures. On the write side, the RegistaDiferencasAvaliacoes overloads load the grade rows and
' their secondary rows for the submitted ids, map them to Avaliacao, and save them under a GUID
' log type. RegistaDiferencasAvaliacoesSemestres also saves the student's V3 evaluations for
' non-intercalar periods. On the read side, GetLog and GetLogSemestres load entries by those same
' keys and split the stored "user//ip" author. Each key links one writer to its reader, so
' changing a key orphans every entry already saved.
Imports ServiceStack.Text
Imports ServiceStack
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DataAcessFactorys
Imports MilaLia.Core
Imports MilaLia.Core.Shared
Imports MilaLia.Avaliacoes
Imports MilaLia.Avaliacoes.V3

Public Class LogAvaliacoesSecundario

    ''' <summary>
    ''' Log type for the first overload, written to LogPermanenteFactory and read back by GetLog.
    ''' </summary>
    Private Const GuidKey As String = "C5761B2B-CBBE-475A-855B-0262E5F46930"
    ''' <summary>
    ''' Log type for the full V3 evaluation lists that RegistaDiferencasAvaliacoesSemestres writes;
    ''' only GetLogSemestres reads it.
    ''' </summary>
    Private Const GuidKeySemestre As String = "A535378D-4DF0-4393-B2A1-202794572A22"
    ''' <summary>
    ''' Log type for Avaliacao-format snapshots from the Semestres overload; GetLog merges these
    ''' with the GuidKey entries.
    ''' </summary>
    Private Const GuidKeySemestreNosPeriodos As String = "AB913425-90A5-4B6F-89A8-980B3C438032"

#Region "Estrutura a serializar (É uma imposição do Json a gerar)"

    ''' <summary>
    ''' One saved snapshot as GetLog returns it; CreatedBy and IP come from splitting the stored
    ''' "user//ip" value.
    ''' </summary>
    Public Class LogAvaliacao
        Public Property Avaliacoes As List(Of Avaliacao)
        Public Property CreatedBy As String
        Public Property CreatedOn As Date
        Public Property IP As String
    End Class

    ''' <summary>
    ''' One grade row: period grades and alineas come from LinhaMatriculaNota (IdLM), and CIF/CF/CFD
    ''' come from its secondary row (IdLMN).
    ''' </summary>
    Public Class Avaliacao
        Public Property IdMatricula As Integer
        Public Property IdDisciplina As Integer
        Public Property IdGrupo As Integer
        Public Property IdTipo As Integer
        Public Property Disciplina As String
        Public Property IdLM As Integer
        Public Property IdLMN As Integer
        Public Property Nota1P As String
        Public Property Nota2P As String
        Public Property Nota3P As String
        Public Property IdAlinea1P As String
        Public Property IdAlinea2P As String
        Public Property IdAlinea3P As String
        Public Property NotaCIF As String
        Public Property NotaCF As String
        Public Property NotaCFD As String
        Public Property CreatedByLM As String
        Public Property CreatedByLMN As String
        Public Property ModifiedByLM As String
        Public Property ModifiedByLMN As String
        Public Property CreatedOnLM As String
        Public Property CreatedOnLMN As String
        Public Property ModifiedOnLM As String
        Public Property ModifiedOnLMN As String
    End Class

    ''' <summary>
    ''' One GuidKeySemestre snapshot as GetLogSemestres returns it.
    ''' </summary>
    Public Class LogAvaliacaoSemestres
        Public Property Avaliacoes As List(Of AvaliacaoSemestres)
        Public Property CreatedBy As String
        Public Property CreatedOn As Date
        Public Property IP As String
    End Class

    ''' <summary>
    ''' A flattened V3 evaluation in which the string ids become integers, with 0 for any id that is
    ''' not numeric.
    ''' </summary>
    Public Class AvaliacaoSemestres
        Public Property IdAluno As Integer
        Public Property IdTurma As Integer
        Public Property IdMatricula As Integer
        Public Property IdDisciplina As Integer
        Public Property IdMomento As Integer
        Public Property NotaDescricao As String
        Public Property NotaFantasia As String
        ''' <summary>
        ''' Stays Nothing when the source has no grade text; see GetLogSemestres.
        ''' </summary>
        Public Property NotaPositiva As Boolean?
        Public Property NotaValor As String
        Public Property Data As Date?
    End Class

#End Region

    ''' <summary>
    ''' lRegistos must not be empty, because First throws. The enrolment id comes from the first
    ''' record's line and is used for every row, so all records should share one enrolment. Unlike
    ''' the Semestres overload, this one saves even when no rows are found.
    ''' </summary>
    Public Shared Sub RegistaDiferencasAvaliacoes(lRegistos As List(Of RegistoDeAvaliacao), user As String, ip As String)
        Dim lm As New LinhaMatricula(lRegistos.First.IDLinhaMatricula)
        ' One IN query by the submitted ids. Ids with no row yield nothing, so the output has one
        ' Avaliacao per existing row, not per record.
        Dim lmn As LinhaMatriculaNotaCollection = (New LinhaMatriculaNotaCollection).Where(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, Comparison.In, lRegistos.Select(Function(x) x.IDLinhaMatriculaNota).ToList).Load()
        ' The secondary rows are loaded in one query by the same ids and matched in memory below.
        Dim lmns As List(Of LinhaMatriculaNotasSecundario) = (New LinhaMatriculaNotasSecundarioCollection).Where(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, Comparison.In, lRegistos.Select(Function(x) x.IDLinhaMatriculaNota).ToList).Load.GetList()
        Dim lAvaliacoes As New List(Of Avaliacao)
        For Each r In lmn
            ' If several records share an id, only the first is used. A match always exists
            ' because the rows were loaded by these ids.
            Dim oRDA = lRegistos.FirstOrDefault(Function(x) x.IDLinhaMatriculaNota = r.Pk_LinhaMatriculaNota)
            Dim nr As New Avaliacao()
            nr.IdMatricula = lm.Fk_Matricula
            nr.IdDisciplina = oRDA.IDDisciplina
            nr.IdGrupo = oRDA.IDGrupo
            nr.IdTipo = oRDA.IDTipo
            nr.Disciplina = oRDA.Disciplina
            nr.IdLM = r.Pk_LinhaMatriculaNota
            nr.Nota1P = r.Nota1P
            nr.Nota2P = r.Nota2P
            nr.Nota3P = r.Nota3P
            nr.IdAlinea1P = r.Fk_Alinea1Periodo
            nr.IdAlinea2P = r.Fk_Alinea2Periodo
            nr.IdAlinea3P = r.Fk_Alinea3Periodo

            ' Usually zero or one secondary row. With none, IdLMN stays 0 and the CIF/CF/CFD
            ' grades stay Nothing.
            Dim oLinhaCif = lmns.FindAll(Function(x) x.Fk_LinhaMatriculaNotas = r.Pk_LinhaMatriculaNota)

            ' With several secondary rows, each overwrites the previous, so the last one wins.
            For Each lc In oLinhaCif
                nr.IdLMN = lc.Pk_LinhaMatriculaNotasSecundario
                nr.NotaCIF = lc.Nota_Cif
                nr.NotaCF = lc.NotaCF
                nr.NotaCFD = lc.Nota_Cfd
            Next
            lAvaliacoes.Add(nr)
        Next

        ' Author is stored as "user//ip", the format GetUserIpFromCreatedBy splits when reading.
        LogPermanenteFactory.Save(user & "//" & ip, lAvaliacoes.ToJson, GuidKey)
    End Sub

    ''' <summary>
    ''' Same mapping for Semestres records. It differs only in saving through
    ''' LogAvaliacoesSecundarioFactory under GuidKeySemestreNosPeriodos, and it skips the save when
    ''' nothing was found.
    ''' </summary>
    Public Shared Sub RegistaDiferencasAvaliacoes(lRegistos As List(Of Semestres.RegistoDeAvaliacao), user As String, ip As String)
        Dim lm As New LinhaMatricula(lRegistos.First.IDLinhaMatricula)
        Dim lmn As LinhaMatriculaNotaCollection = (New LinhaMatriculaNotaCollection).Where(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, Comparison.In, lRegistos.Select(Function(x) x.IDLinhaMatriculaNota).ToList).Load()
        Dim lmns As List(Of LinhaMatriculaNotasSecundario) = (New LinhaMatriculaNotasSecundarioCollection).Where(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, Comparison.In, lRegistos.Select(Function(x) x.IDLinhaMatriculaNota).ToList).Load.GetList()
        Dim lAvaliacoes As New List(Of Avaliacao)
        For Each r In lmn
            Dim oRDA = lRegistos.FirstOrDefault(Function(x) x.IDLinhaMatriculaNota = r.Pk_LinhaMatriculaNota)
            Dim nr As New Avaliacao()
            nr.IdMatricula = lm.Fk_Matricula
            nr.IdDisciplina = oRDA.IDDisciplina
            nr.IdGrupo = oRDA.IDGrupo
            nr.IdTipo = oRDA.IDTipo
            nr.Disciplina = oRDA.Disciplina
            nr.IdLM = r.Pk_LinhaMatriculaNota
            nr.Nota1P = r.Nota1P
            nr.Nota2P = r.Nota2P
            nr.Nota3P = r.Nota3P
            nr.IdAlinea1P = r.Fk_Alinea1Periodo
            nr.IdAlinea2P = r.Fk_Alinea2Periodo
            nr.IdAlinea3P = r.Fk_Alinea3Periodo

            Dim oLinhaCif = lmns.FindAll(Function(x) x.Fk_LinhaMatriculaNotas = r.Pk_LinhaMatriculaNota)

            For Each lc In oLinhaCif
                nr.IdLMN = lc.Pk_LinhaMatriculaNotasSecundario
                nr.NotaCIF = lc.Nota_Cif
                nr.NotaCF = lc.NotaCF
                nr.NotaCFD = lc.Nota_Cfd
            Next
            lAvaliacoes.Add(nr)
        Next

        If lAvaliacoes.Any Then
            LogAvaliacoesSecundarioFactory.Save(user & "//" & ip, lAvaliacoes.ToJson, GuidKeySemestreNosPeriodos)
        End If
    End Sub

    ''' <summary>
    ''' Saves two snapshots in order: first the Avaliacao-format rows, then every V3 evaluation of
    ''' this student in this class for the non-intercalar periods. The same first-record
    ''' precondition applies.
    ''' </summary>
    Public Shared Sub RegistaDiferencasAvaliacoesSemestres(lRegistos As List(Of Semestres.RegistoDeAvaliacao), idTurma As Integer, idAluno As Integer, user As String, ip As String)

        RegistaDiferencasAvaliacoes(lRegistos, user, ip)

        'Registar Tudo
        Dim lm As New LinhaMatricula(lRegistos.First.IDLinhaMatricula)

        'Obter apenas as dos momentos sem alinea
        Dim configTurma = DadosExtraTurmaFactory.GetService(AppItem.Semestres).Get(Of DataStructRegular.ConfigTurmaAvaliacaoSemestres)(idTurma)
        ' Intercalar moments are excluded, and the rest are ordered by Inicio so the moment ids go
        ' to the API chronologically.
        Dim lPeriodosSemAlinea = (From p In configTurma.Periodos Where p.Intercalar = False Select p).OrderBy(Function(m) m.Inicio)

        ' Only plain and alinea evaluations are requested, by their enum names.
        Dim tipos = {Semestres.TiposDeAvaliacaoAPI.Avaliacao.ToString, Semestres.TiposDeAvaliacaoAPI.AvaliacaoAlinea.ToString}

        Dim avaliacaoService = New MilaLia.Avaliacoes.V3.API(EnsinoBasico.UtilService.BuildBySubSonic("", "", 255), AppItem.Semestres)
        ' Ids are passed as strings, as the V3 API expects.
        Dim lAvaliacoes As List(Of MilaLia.Avaliacoes.V3.Avaliacao) = avaliacaoService.ListarAvaliacoesDoAlunoTurmaMomentosAtividades(CStr(idTurma), CStr(idAluno), (From p In lPeriodosSemAlinea Select CStr(p.Id)), tipos).ToList()

        'Filtra pela matricula do aluno (para o caso de haver aluno com 2 matriculas)
        Dim lAvaliacoesFiltradas = (From p In lAvaliacoes Where String.IsNullOrWhiteSpace(p.Matricula) OrElse p.Matricula = lm.Fk_Matricula.ToString()).ToList

        ' The filter keeps evaluations with a blank Matricula or one equal to this line's
        ' enrolment. If none remain, nothing is saved.
        If lAvaliacoesFiltradas.Any Then
            LogAvaliacoesSecundarioFactory.Save(user & "//" & ip, lAvaliacoesFiltradas.ToJson, GuidKeySemestre)
        End If
    End Sub

    Private Shared Function GetUserIpFromCreatedBy(value As String) As Tuple(Of String, String)
        If String.IsNullOrWhiteSpace(value) Then
            Return Tuple.Create("", "")
        Else
            If Not value.Contains("//") Then
                Return Tuple.Create(value, "")
            Else
                Dim lista = Split(value, "//")
                Return Tuple.Create(lista(0), lista(1))
            End If
        End If

    End Function

    ''' <summary>
    ''' Appends one entry per non-blank JSON value. If deserialization yields Nothing, the entry is
    ''' still added with Avaliacoes set to Nothing.
    ''' </summary>
    Private Shared Sub FromJsonAndAddToList(list As List(Of LogAvaliacao), json As String, createdBy As String, createdOn As Date)
        If String.IsNullOrWhiteSpace(json) Then Exit Sub
        'createdBy deve estar no formato USER//IP
        Dim dadosCB = GetUserIpFromCreatedBy(createdBy)
        Dim oRegisto As New LogAvaliacao With {.CreatedBy = dadosCB.Item1, .CreatedOn = createdOn, .IP = dadosCB.Item2}
        oRegisto.Avaliacoes = json.FromJson(Of List(Of Avaliacao))()
        list.Add(oRegisto)
    End Sub

    ''' <summary>
    ''' Permanent-log entries come first, then the secondary-log ones. CreatedOn.Value throws if any
    ''' entry has no date.
    ''' </summary>
    Public Shared Function GetLog() As List(Of LogAvaliacao)
        Dim lNotasSemestre As New List(Of LogAvaliacao)

        LogPermanenteFactory.GetAll(GuidKey).ForEach(Sub(x) FromJsonAndAddToList(lNotasSemestre, x.LogValue, x.CreatedBy, x.CreatedOn.Value))
        Dim lLogsSecundario = LogAvaliacoesSecundarioFactory.GetAll(New List(Of String) From {GuidKeySemestreNosPeriodos})
        ' Filters again by TipoLog so that only GuidKeySemestreNosPeriodos entries are parsed,
        ' whatever GetAll returns.
        lLogsSecundario.FindAll(Function(x) x.TipoLog = GuidKeySemestreNosPeriodos).ForEach(Sub(x) FromJsonAndAddToList(lNotasSemestre, x.LogValue, x.CreatedBy, x.CreatedOn.Value))

        Return lNotasSemestre
    End Function

    ''' <summary>
    ''' Rebuilds each GuidKeySemestre snapshot from its stored V3 JSON into AvaliacaoSemestres rows.
    ''' Entries that are blank or fail to deserialize are skipped.
    ''' </summary>
    Public Shared Function GetLogSemestres() As List(Of LogAvaliacaoSemestres)
        Dim lNotasSemestre As New List(Of LogAvaliacaoSemestres)
        Dim lLogsSecundario = LogAvaliacoesSecundarioFactory.GetAll(New List(Of String) From {GuidKeySemestre})
        ' Returns an empty list, never Nothing.
        If lLogsSecundario Is Nothing OrElse Not lLogsSecundario.Any Then Return lNotasSemestre

        For Each logSec In lLogsSecundario

            If String.IsNullOrWhiteSpace(logSec.LogValue) Then
                Continue For
            End If

            ' The stored value is the V3 list saved by RegistaDiferencasAvaliacoesSemestres.
            Dim avaliacoes = logSec.LogValue.FromJson(Of List(Of MilaLia.Avaliacoes.V3.Avaliacao))()

            If avaliacoes Is Nothing Then
                Continue For
            End If


            'createdBy deve estar no formato USER//IP
            Dim oLogSemestres As New LogAvaliacaoSemestres
            oLogSemestres.CreatedOn = logSec.CreatedOn.Value
            Dim dadosCB = GetUserIpFromCreatedBy(logSec.CreatedBy)
            oLogSemestres.CreatedBy = dadosCB.Item1
            oLogSemestres.IP = dadosCB.Item2
            oLogSemestres.Avaliacoes = New List(Of AvaliacaoSemestres)

            For Each a In avaliacoes
                Dim oAvaliacaoSemestres As New AvaliacaoSemestres
                ' A numeric string converts, so "123" gives 123, while "" or "abc" gives 0.
                oAvaliacaoSemestres.IdAluno = If(IsNumeric(a.Aluno), CInt(a.Aluno), 0)
                oAvaliacaoSemestres.IdTurma = If(IsNumeric(a.Turma), CInt(a.Turma), 0)
                oAvaliacaoSemestres.IdMatricula = If(IsNumeric(a.Matricula), CInt(a.Matricula), 0)
                ' Disciplina holds a nested JSON DTODisciplina. If it cannot be read, IdDisciplina
                ' becomes 0.
                Dim disc = a.Disciplina.FromJson(Of Semestres.DTODisciplina)()
                oAvaliacaoSemestres.IdDisciplina = If(disc IsNot Nothing, disc.IdDisciplina, 0)
                oAvaliacaoSemestres.IdMomento = If(IsNumeric(a.Momento), CInt(a.Momento), 0)
                oAvaliacaoSemestres.NotaDescricao = a.NotaDescricao
                oAvaliacaoSemestres.NotaFantasia = a.NotaFantasia
                oAvaliacaoSemestres.NotaValor = a.NotaValor
                ' NotaPositiva is copied when there is a description or fantasia, or a NotaValor.
                ' When all three are blank it stays Nothing, which marks "no grade" as distinct
                ' from negative. With NotaValor "15" and blank text, it is copied.
                If Not (String.IsNullOrWhiteSpace(a.NotaDescricao) AndAlso String.IsNullOrWhiteSpace(a.NotaFantasia)) OrElse Not String.IsNullOrWhiteSpace(a.NotaValor) Then
                    oAvaliacaoSemestres.NotaPositiva = a.NotaPositiva
                End If

                oAvaliacaoSemestres.Data = a.Data
                oLogSemestres.Avaliacoes.Add(oAvaliacaoSemestres)
            Next
            ' Entries are added even when their list of evaluations is empty.
            lNotasSemestre.Add(oLogSemestres)
        Next

        Return lNotasSemestre
    End Function

End Class
