' Builds export records for students enrolled in a school year, and lists the grade levels and
' enrolments from which those students are chosen. ExportAlunos reads the chosen enrolments and
' looks up identity and parish data for all students at once. It then turns each row into padded
' fixed-width fields, applying identity-document rules with a fallback to an internal number.
' GetAnosDaEscola lists the levels that have enrolments in a year. GetMatriculasDoAno lists the
' enrolments of one level, giving Matricula rows whose idMatricula values are the same kind of
' enrolment id that ExportAlunos takes.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.EnsinoBasico
Imports InovarDal.DALIDENT
Imports InovarDal.DALMISI
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data

Public Class ProvasDeAfericaoService

    ''' <summary>
    ''' Returns one DTO per result row, sorted by name; nProcessoComoNumeroOrdem swaps the class
    ''' order number for the first 9 characters of the process number.
    ''' </summary>
    Public Function ExportAlunos(ByVal anoLectivo As Integer, ByVal lIdMatriculas As List(Of Integer), ByVal nProcessoComoNumeroOrdem As Boolean) As List(Of DALDTOs.DTOExportacaoAlunoENEB)
        Dim res As List(Of DALDTOs.DTOExportacaoAlunoENEB)
        Dim dtAlunos As New List(Of DALDTOs.DTOExportacaoAlunoENEB)
        ' The level and year are read through the column aliases given here; only anoLectivo is a
        ' parameter, while the enrolment ids are written into the IN list by BuildIN, and DISTINCT
        ' still gives a student one row per distinct class and number.
        Dim query As String = DALENSINOBASICO.DB.Select("DISTINCT " & DALENSINOBASICO.Matricula.Columns.Fk_Aluno & " Fk_Aluno", DALENSINOBASICO.Matricula.Columns.NumeroOrdemTurma & " Numero", Turma.Columns.Designacao & " Designacao",
                  "ISNULL(" & DALENSINOBASICO.Matricula.Columns.EscalaoAse & ", '') SASE", DALENSINOBASICO.Matricula.Columns.Fk_Nivel & " FK_Ano", Turma.Columns.Pk_Turma & " PK_Turma", Turma.Columns.Fk_Escola & " FK_Escola").From(DALENSINOBASICO.Matricula.Schema).
                  InnerJoin(Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn).BuildSqlStatement() & " WHERE " & Turma.Columns.AnoLectivo & " = @anoLectivo" &
                  " AND " & DALENSINOBASICO.Matricula.Columns.Pk_Matricula & " IN " & Global_.UtilService.BuildIN(lIdMatriculas, "")
        Dim dt = SQL.Q(GalmelioDal.SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, query, SQL.Parameter("anoLectivo", anoLectivo))

        Dim _utilService = New Global_.UtilService
        Dim _turmaService As New EnsinoBasico.TurmaServiceNovoLayout
        ' Identity data and birth parishes are loaded in two batched lookups before the loop, so
        ' each row is a dictionary read rather than a query.
        Dim hAlunos = EnsinoBasico.UtilService.DaIdentAlunos(dt.Distinct("Fk_Aluno"))
        Dim hFreguesiasExportacao = EnsinoBasico.UtilService.HashFrequesia((From x In hAlunos Select x.Value.Id_Naturalidade))
        For Each row As DataRow In dt.Rows
            Dim idTurma = row.Try("PK_Turma", 0)
            Dim idAno = row.Try("FK_Ano", 0)
            Dim al = hAlunos(row.Try("Fk_Aluno", 0))
            ' Students whose identity record has no name are left out of the export.
            If al.Nome Is Nothing Then Continue For
            ' The default value is the first 8 characters of the other document, with spaces
            ' removed; the Select Case below replaces it for types 1 to 3.
            Dim nDocIdent As String = Left(Trim(al.OutroDocIdent).Replace(" ", ""), 8)
            Dim nDocIdentDigVerificacao As String = ""
            ' Only types 1 and 5 export their document directly; types 2, 3 and 4 clear Exporta
            ' and depend on the internal-number fallback below.
            Dim bFezDigVerificacao = (al.Id_TipoDocIdent = 1)
            Dim bOutroDocIdent = (al.Id_TipoDocIdent = 5)
            Dim Exporta = (bFezDigVerificacao OrElse bOutroDocIdent)
            Select Case al.Id_TipoDocIdent
                Case 1
                    If al.Bi > 0 Then
                        nDocIdent = Left(Trim(al.Bi), 8)
                    End If
                    ' A check digit is computed only for an 8-character number, so a 7-digit BI is
                    ' exported without one.
                    If nDocIdent.Length >= 8 Then
                        nDocIdentDigVerificacao = _utilService.DaDigitoBI(nDocIdent)
                    End If
                Case 2
                    Exporta = False
                    If (al.Cedula <> "") Then
                        nDocIdent = Left(Trim(al.Cedula), 8)
                    End If
                Case 3
                    Exporta = False
                    If (al.Passaporte <> "") Then
                        nDocIdent = Left(Trim(al.Passaporte), 8)
                    End If
                Case 4
                    Exporta = False
                Case 5
                    ' When the trimmed document is longer than 8 characters, the last 4 characters
                    ' without spaces become the suffix, e.g. "12345678 9ZZ0" gives "12345678" and
                    ' "9ZZ0".
                    If Trim(al.OutroDocIdent).Length > 8 Then
                        nDocIdentDigVerificacao = Right(Trim(al.OutroDocIdent).Replace(" ", ""), 4)
                    End If
            End Select
            ' Builds a 13-character field: a space, the number right-aligned in 8, and the suffix
            ' left-aligned in 4, e.g. "1234567" with no suffix gives " " + " 1234567" + "    ".
            nDocIdent = " " & nDocIdent.PadLeft(8, " ") & nDocIdentDigVerificacao.PadRight(4, " ")
            If Trim(nDocIdent) = "" Then
                Exporta = False
            End If
            Dim tipoANB = "1"
            Dim bAgregadoFamiliar As Boolean = False
            ' This runs one query per student; finding an internal number for the year sets
            ' tipoANB to "9" and the family-aggregate flag, and makes the student exportable.
            If Not Exporta Then
                Dim numInterno = DALENSINOBASICO.DB.Select.From(NumeroInternoENE.Schema).Where(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(anoLectivo) _
                .And(NumeroInternoENE.Columns.Fk_Aluno).IsEqualTo(al.Pk_IdentAluno) _
                .ExecuteSingle(Of NumeroInternoENE)
                If Not numInterno Is Nothing Then
                    nDocIdent = " " & numInterno.Codigo.PadLeft(8, " ") & "".PadRight(4, " ")
                    tipoANB = "9"
                    Exporta = True
                    bAgregadoFamiliar = True
                End If
            End If
            ' Dots become spaces and the name is cut or padded to exactly 60 characters.
            Dim nomeDoAluno = Replace(Left(al.Nome, 60), ".", " ")
            nomeDoAluno = nomeDoAluno.PadRight(60, " ")
            Dim Ano As Integer = al.Nascimento.Year
            Dim Mes As String = al.Nascimento.Month
            Dim Dia As String = al.Nascimento.Day
            ' Builds yyyyMMdd with zero-padded month and day, e.g. 7 March 2010 gives "20100307".
            Dim dataNasc As String = Ano & Mes.PadLeft(2, "0") & Dia.PadLeft(2, "0")
            Dim sexo As String = Left(al.Sexo, 1)
            Dim natureza As String = "I"
            Dim nomeTurma As String = Left(row.Try("Designacao"), 6)
            nomeTurma = nomeTurma.PadRight(6, " ")
            Dim anbProcesso As String = Left(al.NumeroProcesso, 10).PadRight(10, " ")
            ' Cut to 9 characters and padded; replaced at the check on nProcessoComoNumeroOrdem
            ' when that flag is set.
            Dim anbIdentificadorDoAluno As String = Left(row.Try("Numero", 0), 9).PadRight(9, " ")
            Dim anbNomePai As String = _utilService.TryGetValue(Replace(Left(al.Pai, 60), ".", " "), "")
            anbNomePai = anbNomePai.PadRight(60, " ")
            Dim anbNomeMae As String = _utilService.TryGetValue(Replace(Left(al.Mae, 60), ".", " "), "")
            anbNomeMae = anbNomeMae.PadRight(60, " ")
            ' A missing parish gives an empty record; the first two characters of CodFreg are the
            ' district and the next two the municipality.
            Dim fregAComparar = hFreguesiasExportacao.Try(al.Id_Naturalidade, New Freguesias_Misi)
            Dim DistNatu As String = Mid(fregAComparar.CodFreg, 1, 2)
            Dim ConcNatu As String = Mid(fregAComparar.CodFreg, 3, 2)
            Dim freguesia As String = Left(fregAComparar.Freguesia, 40)
            ' Districts 20 and 21 are remapped to 19 with the municipality shifted by 10 or 20,
            ' e.g. "2003" becomes "19" and "13"; district 99 with municipality 01 becomes 99/99.
            If (IsNumeric(Trim(DistNatu)) AndAlso IsNumeric(Trim(ConcNatu))) Then
                If (Trim(DistNatu) = "20") Then
                    DistNatu = "19"
                    ConcNatu = CInt(ConcNatu) + 10
                ElseIf (Trim(DistNatu) = "21") Then
                    DistNatu = "19"
                    ConcNatu = CInt(ConcNatu) + 20
                End If
                If (Trim(DistNatu) = "99" AndAlso Trim(ConcNatu) = "01") Then
                    ConcNatu = "99"
                End If
            End If
            DistNatu = DistNatu.PadRight(2, " ")
            ConcNatu = ConcNatu.PadRight(2, " ")
            freguesia = freguesia.PadRight(40, " ")
            ' Keeps only an uppercase A or B as the first letter; anything else, including the
            ' empty value from ISNULL, becomes a single space.
            Dim anboDase As String = Left(Trim(row.Try("SASE")), 1).PadRight(1, " ").ToUpper()
            If (Not {"A", "B"}.Contains(Trim(anboDase))) Then
                anboDase = " "
            End If
            ' The school code is cut to 6 characters but not padded.
            Dim anbCodDGAE As String = Left(New ENEB().GetSchoolDGAECode(row.Try("FK_Escola", 0)), 6)
            If nProcessoComoNumeroOrdem Then anbIdentificadorDoAluno = Left(anbProcesso, 9)
            Dim Pai_formAcademica = ENEB.GetFormacaoAcademica(al.Codigo_Nivel_Pai)
            Dim Mae_formAcademica = ENEB.GetFormacaoAcademica(al.Codigo_Nivel_Mae)
            Dim dtoAluno = New DALDTOs.DTOExportacaoAlunoENEB(bFezDigVerificacao, bOutroDocIdent, bAgregadoFamiliar, al.Falecido_Pai, al.Falecido_Mae, nDocIdent, tipoANB, nomeDoAluno, dataNasc, sexo, natureza, nomeTurma, anbProcesso, anbIdentificadorDoAluno, anbNomePai, anbNomeMae, DistNatu, ConcNatu, freguesia, al.Pk_IdentAluno, anboDase, anbCodDGAE, Pai_formAcademica, Mae_formAcademica)
            ' The enrolment level is set after construction because the constructor does not take
            ' it.
            dtoAluno.idAnoNaMatricula = idAno
            dtAlunos.Add(dtoAluno)
        Next
        ' Sorting uses the padded Nome, which gives the same order as the unpadded name.
        res = (From x In dtAlunos Order By x.Nome Select x).ToList
        Return res
    End Function

    ''' <summary>
    ''' Maps each level that has enrolments in the year to a label; levels 14, 15 and 16 are left
    ''' out, levels 5 to 8 add the full designation in parentheses, and the rest use only the short
    ''' name.
    ''' </summary>
    Public Shared Function GetAnosDaEscola(ByVal anoLetivo As Integer) As Dictionary(Of Integer, String)

        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).From(Turma.Schema).InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
            .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo).ExecuteDataSet.Tables(0)

        Dim lIdAnos = dt.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_Nivel)

        ' Loads only the level records whose key is in the distinct list found above.
        Dim lNanos = New NomeAnoEscolarCollection().Where(NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, SubSonic.Comparison.In, lIdAnos).Load().GetList()

        Dim dcRes As New Dictionary(Of Integer, String)
        For Each Nano In lNanos
            If Nano.Pk_NomeAnoEscolar.IsIn({14, 15, 16}) Then
            ElseIf Nano.Pk_NomeAnoEscolar.IsIn({5, 6, 7, 8}) Then
                dcRes(Nano.Pk_NomeAnoEscolar) = Nano.NomeAbreviadoParaTurma & " (" & Nano.Designacao & ")"
            Else
                dcRes(Nano.Pk_NomeAnoEscolar) = Nano.NomeAbreviadoParaTurma
            End If
        Next
        Return dcRes
    End Function

    ''' <summary>
    ''' Lists the enrolments of one level in a year, excluding situation 7; situation 3 sets
    ''' transferido, and exporta always starts False.
    ''' </summary>
    Public Shared Function GetMatriculasDoAno(ByVal anoLetivo As Integer, ByVal idAno As Integer) As List(Of Matricula)
        Dim res As New List(Of Matricula)
        Dim dt = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, DALENSINOBASICO.Matricula.Columns.Fk_Nivel, DALENSINOBASICO.Matricula.Columns.Fk_Aluno,
                  Turma.Columns.Designacao, Turma.Columns.Fk_Ano, DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula,
                  Turma.Columns.Fk_Escola).From(Turma.Schema).InnerJoin(DALENSINOBASICO.Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn) _
                  .Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLetivo) _
                  .And(DALENSINOBASICO.Matricula.Columns.Fk_Nivel).IsEqualTo(idAno) _
                  .And(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula).IsNotEqualTo(7) _
                  .ExecuteDataSet.Tables(0)
        Dim alunos = dt.Distinct(DALENSINOBASICO.Matricula.Columns.Fk_Aluno)
        Dim anos = dt.Distinct(Turma.Columns.Fk_Ano)
        ' Student names, years and schools are each fetched once for the distinct ids.
        Dim hNomesAlunos = UtilService.HashNomesAlunos(alunos)
        Dim hAnos = UtilService.HashNomeAnoEscolar(anos)
        Dim hEscolas = UtilService.HashEscolaAgrupamento(dt.Distinct(Turma.Columns.Fk_Escola))
        For Each row As DataRow In dt.Rows
            Dim idAluno = row.Try(DALENSINOBASICO.Matricula.Columns.Fk_Aluno, 0)
            Dim idMatricula = row.Try(DALENSINOBASICO.Matricula.Columns.Pk_Matricula, 0)
            Dim situacaoMatricula = row.Try(DALENSINOBASICO.Matricula.Columns.Fk_SituacaoDaMatricula, 0)

            Dim designacaoTurma = row.Try(Turma.Columns.Designacao)
            Dim idAnoTurma = row.Try(Turma.Columns.Fk_Ano, 0)
            Dim idEscola = row.Try(Turma.Columns.Fk_Escola, 0)

            ' A missing year falls back to an empty record, so the class name is made from its
            ' designation alone.
            Dim oAno = hAnos.Try(idAnoTurma, New NomeAnoEscolar)
            Dim Aluno = hNomesAlunos(idAluno)
            ' Enrolments whose student has no name entry are skipped.
            If Aluno Is Nothing Then Continue For
            res.Add(New Matricula With {
                        .idMatricula = idMatricula,
                        .idAno = idAno,
                        .nomeTurma = oAno.NomeAbreviadoParaTurma & " " & designacaoTurma,
                        .nomeAluno = Aluno,
                        .exporta = False,
                        .transferido = (situacaoMatricula = 3),
                        .nomeEscola = hEscolas.Try(idEscola, New EscolasAgrupamento).NomeEscola})
        Next

        Return res
    End Function

    ''' <summary>
    ''' One enrolment row as returned by GetMatriculasDoAno; idAno is the requested level, while
    ''' nomeTurma uses the class's own year.
    ''' </summary>
    Public Class Matricula

        Public Property idMatricula As Integer
        Public Property idAno As Integer
        Public Property nomeAluno As String
        Public Property nomeTurma As String
        Public Property exporta As Boolean
        Public Property transferido As Boolean
        Public Property nomeEscola As String

    End Class

End Class
