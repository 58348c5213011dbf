' Produces and consumes the fixed-width records exchanged for ENEB/PFEB. ExportAlunos builds one
' identification record per enrolled student. ExportAluDiscip builds one record per student and
' coded discipline, mapping grades through GetEquivalencias and adding earlier 3rd-cycle grades.
' ImpENEB_PFEB turns imported grades into RegistoExame rows and replaces each imported student's
' records for the school and year. SetStudentsToExamsAfterExportingENEB_PFEB adds placeholder exam
' rows after an export, and SetIfStudentsAreAprovedAfterImp writes pass or fail onto enrolments.
' Both exports fall back to the yearly NumeroInternoENE code when a student has no usable document
' number.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.SubSonicHelper
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Shared
Imports TalroZo.DALDTOs

Namespace EnsinoBasico
''' <summary>
''' Holds no fields; each method creates the services and DAL objects it needs, so calls depend on
''' each other only through the data they read and write.
''' </summary>
Public Class ENEB

#Region "Structs auxiliares"
    ''' <summary>
    ''' Row type returned by GetInternalCodesAvailableTo, pairing the key and code of a
    ''' NumeroInternoENE row with the name of its student.
    ''' </summary>
    Public Class StudentPlusInternalCode
        Public Property IdCode As Integer
        Public Property Name As String
        Public Property Code As String
    End Class
#End Region


#Region "Exportar ENEB PFEB"

    ''' <summary>
    ''' Builds one fixed-width identification record per enrolment row of the given classes and
    ''' school year; EscolaAcores only changes how the SASE level is encoded. The result is sorted
    ''' by the DTO's Nome, which is the padded name.
    ''' </summary>
    Public Function ExportAlunos(anoLectivo As Integer, pksTurmas As List(Of Integer), EscolaAcores As Boolean) As List(Of DTOExportacaoAlunoENEB)

        Dim alunosReturn As New List(Of DTOExportacaoAlunoENEB)

        ' Distinct enrolment rows joined to their class, restricted to the year, the classes and
        ' situations 1 and 6, and excluding PIEF; alternative-curriculum and NEE students are kept
        ' only when AdmitidoExameCasosEspeciais is 1. A null SASE comes back as an empty string.
        Dim alunosDT = SQL.Q(ConnString.SubsonicProviderHelpers.Basico,
        DB.Select(
            "DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                  Matricula.Columns.NumeroOrdemTurma & " Numero",
                  Turma.Columns.Designacao & " Designacao",
                  "ISNULL(" & Matricula.Columns.EscalaoAse & ", '') SASE",
                  Matricula.Columns.Fk_Nivel & " FK_Ano",
                  Turma.Columns.Pk_Turma & " PK_Turma",
                  Turma.Columns.Fk_Escola & " FK_Escola").From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).BuildSqlStatement() &
        " WHERE " & Turma.Columns.AnoLectivo & " = @anoLectivo " &
        " AND " & Turma.Columns.Pk_Turma & " IN " & GLOBAL_.UtilService.BuildIN(pksTurmas, "") &
        " AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6) AND (ISNULL(" & Matricula.Columns.CurriculoAlternativo & ", 0) = 0 OR (" & Matricula.Columns.CurriculoAlternativo & " = 1 AND " & Matricula.Columns.AdmitidoExameCasosEspeciais & " = 1))" &
        " AND (ISNULL(" & Matricula.Columns.AlunoComNEE & ", 0) = 0 OR (" & Matricula.Columns.AlunoComNEE & " = 1 AND " & Matricula.Columns.AdmitidoExameCasosEspeciais & " = 1))" &
        " AND ISNULL(" & Matricula.Columns.AlunoPIEF & ", 0) = 0",
         SQL.Parameter("anoLectivo", anoLectivo))

        Dim uS = New GLOBAL_.UtilService

        Dim turmaNovoService As New TurmaServiceNovoLayout

        ' Student identities, parish data and per-class cycle flags are loaded once for all rows,
        ' before the loop.
        Dim identAlunosDict = UtilService.DaIdentAlunos(alunosDT.Distinct("Fk_Aluno"))

        Dim hashFregMae = UtilService.HashFrequesia((From x In identAlunosDict Select x.Value.Id_Naturalidade))

        Dim hashVeriTurmas = turmaNovoService.VerificaAnoTurmaPelasTurmas(pksTurmas)

        For Each alunoRow As DataRow In alunosDT.Rows

            Dim pkTurma As Integer = DataRows.Try(alunoRow, "PK_Turma", 0)
            Dim fkAno As Integer = DataRows.Try(alunoRow, "FK_Ano", 0)
            'Se não existir significa que existe mais que um nível nas pksTurmas.
            If Not hashVeriTurmas.ContainsKey(pkTurma) Then Continue For

            ' In classes flagged as first cycle, only rows whose FK_Ano is 8 are exported; other
            ' classes keep every level.
            If hashVeriTurmas(pkTurma)(NivelEnsino.PriCiclo) AndAlso fkAno <> 8 Then
                Continue For
            End If

            Dim aluno = identAlunosDict(DataRows.Try(alunoRow, "Fk_Aluno", 0))

            ' Identities without a name produce no record.
            If aluno.Nome Is Nothing Then Continue For

            ' Default document field: OutroDocIdent with every space removed, cut to 8 characters;
            ' the Select Case below may replace it depending on the type.
            Dim numDocId As String = Left(Trim(aluno.OutroDocIdent).Replace(" ", ""), 8)
            Dim letraBi As String = ""

            ' Only types 1 and 5 start as identified. Types 2, 3 and 4 are set unidentified below,
            ' and any other type stays unidentified because both flags are false.
            Dim bBI As Boolean = (aluno.Id_TipoDocIdent = 1)
            Dim bNIF = (aluno.Id_TipoDocIdent = 5)

            Dim bIdent As Boolean = ((bBI) OrElse (bNIF))

            Select Case aluno.Id_TipoDocIdent
                Case 1 'BI

                    ' A positive Bi replaces the default number. The check character from
                    ' DaDigitoBI is added only when the number has at least 8 characters.
                    If aluno.Bi > 0 Then
                        numDocId = Left(Trim(aluno.Bi), 8)
                    End If

                    If numDocId.Length >= 8 Then
                        letraBi = uS.DaDigitoBI(numDocId)
                    End If
                ' For types 2 and 3, the cedula or passport number replaces the default when it is
                ' not empty; type 4 keeps the default number. None of the three counts as
                ' identified unless an internal code is found below.
                Case 2
                    bIdent = False

                    If aluno.Cedula <> "" Then
                        numDocId = Left(Trim(aluno.Cedula), 8)
                    End If
                Case 3
                    bIdent = False

                    If aluno.Passaporte <> "" Then
                        numDocId = Left(Trim(aluno.Passaporte), 8)
                    End If
                Case 4
                    bIdent = False
                Case 5

                    ' For type 5, the number keeps its first 8 characters. When the trimmed text
                    ' is longer than 8, its last 4 space-free characters fill the letter slot:
                    ' "12345678 9ZZ1" gives "12345678" and "9ZZ1".
                    If Trim(aluno.OutroDocIdent).Length > 8 Then
                        letraBi = Right(Trim(aluno.OutroDocIdent).Replace(" ", ""), 4)
                    End If
            End Select

            ' The field is 13 characters: a space, the number right-aligned in 8, then the letter
            ' part left-aligned in 4. "1234567" with no letter becomes " " + " 1234567" + "    ".
            ' PadLeft and PadRight never truncate, so a longer input widens the field.
            numDocId = " " & numDocId.PadLeft(8, " ") & letraBi.PadRight(4, " ")

            ' A blank number means the student is not identified by document, even for types 1 and
            ' 5.
            If Trim(numDocId) = "" Then bIdent = False

            Dim tipoDI = "1"
            Dim novaAtrib As Boolean = False
            ' Unidentified students fall back to their NumeroInternoENE code for this school year,
            ' with one query per such row. A found code takes the same 13-character layout with an
            ' empty letter part, sets the document type to "9" and sets novaAtrib. Without a code
            ' the record is still exported, with bIdent false.
            If bIdent = False Then

                Dim numInternoENE = DALENSINOBASICO.DB.Select().From(NumeroInternoENE.Schema).Where(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(NumeroInternoENE.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno).ExecuteSingle(Of NumeroInternoENE)()

                'Se tem número interno atribuido então substitui o número de documento de identificação pelo número da atribuição do número interno ENE.
                If numInternoENE IsNot Nothing Then
                    numDocId = " " & numInternoENE.Codigo.PadLeft(8, " ") & "".PadRight(4, " ")
                    tipoDI = "9"
                    bIdent = True
                    novaAtrib = True
                End If
            End If



            ' Names are cut to 60 characters, dots become spaces, and the result is right-padded
            ' to exactly 60.
            Dim nome = Replace(Left(aluno.Nome, 60), ".", " ")

            nome = nome.PadRight(60, " ")

            Dim anoNasc = aluno.Nascimento.Year, mesNasc = aluno.Nascimento.Month, diaNasc = aluno.Nascimento.Day
            ' Birth date as yyyyMMdd with month and day zero-padded: 7 March 2010 gives
            ' "20100307".
            Dim dataNasc = anoNasc & mesNasc.ToString.PadLeft(2, "0") & diaNasc.ToString.PadLeft(2, "0")
            Dim sexo = Left(aluno.Sexo, 1)
            Dim nivEns = "I"

            ' Class designation, process number and order number are cut and padded to widths 6,
            ' 10 and 9, left-aligned.
            Dim turmaIdent = Left(DataRows.Try(alunoRow, "Designacao"), 6)
            turmaIdent = turmaIdent.PadRight(6, " ")

            Dim numProcesso = Left(aluno.NumeroProcesso, 10).PadRight(10, " ")
            Dim numOrdem = Left(DataRows.Try(alunoRow, "Numero", 0), 9).PadRight(9, " ")

            Dim nomePai As String = uS.TryGetValue(Replace(Left(aluno.Pai, 60), ".", " "), "")
            nomePai = nomePai.PadRight(60, " ")
            Dim nomeMae As String = uS.TryGetValue(Replace(Left(aluno.Mae, 60), ".", " "), "")
            nomeMae = nomeMae.PadRight(60, " ")

            ' A missing parish falls back to an empty Freguesias_Misi, so the code and name parts
            ' below come out blank and are only padded.
            Dim freg = hashFregMae.Try(aluno.Id_Naturalidade, New DALMISI.Freguesias_Misi)
            ' CodFreg is split into two 2-character parts, and the remapping below runs only when
            ' both are numeric. "20" becomes "19" with 10 added to the parish part, "21" becomes
            ' "19" with 20 added, and "31" becomes "22". For example, "2003" gives "19" and 3 + 10
            ' = "13", and "2105" gives "19" and "25".
            Dim codFregMae = Mid(freg.CodFreg, 1, 2)
            Dim codFregParoq = Mid(freg.CodFreg, 3, 2)
            Dim naturalidade = Left(freg.Freguesia, 40)

            If IsNumeric(Trim(codFregMae)) AndAlso IsNumeric(Trim(codFregParoq)) Then
                If Trim(codFregMae) = "20" Then
                    codFregMae = "19"
                    codFregParoq = CType(codFregParoq, Integer) + 10
                ElseIf Trim(codFregMae) = "21" Then
                    codFregMae = "19"
                    codFregParoq = CType(codFregParoq, Integer) + 20
                ElseIf Trim(codFregMae) = "31" Then
                    codFregMae = "22"
                End If

                ' This check runs after the remap; the pair "99"/"01" becomes "99"/"99".
                If Trim(codFregMae) = "99" AndAlso Trim(codFregParoq) = "01" Then
                    codFregParoq = "99"
                End If
            End If

            codFregMae = codFregMae.PadRight(2, " ")
            codFregParoq = codFregParoq.PadRight(2, " ")

            naturalidade = naturalidade.PadRight(40, " ")
            Dim escalA As String = Trim(DataRows.Try(alunoRow, "SASE"))

            If EscolaAcores Then

                Select Case escalA.ToUpper.Trim
                    Case "I"
                        escalA = "1"
                    Case "II"
                        escalA = "2"
                    Case "III"
                        escalA = "3"
                    Case "IV"
                        escalA = "4"
                    Case "V"
                        escalA = "5"
                End Select
            Else
                escalA = Left(escalA, 1).PadRight(1, " ").ToUpper
                If (Not {"A", "B"}.Contains(Trim(escalA))) Then escalA = " "
            End If

            ' FK_Escola is passed to GetSchoolDGAECode as an EscolasAgrupamento key; the returned
            ' code is cut to 6 characters but not padded.
            Dim nunoEscola = Left(GetSchoolDGAECode(DataRows.Try(alunoRow, "FK_Escola", 0)), 6)

            ' Parent education levels go through GetFormacaoAcademica, so unknown levels become
            ' "99".
            Dim formacaoPai = GetFormacaoAcademica(aluno.Codigo_Nivel_Pai)
            Dim formacaoMae = GetFormacaoAcademica(aluno.Codigo_Nivel_Mae)

            alunosReturn.Add(New DTOExportacaoAlunoENEB(bBI, bNIF, novaAtrib, aluno.Falecido_Pai, aluno.Falecido_Mae,
                                                        numDocId,
                                                        tipoDI,
                                                        nome,
                                                        dataNasc,
                                                        sexo,
                                                        nivEns,
                                                        turmaIdent,
                                                        numProcesso,
                                                        numOrdem,
                                                        nomePai,
                                                        nomeMae,
                                                        codFregMae,
                                                        codFregParoq,
                                                        naturalidade,
                                                        aluno.Pk_IdentAluno,
                                                        escalA,
                                                        nunoEscola,
                                                        formacaoPai,
                                                        formacaoMae))

        Next

        Return alunosReturn.OrderBy(Function(x) x.Nome).ToList()

    End Function

    ''' <summary>
    ''' Inverse of GetFormacaoAcademica: turns a two-digit code into its description, and returns an
    ''' empty string for any code not listed.
    ''' </summary>
    Public Shared Function GetFormacaoAcademicaDescricao(codigoENEB As String) As String
        Select Case codigoENEB
            Case "09"
                Return "Básico (1º ciclo)"
            Case "08"
                Return "Básico (2º ciclo)"
            Case "07"
                Return "Básico (3º ciclo)"
            Case "06"
                Return "Secundário"
            Case "05"
                Return "Pós-graduação"
            Case "04"
                Return "Bacharelato"
            Case "03"
                Return "Licenciatura"
            Case "02"
                Return "Mestrado"
            Case "01"
                Return "Doutoramento"
            Case "99"
                Return "Desconhecido"
            Case "10"
                Return "Sem Habilitações"
        End Select
        Return String.Empty
    End Function

    ''' <summary>
    ''' Maps an internal level id to a two-digit code, with higher ids giving lower codes. For
    ''' example, 8 gives "03", which GetFormacaoAcademicaDescricao shows as Licenciatura. Id 4 and
    ''' any id outside 0 to 10 fall to "99".
    ''' </summary>
    Public Shared Function GetFormacaoAcademica(id As Integer) As String
        Select Case id
            Case 0 : Return "10"
            Case 1 : Return "09"
            Case 2 : Return "08"
            Case 3 : Return "07"
            Case 5 : Return "06"
            Case 6 : Return "05"
            Case 7 : Return "04"
            Case 8 : Return "03"
            Case 9 : Return "02"
            Case 10 : Return "01"
            Case Else : Return "99"
        End Select
    End Function

    ''' <summary>
    ''' Builds one fixed-width record per student and coded discipline of the given classes, holding
    ''' unjustified and total absences and the third-period grade. It then adds earlier 3rd-cycle
    ''' qualifications for disciplines not already present. Unlike ExportAlunos, students with no
    ''' usable document or internal number are left out.
    ''' </summary>
    Public Function ExportAluDiscip(ByVal pksTurmas As List(Of Integer)) As List(Of DTOExportacaoAlunoDisciplinaENEB)

        Dim alunosReturn As New List(Of DTOExportacaoAlunoDisciplinaENEB)


        ' The inner join on DisciplinasENEB keeps only disciplines that have an ENEB code. The
        ' left join on LinhaMatriculaNota keeps rows with no grade, which get a null Valor. The
        ' enrolment filters match ExportAlunos, and enrolment lines in situation 5 are also
        ' excluded.
        Dim allAlunosDisc As String = DB.Select(
                         "DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                         Disciplina.Columns.Sigla & " Sigla",
                         Disciplina.Columns.NomeExtenso & " NomeExtenso",
                         Disciplina.Columns.Pk_Disciplina & " Pk_Disciplina",
                         MatrizCurricular.OrdemColumn.QualifiedName,
                         MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar & " Fk_GrupoOpcaoDisciplinar",
                         MatrizCurricular.Columns.Fk_Curso & " Fk_Curso",
                         Turma.Columns.Pk_Turma & " Pk_Turma",
                         DisciplinasENEB.Columns.Codigo & " Codigo",
                         Turma.Columns.AnoLectivo & " AnoLectivo",
                         Matricula.Fk_NivelColumn.QualifiedName & " Fk_Ano",
                         LinhaMatriculaNota.Columns.Nota3P & " Valor").
              From(Matricula.Schema).
              InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
              InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
              InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
              InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
              InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).
              InnerJoin(DisciplinasENEB.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
              InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).
              LeftOuterJoin(LinhaMatriculaNota.Fk_LinhaMatriculaColumn, LinhaMatricula.Pk_LinhaMatriculaColumn).
              BuildSqlStatement() &
          " WHERE " & Matricula.Fk_TurmaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(pksTurmas, "") &
          " AND " & Matricula.Columns.Fk_SituacaoDaMatricula & " IN (1, 6)" &
          " AND " & LinhaMatricula.Columns.Fk_SituacaoMatricula & " <> 5 AND (ISNULL(" & Matricula.Columns.CurriculoAlternativo & ", 0) = 0 OR (" & Matricula.Columns.CurriculoAlternativo & " = 1 AND " & Matricula.Columns.AdmitidoExameCasosEspeciais & " = 1))" &
          " AND (ISNULL(" & Matricula.Columns.AlunoComNEE & ", 0) = 0 OR (" & Matricula.Columns.AlunoComNEE & " = 1 AND " & Matricula.Columns.AdmitidoExameCasosEspeciais & " = 1))" &
          " AND ISNULL(" & Matricula.Columns.AlunoPIEF & ", 0) = 0" &
          " ORDER BY " & MatrizCurricular.OrdemColumn.QualifiedName & ", " & Turma.Columns.Pk_Turma & ", " & Matricula.Columns.Fk_Aluno

        ' No parameters are needed because BuildIN inlines the class keys.
        Dim alunosDT = SQL.Q(ConnString.SubsonicProviderHelpers.Basico, allAlunosDisc, SQL.EmptyParam)

        Dim identAlunosDict = UtilService.DaIdentAlunos(alunosDT.Distinct("Fk_Aluno"))

        ' Absence totals and grade equivalences are fetched once for all classes; the loop then
        ' filters them in memory.
        Dim allFaltas = New FaltasServiceNovoLayout().DaListaFaltasInjustifucadasETotaisPorAlunosEDisciplinas(pksTurmas)

        Dim turmaNovoService As New TurmaServiceNovoLayout

        Dim hashVeriTurmas = turmaNovoService.VerificaAnoTurmaPelasTurmas(pksTurmas)

        Dim dictEquiv = GetEquivalencias(pksTurmas)

        For Each alunoDiscRow As DataRow In alunosDT.Rows

            Dim pkTurma = DataRows.Try(alunoDiscRow, "PK_Turma", 0)
            Dim fkAno = DataRows.Try(alunoDiscRow, "FK_Ano", 0)
            'Se não existir significa que existe mais que um nível nas pksTurmas.
            If Not hashVeriTurmas.ContainsKey(pkTurma) Then Continue For

            Dim bPrimario = hashVeriTurmas(pkTurma)(NivelEnsino.PriCiclo)
            If bPrimario AndAlso fkAno <> 8 Then
                Continue For
            End If

            Dim aluno = identAlunosDict(DataRows.Try(alunoDiscRow, "Fk_Aluno", 0))
            ' Here the number is trimmed and cut to 8 characters without removing inner spaces,
            ' unlike ExportAlunos.
            Dim numH = Left(Trim(aluno.OutroDocIdent), 8)

            ' Only type 5 with a non-blank number counts as identified here; a type 1 Bi is not
            ' used.
            Dim bNIF = (aluno.Id_TipoDocIdent = 5)

            Select Case aluno.Id_TipoDocIdent
                Case 1, 2, 3, 4 'BI
                    bNIF = False
            End Select

            If Trim(numH) = "" Then bNIF = False

            Dim tipoDoc = "1"
            ' The internal-code fallback uses the school year of the current row and, when a code
            ' is found, sets document type "9".
            If bNIF = False Then

                Dim numInternoENE = DALENSINOBASICO.DB.Select().From(NumeroInternoENE.Schema).Where(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(DataRows.Try(alunoDiscRow, "AnoLectivo", 0)).And(NumeroInternoENE.Columns.Fk_Aluno).IsEqualTo(aluno.Pk_IdentAluno).ExecuteSingle(Of NumeroInternoENE)()

                'Se tem número interno atribuido então substitui o número de documento de identificação pelo número da atribuição do número interno ENE.
                If numInternoENE IsNot Nothing Then
                    numH = Left(Trim(numInternoENE.Codigo), 8)
                    tipoDoc = "9"
                    bNIF = True
                End If
            End If

            ' The document field here is 9 characters, left-aligned, unlike the 13-character
            ' layout in ExportAlunos.
            numH = numH.PadRight(9, " ")

            ' Students still unidentified after the fallback produce no record.
            If bNIF = False Then Continue For

            Dim codD = Left(DataRows.Try(alunoDiscRow, "Codigo"), 4)
            codD = codD.PadRight(4, " ")

            ' DataTable.Select filters on student and discipline. Only the first matching row
            ' supplies FI and FT, and blank or missing values become "0" before being padded to 3.
            Dim discAluneFaltas = allFaltas.Select("FK_Aluno = " & aluno.Pk_IdentAluno & " AND FK_Disciplina = " & CType(DataRows.Try(alunoDiscRow, "Pk_Disciplina", 0), Integer))
            Dim nFi = "0"
            Dim nFt = "0"

            If (discAluneFaltas.Length > 0) Then
                nFi = DataRows.Try(discAluneFaltas(0), "FI")
                nFt = DataRows.Try(discAluneFaltas(0), "FT")
            End If

            If Trim(nFi) = "" Then nFi = "0"
            If Trim(nFt) = "" Then nFt = "0"

            nFi = nFi.PadRight(3, " ")
            nFt = nFt.PadRight(3, " ")

            ' A missing grade becomes an empty string, which stays blank after padding.
            Dim prz = Trim(DataRows.Try(Of String)(alunoDiscRow, "Valor", ""))

            ' Outside the first cycle, the grade is replaced by the NotaENE of the first
            ' equivalence whose Nota equals it exactly; a grade with no match is exported
            ' unchanged. The lookup uses the row's class, which is always a key because
            ' GetEquivalencias was built from the same pksTurmas.
            If Not bPrimario Then

                Dim equivs = dictEquiv.Item(DataRows.Try(alunoDiscRow, "Pk_Turma", 0))
                Dim filtrado = equivs.Where(Function(x) x.Item1 = prz)
                If filtrado.Count > 0 Then prz = filtrado.First.Item2
            End If

            prz = Left(prz, 6)
            prz = prz.PadRight(6, " ")


            ' The remaining period fields are exported as fixed blanks of widths 3, 1 and 2.
            Dim VPer2 As String = "   "

            Dim VPer3 As String = " "

            Dim Per4 As String = "  "

            Dim discAluno = New DTOExportacaoAlunoDisciplinaENEB(aluno.Nome, aluno.NumeroProcesso, numH, tipoDoc, codD, DataRows.Try(alunoDiscRow, "NomeExtenso"), nFt, nFi, prz, VPer2, VPer3, Per4)
            ' IDAluno is set outside the constructor. It drives the student list and the
            ' de-duplication keys of the section below.
            discAluno.IDAluno = aluno.Pk_IdentAluno

            alunosReturn.Add(discAluno)
        Next

        'HABILITAÇÕES 3.º CICLO

        Dim alunosIds = alunosReturn.Select(Function(x) x.IDAluno).Distinct.ToList()

        If alunosIds.Count > 0 Then

            ' The school year for the internal-code lookup comes from the first query row. When it
            ' is 0, no internal codes are loaded, and only type-5 students with a number can be
            ' added below.
            Dim anoLectivo As Integer = If(alunosDT.Rows.Count > 0, DataRows.Try(alunosDT.Rows(0), "AnoLectivo", 0), 0)

            ' Keys have the form "studentId_code" with the code trimmed, so a discipline already
            ' exported from the enrolment query is not added again from the qualifications table.
            Dim allEx As New HashSet(Of String)(alunosReturn.Select(Function(x) x.IDAluno & "_" & Trim(x.Discip)))

            Dim allNumsInternos As New Dictionary(Of Integer, String)

            If anoLectivo > 0 Then
                ' Internal codes are loaded in one query for all students; a later row for the
                ' same student overwrites an earlier one.
                Dim numIntTable As DataTable = DB.Select(NumeroInternoENE.Columns.Fk_Aluno, NumeroInternoENE.Columns.Codigo).From(NumeroInternoENE.Schema).
                    Where(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                    And(NumeroInternoENE.Columns.Fk_Aluno).In(alunosIds).
                    ExecuteDataSet.Tables(0)

                For Each numRow As DataRow In numIntTable.Rows
                    allNumsInternos(DataRows.Try(numRow, "Fk_Aluno", 0)) = DataRows.Try(Of String)(numRow, "Codigo", "")
                Next
            End If

            ' {0} is replaced by the basic-education database name, so this query, run against the
            ' SigesNacional database, can join that database's curriculum and ENEB code tables.
            ' {1} and {2} take the student and course key lists. Only rows with at least one of
            ' the three yearly grades are returned.
            Dim habilitacoes3CicloQuery As String = "SELECT DISTINCT h.FK_Aluno, n.NomeDisciplina, n.Nota7Ano, n.Nota8Ano, n.Nota9Ano, de.Codigo CodigoENEB" &
                " FROM D_Habilitacoes3Ciclo h" &
                " JOIN D_Habilitacoes3CicloNotas n ON h.PK_Habilitacoes3Ciclo = n.FK_Habilitacoes3Ciclo" &
                " JOIN {0}.dbo." & MatrizCurricular.Schema.TableName & " mc ON mc.FK_Disciplina = n.FK_Disciplina" &
                " JOIN {0}.dbo." & DisciplinasENEB.Schema.TableName & " de ON de.FK_MatrizCurricular = mc.PK_MatrizCurricular" &
                " WHERE h.FK_Aluno IN {1}" &
                " AND mc.FK_Curso IN {2}" &
                " AND (ISNULL(n.Nota9Ano, '') <> '' OR ISNULL(n.Nota8Ano, '') <> '' OR ISNULL(n.Nota7Ano, '') <> '')"

            habilitacoes3CicloQuery = habilitacoes3CicloQuery.FormatWith(SQL.GetBdName(BdItem.Basico),
                                                                         GLOBAL_.UtilService.BuildIN(alunosIds, ""),
                                                                         GLOBAL_.UtilService.BuildIN(alunosDT.Distinct("Fk_Curso"), ""))

            Dim habilitacoes3CicloDT As DataTable = SQL.Q(BdItem.SigesNacional, habilitacoes3CicloQuery, SQL.EmptyParam)

            For Each row As DataRow In habilitacoes3CicloDT.Rows

                Dim alunoId As Integer = DataRows.Try(row, "FK_Aluno", 0)
                Dim num = Trim(DataRows.Try(Of String)(row, "CodigoENEB", String.Empty))
                ' Rows without an ENEB code are skipped; the code is cut to 4 characters and
                ' padded as in the main loop.
                If num = "" Then Continue For

                Dim codD = Left(num, 4).PadRight(4, " ")
                Dim search = alunoId & "_" & Trim(codD)

                ' Adding the key here also stops a second qualification row for the same student
                ' and code.
                If allEx.Contains(search) Then Continue For
                allEx.Add(search)

                Dim nota9Ano = Trim(DataRows.Try(Of String)(row, "Nota9Ano", String.Empty))
                Dim nota8Ano = Trim(DataRows.Try(Of String)(row, "Nota8Ano", String.Empty))
                Dim nota7Ano = Trim(DataRows.Try(Of String)(row, "Nota7Ano", String.Empty))
                ' The 9th-year grade wins, then the 8th, then the 7th: Nota9Ano "", Nota8Ano "4"
                ' and Nota7Ano "3" give "4".
                Dim prz = If(nota9Ano <> "", nota9Ano, If(nota8Ano <> "", nota8Ano, nota7Ano))

                If prz = "" Then Continue For

                prz = Left(prz, 6).PadRight(6, " ")

                If Not identAlunosDict.ContainsKey(alunoId) Then Continue For
                Dim aluno = identAlunosDict(alunoId)
                Dim numH = Left(Trim(aluno.OutroDocIdent), 8)

                Dim bNIF = (aluno.Id_TipoDocIdent = 5)

                Select Case aluno.Id_TipoDocIdent
                    Case 1, 2, 3, 4 'BI
                        bNIF = False
                End Select

                If Trim(numH) = "" Then bNIF = False

                ' Same identification rule as the main loop, but the internal code comes from the
                ' preloaded dictionary instead of a query per row.
                Dim tipoDoc = "1"
                If bNIF = False Then

                    Dim codeInterno As String = Nothing
                    If allNumsInternos.TryGetValue(aluno.Pk_IdentAluno, codeInterno) Then
                        numH = Left(Trim(codeInterno), 8)
                        tipoDoc = "9"
                        bNIF = True
                    End If
                End If
                numH = numH.PadRight(9, " ")

                If Not bNIF Then Continue For

                ' Qualification records carry zero absences, formatted as "0  ", and the same
                ' blank period fields.
                Dim dto = New DTOExportacaoAlunoDisciplinaENEB(aluno.Nome, aluno.NumeroProcesso, numH, tipoDoc, codD, DataRows.Try(Of String)(row, "NomeDisciplina", ""), "0  ", "0  ", prz, "   ", " ", "  ")
                dto.IDAluno = aluno.Pk_IdentAluno

                alunosReturn.Add(dto)
            Next
        End If

        ' Enrolment and qualification records are merged and sorted by student name.
        Return alunosReturn.OrderBy(Function(x) x.Nome).ToList

    End Function


#End Region

#Region "Importar ENEB PFEB"

    ''' <summary>
    ''' Imports exam grades. Each student is matched by process number, and one RegistoExame is
    ''' built per distinct discipline list in that student's grades. Students whose process number
    ''' gives key 0 are skipped.
    ''' </summary>
    Public Sub ImpENEB_PFEB(alunos As List(Of DTOImportacaoENEB), anoLectivo As Integer, pkEscola As Integer, pkNivelEnsino As Integer,
                            user As String, ip As String)
        Dim examesColl As New RegistoExameCollection

        Dim aluServ As New AlunoService
        Dim pksAlunosImportados As New List(Of Integer)

        For Each alunoENEB In alunos

            Dim pkAlu = aluServ.GetPKAluno(alunoENEB.Processo)

            If pkAlu = 0 Then Continue For

            ' All exam records of this student, school and year are deleted and logged only after
            ' every student's grades have been read, just before the BatchSave at the end, so a
            ' failure while reading them leaves the existing records in place.
            pksAlunosImportados.Add(pkAlu)

            ' Grades are grouped by their PK_Disciplina list, and every grade in a group writes
            ' onto the same currExame. Shared fields end up with the values of the last grade
            ' read, while phase 1 and phase 2 grades fill separate columns.
            For Each pksDisc In alunoENEB.Notas.Select(Function(x) x.PK_Disciplina).Distinct
                Dim currExame As New RegistoExame

                For Each notaRow In (From x In alunoENEB.Notas Where pksDisc.Equals(x.PK_Disciplina))

                    Dim pkDisc As Integer = 0

                    ' When the list holds one distinct discipline, it is used directly. Otherwise
                    ' the student's enrolments in that school year decide which candidate
                    ' discipline applies, and the first one found is taken.
                    If notaRow.PK_Disciplina.Distinct.Count = 1 Then
                        pkDisc = notaRow.PK_Disciplina.First

                    Else
                        pkDisc = SQL.Q(BdItem.Basico, "select distinct FK_Disciplina from m_turma join m_matricula on pk_turma = fk_turma " +
                                                " join m_linhamatricula on pk_matricula = fk_matricula" +
                                                " join m_ofertaturno on fk_ofertaturno = pk_ofertaturno" +
                                                " join M_OfertaCurricular on FK_OfertaCurricular = PK_OfertaCurricular" +
                                                " join C_MatrizCurricular on FK_MatrizCurricular = PK_MatrizCurricular" +
                                                " where AnoLectivo = @anoLectivo and FK_Aluno = @pkAluno and FK_Disciplina in (" & notaRow.PK_Disciplina.ToCsv & ")", SQL.Parameter("anoLectivo", anoLectivo), {SQL.Parameter("pkAluno", pkAlu)}).
                            FirstCell(Of Integer)(0)
                    End If

                    ' A grade whose discipline cannot be resolved leaves currExame untouched.
                    If pkDisc = 0 Then Continue For

                    currExame.AnoLectivo = anoLectivo
                    currExame.Fk_Aluno = pkAlu
                    currExame.Fk_Disciplina = pkDisc
                    currExame.Fk_Escola = pkEscola
                    currExame.Fk_NivelEnsino = pkNivelEnsino
                    currExame.DataExame = Now

                    If notaRow.Fase = 1 Then
                        currExame.NotaExame1Fase = CType(notaRow.Nota, Integer)
                    End If
                    If notaRow.Fase = 2 Then
                        currExame.NotaExame2Fase = CType(notaRow.Nota, Integer)
                    End If

                    currExame.AlunoExterno = alunoENEB.Externo
                Next

                ' An exam is saved only when at least one grade resolved a discipline, since
                ' Fk_Aluno stays 0 otherwise.
                If currExame.Fk_Aluno <> 0 Then examesColl.Add(currExame)
            Next
        Next

        For Each pkAlu In pksAlunosImportados
            DeleteENEB_PFEB(pkEscola, anoLectivo, pkAlu, user, ip)
        Next

        examesColl.BatchSave("5710918F-5DF2-4E8F-B94E-D8342B477563")

    End Sub

    ''' <summary>
    ''' Loads and logs the exam records for the school, year and student, then deletes them with one
    ''' parameterised statement; the returned collection is that pre-delete snapshot.
    ''' </summary>
    Private Function DeleteENEB_PFEB(fkEscola As Integer, anoLetivo As Integer, pkAluno As Integer, user As String, ip As String) As RegistoExameCollection

        Dim oldColl As RegistoExameCollection = DB.Select().From(RegistoExame.Schema).Where(RegistoExame.Columns.Fk_Escola).IsEqualTo(fkEscola).And(RegistoExame.Columns.AnoLectivo).IsEqualTo(anoLetivo).And(RegistoExame.Columns.Fk_Aluno).IsEqualTo(pkAluno).ExecuteAsCollection(Of RegistoExameCollection)()

        Dim log = New LogService(user, ip)

        log.SetLog(Of RegistoExameCollection)("78D5F052-290B-49C0-9984-DBFA6B5ECE73", oldColl)

        SQL.X(ConnString.SubsonicProviderHelpers.Basico,
               "DELETE " & Tables.RegistoExame & " WHERE " & RegistoExame.Columns.Fk_Escola & " = @fkEscola " &
                      " AND " & RegistoExame.Columns.AnoLectivo & " = @anoLetivo " &
                      " AND " & RegistoExame.Columns.Fk_Aluno & " = @pkAluno ",
                       SQL.Parameter("fkEscola", fkEscola),
               {SQL.Parameter("anoLetivo", anoLetivo),
                SQL.Parameter("pkAluno", pkAluno)})

        Return oldColl

    End Function

    ''' <summary>
    ''' After an export, makes sure each enrolled student of the given classes has an exam record
    ''' for each selected discipline. Empty non-external records of the affected teaching levels are
    ''' deleted first. Records are then created only for student, year, discipline and school
    ''' combinations that do not exist yet.
    ''' </summary>
    Public Sub SetStudentsToExamsAfterExportingENEB_PFEB(pksTurmas As IEnumerable(Of Integer), Optional is9ano As Boolean = False)

        Using disciplinasDT As DataTable = GetDTDisciplinasExames(pksTurmas, is9ano)

            ' Teaching levels are derived from the Fk_Ano values of the rows; they scope both the
            ' delete and the existing-record check.
            Dim hashAnos = UtilService.HashNomeAnoEscolar(disciplinasDT.Distinct("Fk_Ano"))

            Dim pksNivelEnsino = hashAnos.Select(Function(x) x.Value.Fk_NivelEnsino)

            DeleteEmptyENEB_PFEBData(pksNivelEnsino)

            ' Existing non-external records are loaded once and scanned in memory for each row, so
            ' duplicates are skipped without a query per row.
            Dim examesExistentes = DB.Select().From(RegistoExame.Schema).Where(RegistoExame.Columns.AlunoExterno).IsEqualTo(0).And(RegistoExame.Columns.Fk_NivelEnsino).In(pksNivelEnsino).ExecuteAsCollection(Of RegistoExameCollection)().ToList()

            Dim examesColl As New RegistoExameCollection

            For Each discRow As DataRow In disciplinasDT.Rows

                Dim fkAluno = CInt(discRow("Fk_Aluno"))
                Dim anoLectivo = CInt(discRow("AnoLectivo"))
                Dim fkDisciplina = CInt(discRow("Fk_Disciplina"))
                Dim fkEscola = CInt(discRow("Fk_Escola"))

                If examesExistentes.Where(Function(x) x.Fk_Aluno = fkAluno AndAlso x.AnoLectivo = anoLectivo AndAlso x.Fk_Disciplina = fkDisciplina AndAlso x.Fk_Escola = fkEscola).Count > 0 Then Continue For

                Dim anoEscolar = hashAnos(DataRows.Try(discRow, "Fk_Ano", 0))

                Dim exame As New RegistoExame
                exame.AlunoExterno = False
                exame.AnoLectivo = anoLectivo
                exame.DataExame = Now
                exame.Fk_Aluno = fkAluno
                exame.Fk_Disciplina = fkDisciplina
                exame.Fk_Escola = fkEscola
                exame.Fk_NivelEnsino = anoEscolar.Fk_NivelEnsino
                ' New records get -2 in both phases. DeleteEmptyENEB_PFEBData removes only grades
                ' that are null or 0, so these records survive the next run.
                exame.NotaExame1Fase = -2
                exame.NotaExame2Fase = -2

                examesColl.Add(exame)
            Next

            examesColl.BatchSave("19698FE7-F4D1-4C3C-B27B-C59505D6E947")

        End Using

    End Sub

    ''' <summary>
    ''' Returns distinct student, discipline, school, year and school-year rows for disciplines 4, 5
    ''' and 168 in courses with CursoOficial 0. With is9ano, discipline 379 is also accepted, the
    ''' join goes through the enrolment line's shift offer, and only enrolment lines in situation 1
    ''' count.
    ''' </summary>
    Private Function GetDTDisciplinasExames(pksTurmas As IEnumerable(Of Integer), is9ano As Boolean) As DataTable

        If is9ano Then
            Return DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                             MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                             Curso.Fk_EscolaColumn.QualifiedName & " Fk_Escola",
                             Turma.Columns.AnoLectivo & " AnoLectivo",
                             Turma.Columns.Fk_Ano & " Fk_Ano").
                From(Turma.Schema).
                InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                Where(Turma.Columns.Pk_Turma).In(pksTurmas).
                And(MatrizCurricular.Columns.Fk_Disciplina).In(4, 5, 168, 379).
                And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
                And(LinhaMatricula.Columns.Fk_SituacaoMatricula).In(1).
                And(Curso.Columns.CursoOficial).IsEqualTo(0).
                ExecuteDataSet().Tables(0)
        Else
            Return DB.Select("DISTINCT " & Matricula.Columns.Fk_Aluno & " Fk_Aluno",
                             MatrizCurricular.Columns.Fk_Disciplina & " Fk_Disciplina",
                             Curso.Fk_EscolaColumn.QualifiedName & " Fk_Escola",
                             Turma.Columns.AnoLectivo & " AnoLectivo",
                             Turma.Columns.Fk_Ano & " Fk_Ano").
                From(Turma.Schema).
                InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).
                InnerJoin(OfertaCurricular.Fk_TurmaColumn, Matricula.Fk_TurmaColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).
                InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).
                Where(Turma.Columns.Pk_Turma).In(pksTurmas).
                And(MatrizCurricular.Columns.Fk_Disciplina).In(4, 5, 168).
                And(Matricula.Columns.Fk_SituacaoDaMatricula).In(1, 6).
                And(Curso.Columns.CursoOficial).IsEqualTo(0).
                ExecuteDataSet().Tables(0)
        End If

    End Function

    ''' <summary>
    ''' Removes non-external exam records of the given levels whose two phase grades are both null
    ''' or 0; records holding any other value, including -2, are kept.
    ''' </summary>
    Private Sub DeleteEmptyENEB_PFEBData(pksNivelEnsino As IEnumerable(Of Integer))

        SQL.X(ConnString.SubsonicProviderHelpers.Basico,
              "DELETE " & Tables.RegistoExame & " WHERE " & RegistoExame.Columns.AlunoExterno & " = 0" &
              " AND ISNULL(" & RegistoExame.Columns.NotaExame1Fase & ", 0) = 0" &
              " AND ISNULL(" & RegistoExame.Columns.NotaExame2Fase & ", 0) = 0" &
              " AND " & RegistoExame.Columns.Fk_NivelEnsino & " IN " & GLOBAL_.UtilService.BuildIN(pksNivelEnsino, ""),
              SQL.EmptyParam)

    End Sub

    ''' <summary>
    ''' Keys are Matricula primary keys and values are the pass flag. Each existing enrolment is
    ''' logged and gets TransitaExtenso; when it is in situation 6, it moves to situation 1 and its
    ''' situation date is cleared. TransitaAno on all its lines is updated immediately, while the
    ''' Matricula changes are saved together in one batch at the end.
    ''' </summary>
    Public Sub SetIfStudentsAreAprovedAfterImp(alunos As Dictionary(Of Integer, Boolean), user As String, ip As String)

        Dim matricColl As New MatriculaCollection

        Dim uptLineQuery As String = "UPDATE " & Tables.LinhaMatricula & " SET " & LinhaMatricula.Columns.TransitaAno &
                                    " = @transita WHERE " & LinhaMatricula.Columns.Fk_Matricula & " = @pkMatric "

        Dim uS = New GLOBAL_.UtilService
        Dim matService As New MatriculaService

        Dim log = New LogService(user, ip)

        For Each pair In alunos

            Dim matric = New Matricula(pair.Key)

            'Pode existir matrículas que não existem na BD.

            If matric.IsNew Then Continue For

            log.SetLog(Of Matricula)("1B9C83B2-A7C8-4BB6-B59E-70322A989EA8", matric)

            Dim stringTransExtenso As String = "Não Aprovado"
            Dim intTransita = 0

            If pair.Value Then
                stringTransExtenso = "Aprovado"
                intTransita = 1
            End If

            matric.TransitaExtenso = stringTransExtenso

            If matric.Fk_SituacaoDaMatricula = 6 Then
                matric.Fk_SituacaoDaMatricula = 1
                matric.DataSituacaoDaMatriculaHasValue = False
            End If

            ' When this check returns true, the enrolment is skipped and neither it nor its lines
            ' are written, although its log entry was already recorded.
            If matService.VerificaSeMatriculaJaExisteAntesUpsert(pair.Key, matric.Fk_Aluno, matric.Fk_Turma, matric.Fk_SituacaoDaMatricula) Then Continue For

            matricColl.Add(matric)

            SQL.X(BdItem.Basico, uptLineQuery, SQL.Parameter("transita", intTransita), {SQL.Parameter("pkMatric", pair.Key)})


        Next

        matricColl.BatchSave(UtilService.BuildBySubSonic(user, ip, 50))

    End Sub

#End Region

#Region "Equivalência Notas"

    ''' <summary>
    ''' Equivalence rows for one teaching level and school year, read straight into DTOs.
    ''' </summary>
    Public Function GetEquivalenciaNotas(anoLectivo As Integer, fkNivelEnsino As Integer) As List(Of DTOEquivalenciaNota)

        Return DB.Select().From(EquivalenciaNotasENE.Schema).Where(EquivalenciaNotasENE.Columns.Fk_NivelEnsino).IsEqualTo(fkNivelEnsino).And(EquivalenciaNotasENE.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteTypedList(Of DTOEquivalenciaNota)()

    End Function

    ''' <summary>
    ''' Each DTO is loaded by its key, overwritten field by field and saved on its own.
    ''' </summary>
    Public Sub SaveEquivalenciaNotas(notas As List(Of DTOEquivalenciaNota), user As String, ip As String)
        For Each dto In notas
            Dim dal = New EquivalenciaNotasENE(dto.PK_EquivalenciaNotasENE)
            dal.AnoLectivo = dto.AnoLectivo
            dal.Fk_NivelEnsino = dto.FK_NivelEnsino
            dal.Nota = dto.Nota
            dal.NotaENE = dto.NotaENE
            dal.Save(UtilService.BuildBySubSonic(user, ip, 50))

        Next
    End Sub

    ''' <param name="pksTurmas">Necessidade de um PK_Turma para que o método encontre os PKs dos níveis de ensino.</param>
    Public Function GetEquivalencias(pksTurmas As List(Of Integer)) As Dictionary(Of Integer, IEnumerable(Of Tuple(Of String, String)))

        ' Maps each class key to its (Nota, NotaENE) pairs for the class's teaching level and
        ' school year, using two service lookups per class to find those values.
        Dim dict As New Dictionary(Of Integer, IEnumerable(Of Tuple(Of String, String)))

        Dim curServ As New CurriculosService
        Dim turmServ As New TurmaService

        For Each pkTurma In pksTurmas

            Dim fkNivEnsino = curServ.DaIDNivelEnsinoPelaTurma(pkTurma)
            Dim anoLec = turmServ.Get_AnoLectivo(pkTurma).Ano

            Dim dtos As List(Of DTOEquivalenciaNota) = GetEquivalenciaNotas(anoLec, fkNivEnsino)

            dict(pkTurma) = dtos.Select(Function(x) Tuple.Create(x.Nota, x.NotaENE))

        Next

        Return dict

    End Function

#End Region

#Region "Códigos ENEB"

    ''' <summary>
    ''' Maps the first 8 characters of OutroDocIdent to the process number as text, for students
    ''' with document type 1 or 5 whose truncated number is in the given list. When two students
    ''' share a number, the last row read wins.
    ''' </summary>
    Public Function GetProcessosByIds(numDocIdent As IEnumerable(Of String)) As Dictionary(Of String, String)

        Dim hashNIFProc As New Dictionary(Of String, String)

        Using idAluDT As DataTable = SQL.Q(ConnString.SubsonicProviderHelpers.Ident, DALIDENT.DB.Select("CAST(" & DALIDENT.IdentAluno.Columns.NumeroProcesso & " AS VARCHAR(50)) Processo",
                         "LEFT(" & DALIDENT.IdentAluno.Columns.OutroDocIdent & ", 8) DocIdent").From(DALIDENT.IdentAluno.Schema).BuildSqlStatement &
             " WHERE LEFT(" & DALIDENT.IdentAluno.Columns.OutroDocIdent & ", 8) IN " & GLOBAL_.UtilService.BuildIN(numDocIdent) & " AND " & DALIDENT.IdentAluno.Columns.Id_TipoDocIdent & " IN (1, 5)", SQL.EmptyParam)
            For Each nifRow As DataRow In idAluDT.Rows
                hashNIFProc(DataRows.Try(nifRow, "DocIdent")) = DataRows.Try(nifRow, "Processo")
            Next
        End Using

        Return hashNIFProc

    End Function

    ''' <summary>
    ''' Maps each internal code of the school year to its student's process number, or to an empty
    ''' string when the identity row is missing. An empty input returns at once without querying.
    ''' </summary>
    Public Function GetProcessosByCodigosInternos(codInterno As IEnumerable(Of String), anoLectivo As Integer) As Dictionary(Of String, String)

        Dim hashCodProc As New Dictionary(Of String, String)

        If codInterno.Count = 0 Then Return hashCodProc

        Using numIntTable = DB.Select(NumeroInternoENE.Columns.Codigo & " Cod", NumeroInternoENE.Columns.Fk_Aluno & " FK_Aluno").From(NumeroInternoENE.Schema).
            Where(NumeroInternoENE.Columns.Codigo).In(codInterno).
            And(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(anoLectivo).
            ExecuteDataSet.Tables(0)

            Using idAluDT As DataTable = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pk_IdentAluno & " PK", DALIDENT.IdentAluno.Columns.NumeroProcesso & " Processo").From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).In(numIntTable.Distinct("FK_Aluno")).ExecuteDataSet.Tables(0)

                For Each nifRow As DataRow In numIntTable.Rows
                    Dim codigo = DataRows.Try(nifRow, "Cod")
                    Dim fk_aluno = DataRows.Try(nifRow, "FK_Aluno", 0)
                    Dim idAluRow = idAluDT.Select("PK = " & fk_aluno)
                    Dim numProc = ""
                    If idAluRow.Length > 0 Then numProc = CStr(idAluRow(0)("Processo"))
                    hashCodProc(codigo) = numProc
                Next
            End Using
        End Using

        Return hashCodProc

    End Function

    ''' <summary>
    ''' Picks the code set from the first matching cycle of the level (first, then second, then
    ''' third) and returns its allowed discipline keys with their full names. A level in none of
    ''' these cycles gives an empty dictionary.
    ''' </summary>
    Public Function GetOficialMatrix(levelID As Integer, schoolYear As Integer, acores As Boolean) As Dictionary(Of Integer, String)
        Dim turmaServ As New TurmaServiceNovoLayout

        Dim allowed As New List(Of Integer)
        Dim reoveNivel = turmaServ.VerificaNivel(levelID)
        If reoveNivel(NivelEnsino.PriCiclo) Then
            Dim pri = New PFEBCodigosPriCiclo(schoolYear, acores)
            allowed = pri.GetProveCode().Values.ToList()
        ElseIf reoveNivel(NivelEnsino.SegCiclo) Then
            Dim seg = New ENEBCodigosSegCiclo(schoolYear, acores)
            allowed = seg.GetProveCode().Values.ToList()
        ElseIf reoveNivel(NivelEnsino.TerCiclo) Then
            Dim ter = New ENEBCodigosTerCiclo(schoolYear, acores)
            allowed = ter.GetProveCode().Values.ToList()
        End If

        Dim hashDisc = UtilService.HashDisciplinas(allowed)
        Return hashDisc.ToDictionary(Function(x) x.Key, Function(v) v.Value.NomeExtenso)
    End Function

    ''' <summary>
    ''' For non-private schools, the code of the grouping record is returned. Private schools use
    ''' their CodigoPFEB, or their own CodigoEscola when CodigoPFEB is empty.
    ''' </summary>
    Public Function GetSchoolDGAECode(schoolGroupID As Integer) As String
        Dim escolaServ As New GLOBAL_.EscolaService
        Dim escolaAgrup As New DALIDENT.EscolasAgrupamento(schoolGroupID)
        Dim escola = New DALIDENT.Escola(escolaAgrup.Fk_Escola)
        Dim bpriv As Boolean = escolaServ.VerificaEscolaPrivada(escola.CodigoEscola)
        If bpriv = False Then
            Return escolaAgrup.CodigoEscola
        Else
            Dim uS = New GLOBAL_.UtilService
            If uS.Empty(escola.CodigoPFEB) Then
                Return escola.CodigoEscola
            Else
                Return escola.CodigoPFEB
            End If
        End If
    End Function

    ''' <summary>
    ''' Lists every internal code of the school year with its student's name. Codes whose student
    ''' has no identity row are left out, and a year with no codes returns without querying
    ''' identities.
    ''' </summary>
    Public Function GetInternalCodesAvailableTo(schoolYear As Integer) As List(Of StudentPlusInternalCode)
        Dim codes = New List(Of StudentPlusInternalCode)
        Dim numInt = New NumeroInternoENECollection().Where(NumeroInternoENE.Columns.AnoLectivo, schoolYear).Load()
        If numInt.Count = 0 Then
            Return codes
        End If
        Dim idents = New DALIDENT.IdentAlunoCollection().Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, numInt.Select(Function(x) x.Fk_Aluno)).Load()
        For Each student In idents
            For Each num In numInt.Where(Function(x) x.Fk_Aluno = student.Pk_IdentAluno)
                codes.Add(New StudentPlusInternalCode() With
                          {
                              .IdCode = num.Pk_NumeroInternoEnes,
                              .Code = num.Codigo,
                              .Name = student.Nome
                              })
            Next
        Next
        Return codes
    End Function

    ''' <summary>
    ''' The row is loaded and logged before the delete, so the log keeps its last values.
    ''' </summary>
    Public Sub DeleteInternalCode(id As Integer, user As String, ip As String)
        Dim log As New LogService(user, ip)
        log.SetLog(Of NumeroInternoENE)("4782A9A6-AA76-4FFB-8733-0BB7BD052FD9", New NumeroInternoENE(id))
        NumeroInternoENE.Delete(id)
    End Sub

#End Region

End Class
End Namespace
