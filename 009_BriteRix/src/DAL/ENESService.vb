' Builds the ENES student export for one school year. DaListaAlunosExportarEnes gathers the
' enrolled students and their class data into DTOs, and ExpAlunos and ExpAlunosMora turn such a
' list into fixed-width text records, one string per student whose identification row is found.
' Both exporters read identification data with raw SQL through the identification provider's
' connection string, and ExpAlunosMora also reads lookup tables through the general provider. ENES
' course codes kept in CursosENE are read by DaCodigoCursoENES and maintained through
' DaListaEquivalenciaCursoCodEnes and GuardaCodigo. Per-year internal numbers, loaded by
' CarregaNInterno and saved by GuardaNInterno, can replace the identity document in the list and
' in the exports.
Imports SubSonic
Imports System.Data
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs
Imports BriteRix.DALIDENT

Namespace DAL
Public Class ENESService

#Region "Listas"


    Public Function DaListaAlunosExportarEnes(ByVal AnoLectivo As Integer) As List(Of DTOAlunoParaENES)
        Dim listaDTOEnes As New List(Of DTOAlunoParaENES)
        Dim us As New UtilService


        ' Joins each enrolment through its enrolment lines, shift offers and curricular offers to
        ' class, course and school-year name, and keeps only classes of the given year. Grouping
        ' every selected column yields one row per distinct student, class and year combination,
        ' so a student found in two classes appears twice.
        Dim dt As DataTable = DB.Select(New SubSonic.Aggregate(Matricula.Fk_AlunoColumn, "FK_Aluno", AggregateFunction.GroupBy),
                                        New SubSonic.Aggregate(Turma.DesignacaoColumn, "Turma", AggregateFunction.GroupBy),
                                        New SubSonic.Aggregate(NomeAnoEscolar.DesignacaoColumn, "Ano", AggregateFunction.GroupBy),
                                        New SubSonic.Aggregate(Turma.AnoLectivoColumn, AggregateFunction.GroupBy),
                                        New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy),
                                        New SubSonic.Aggregate(Curso.Fk_SistemaEnsinoColumn, AggregateFunction.GroupBy),
                                        New SubSonic.Aggregate(Turma.Fk_AnoColumn, AggregateFunction.GroupBy)
                                    ).From(Matricula.Schema).InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(NomeAnoEscolar.Pk_NomeAnoEscolarColumn, Turma.Fk_AnoColumn
                                    ).Where(Turma.Columns.AnoLectivo).IsEqualTo(AnoLectivo).ExecuteDataSet.Tables(0)

        ' Student ids from the result feed a single IN query below, rather than one lookup per
        ' row.
        Dim listaIDAluno = dt.Distinct(Matricula.Columns.Fk_Aluno)

        Dim listaAlunos = (New IdentAlunoCollection).Where(IdentAluno.Columns.Pk_IdentAluno, SubSonic.Comparison.In, listaIDAluno).Load.GetList

        For Each r As DataRow In dt.Rows
            Dim idAluno = r.Try(Of Integer)("FK_Aluno", 0)


            ' Each grouped student id is expected to have an identification record loaded above;
            ' a student without one is skipped, as in the export.
            Dim ident = listaAlunos.Find(Function(x) x.Pk_IdentAluno = idAluno)
            If ident Is Nothing Then Continue For

            ' The document type label starts from the identification record and is replaced below
            ' when an internal number exists.
            Dim tipodoc = New UtilService().DaTipoIdentificacao(ident.Id_TipoDocIdent, True)
            Dim nInterno As NumeroInternoENE = CarregaNInterno(idAluno, AnoLectivo)
            Dim doc = ident.OutroDocIdent

            ' CarregaNInterno never returns Nothing; an unsaved instance (IsNew) means no internal
            ' number is stored for this student and year.
            If Not nInterno.IsNew Then
                tipodoc = "Nº Interno"
                doc = nInterno.Codigo
            End If

            Dim turma As String = ""
            ' Only years "10", "11" and "12" get a class label, for example Ano "11" and Turma "A"
            ' give "2(11 A)"; any other year leaves the label empty.
            Select Case r.Try(Of String)("Ano", "")
                Case "10"
                    turma = "1(10 " & r.Try(Of String)("Turma", "") & ")"
                Case "11"
                    turma = "2(11 " & r.Try(Of String)("Turma", "") & ")"
                Case "12"
                    turma = "3(12 " & r.Try(Of String)("Turma", "") & ")"
            End Select

            listaDTOEnes.Add(New DTOAlunoParaENES(ident.Id_TipoDocIdent, tipodoc, doc, ident.Nome, ident.Pk_IdentAluno, ident.NumeroProcesso, turma, r.Try(Of Integer)("IDTurma", 0)))

        Next


        Return listaDTOEnes
    End Function

#End Region
#Region "Codigo ENES"
    Public Function DaCodigoCursoENES(ByVal IDTurma As Integer) As String
        ' Walks from the class's curricular offers to the course and its CursosENE row; grouping
        ' collapses duplicates, and only the first column of the first row is used.
        Dim s As DataSet = DB.Select(New SubSonic.Aggregate(CursosENE.CodigoENESColumn, "Codigo", AggregateFunction.GroupBy),
                                     New SubSonic.Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy)
                                    ).From(OfertaCurricular.Schema).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Curso.Pk_CursoColumn, MatrizCurricular.Fk_CursoColumn).InnerJoin(CursosENE.Fk_CursoColumn, Curso.Pk_CursoColumn
                                    ).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).ExecuteDataSet()

        ' "000" is returned both when no course code is linked to the class and when the code is
        ' null, so callers always get a string.
        If s.Tables(0).Rows.Count = 0 Then Return "000"
        If s.Tables(0).Rows(0)(0) Is DBNull.Value Then Return "000"

        Return CStr(s.Tables(0).Rows(0)(0))
    End Function

    Public Function DaListaEquivalenciaCursoCodEnes() As List(Of DTOCursoEquivalenciaENES)
        Dim d As New List(Of DTOCursoEquivalenciaENES)
        Dim us As New UtilService

        ' The left outer join keeps courses without an ENES code, so every course appears and the
        ' missing code falls back to the empty string given below.
        Dim dt As DataTable = DB.Select(Curso.Columns.Pk_Curso, Curso.Columns.Nome, CursosENE.Columns.CodigoENES
                                    ).From(Curso.Schema).LeftOuterJoin(CursosENE.Fk_CursoColumn, Curso.Pk_CursoColumn
                                    ).ExecuteDataSet.Tables(0)

        ' An empty table returns the same empty list the loop would produce.
        If dt.Rows.Count = 0 Then Return d

        For Each r As DataRow In dt.Rows
            d.Add(New DTOCursoEquivalenciaENES(us.TryGetValue(Of Integer)(r(Curso.Columns.Pk_Curso), 0),
                                               us.TryGetValue(Of String)(r(Curso.Columns.Nome), ""),
                                               us.TryGetValue(Of String)(r(CursosENE.Columns.CodigoENES), "")))
        Next

        Return d
    End Function

    Public Sub GuardaCodigo(ByVal idCurso As Integer, ByVal codEnes As String)
        ' Loads the CursosENE row whose Fk_Curso matches, so Save updates that row when it exists
        ' and inserts a new one otherwise, keeping one code per course.
        Dim ensec As New CursosENE(CursosENE.Columns.Fk_Curso, idCurso)

        ensec.Fk_Curso = idCurso
        ensec.CodigoENES = codEnes
        ensec.Save()
    End Sub
#End Region

#Region "Exportar"

    Public Function ExpAlunos(ByVal lista As List(Of DTOAlunoParaENES), ByVal anoLectivo As Integer) As List(Of String)

        Dim us As New UtilService
        Dim s As String

        Dim lb As New List(Of String)
        Dim subL As New List(Of String)

        ' Identification rows are read through this connection string by the raw query inside the
        ' loop.
        s = DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString

        Dim Codigo_Curso, Nome_Curso, Cod_Entidade, SEXO, DATA_NASCIMENTO, tipodoc, BI, nome, NOME1, NOME2, NOME3, nomepronome, Turno, Academia, Turma, Dom, DtBI, AnoLectivo_1, Rubrica, SituacaoAluno As String

        Dim CursoBase As Curso
        Dim aux As DTOAlunoParaENES
        Dim dataNasc As Date
        Dim DtBI_1, SEXO_1 As String
        Dim IdCurso As Integer

        For Each aux In lista
            Dim InOutCMD As String
            InOutCMD = "SELECT NOME, SEXO, NASCIMENTO, BI, NumeroProcesso, OutroDocIdent, Cedula, Passaporte, ID_TipoDocIdent FROM I_IdentAluno WHERE Pk_IdentAluno = " & aux.IDAluno

            Dim dt As DataTable = us.GetDataSet(s, InOutCMD).Tables(0)

            ' A student without an identification row is left out of the result, so the output can
            ' be shorter than the input list.
            If dt.Rows.Count = 0 Then Continue For

            ''--------------------------COLUNAS 1-9--------------------------------------
            BI = Left("", 9).PadLeft(9, " ")
            Turma = Left("", 4).PadRight(4, " ")
            tipodoc = Left("1", 1).PadRight(1, " ")

            ' Chooses the 9-character document field and the 1-character type flag. A document
            ' number keeps its first 8 characters, right-aligned in 9: "123456789" becomes "
            ' 12345678". Passport and identity card leave the field blank, and unknown types blank
            ' the flag.
            Select Case CInt(dt.Rows(0)("ID_TipoDocIdent"))
                Case 1 'BI
                    If CStr(dt.Rows(0)("OutroDocIdent")) <> "" Then BI = Left(CStr(dt.Rows(0)("OutroDocIdent")), 8).PadLeft(9, " ")
                Case 2 'PASSAPORTE
                    BI = Left("", 8).PadLeft(9, " ")
                    tipodoc = " "
                Case 3 'CEDULA DE IDENTIFICACAO
                    BI = Left("", 8).PadLeft(9, " ")
                    tipodoc = " "

                Case 5 'OUTRO DOCUMENTO
                    If CStr(dt.Rows(0)("OutroDocIdent")) <> "" Then
                        BI = Left(CStr(dt.Rows(0)("OutroDocIdent")), 8).PadLeft(9, " ")
                        ' For type 5 with more than 8 characters, the last 4 also fill the
                        ' 4-character field after the document, so "123456789" gives " 12345678"
                        ' then "6789".
                        If CStr(dt.Rows(0)("OutroDocIdent")).Length > 8 Then
                            Turma = Right(CStr(dt.Rows(0)("OutroDocIdent")), 4).PadRight(4, " ")
                        End If
                    End If
                Case 9
                    tipodoc = Left("9", 1).PadRight(1, " ")
                    If CStr(dt.Rows(0)("OutroDocIdent")) <> "" Then BI = Left(CStr(dt.Rows(0)("OutroDocIdent")), 8).PadLeft(9, " ")

                Case Else
                    tipodoc = " "
            End Select

            ' For every type except 1 and 5, a stored internal number for this year overrides the
            ' document field and sets the flag to "9".
            If Not {1, 5}.Contains(CInt(dt.Rows(0)("ID_TipoDocIdent"))) Then
                Dim numeroint = DB.Select().From(NumeroInternoENE.Schema).Where(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(NumeroInternoENE.Columns.Fk_Aluno).IsEqualTo(aux.IDAluno).ExecuteSingle(Of NumeroInternoENE)()

                If Not numeroint Is Nothing Then
                    BI = Left(numeroint.Codigo, 8).PadLeft(9, " ")
                    tipodoc = "9"
                End If
            End If

            ''------------------------FIM COLUNAS 1-9---------------

            nome = CStr(dt.Rows(0)("NOME"))

            Dim nome_arr() = nome.Split(" "c)

            Dim Nomestr As String = ""

            ' Rebuilding the name from its non-empty parts collapses repeated spaces, so "  Ana
            ' Maria " becomes "Ana Maria" before being cut or padded to 60 characters.
            For i = 0 To nome_arr.Length - 1
                If Trim(nome_arr(i)) = "" Then Continue For
                Nomestr = Nomestr & Trim(nome_arr(i)) & " "
            Next

            nome = Left(Trim(Nomestr), 60).PadRight(60, " ")

            ''--------------------------COLUNAS 42-50----------------------------------

            dataNasc = If(Not IsDate(dt.Rows(0)("NASCIMENTO")), New Date(1900, 1, 1), CDate(dt.Rows(0)("NASCIMENTO")))

            ' A missing or unparsable birth date becomes the 1900-01-01 marker and then an empty
            ' string, which pads to 8 spaces; otherwise the date is written as yyyymmdd, so 7
            ' March 2005 gives "20050307".
            DATA_NASCIMENTO = If(dataNasc = New Date(1900, 1, 1), "", dataNasc.Year.ToString & dataNasc.Month.ToString.PadLeft(2, "0"c) & dataNasc.Day.ToString.PadLeft(2, "0"c))

            DtBI = Left(Trim(DATA_NASCIMENTO), 8).PadRight(8, " ")

            ' The sex column is read directly with CStr, so a null value raises an error instead
            ' of producing a blank.
            SEXO = Left(CStr(dt.Rows(0)("Sexo")), 1).PadRight(1, " ")

            ''--------------------------FIM COLUNAS 42-50----------------------------------

            ''--------------------------COLUNAS 51-90----------------------------------
            Dim CursoService As New CursoService


            IdCurso = CursoService.DaIDCursoPelaTurma(aux.IDTurma)

            CursoBase = New Curso(IdCurso)

            Nome_Curso = Left(CursoBase.Nome, 6).PadRight(6, " ")

            ' Only 3 characters of the ENES code are kept; a class with no code gets "000".
            Codigo_Curso = Left(DaCodigoCursoENES(aux.IDTurma), 3).PadRight(3, " ")

            AnoLectivo_1 = Left(Trim(anoLectivo.ToString), 4).PadRight(4, " ")

            Cod_Entidade = Left("", 20).PadRight(20, " ")

            Dom = Left(Trim(CStr(dt.Rows(0)("NumeroProcesso"))), 10).PadRight(10, " ")

            Rubrica = Left("", 9).PadRight(9, " ")

            ''--------------------------FIM COLUNAS 51-90----------------------------------


            Dim MatriculaService As New MatriculaService


            Dim idMatricula As Integer = MatriculaService.DaIDMatriculaAluno(aux.IDAluno, aux.IDTurma)

            Dim MatriculaBase As New Matricula(idMatricula)

            Dim escalao As String = MatriculaBase.EscalaoAse
            Dim escalaoAS As String = "N"

            ' Matching is exact and case-sensitive: "A", "POPHA" or "POPH A" give "A", the B
            ' variants give "B", and anything else, including an empty value, gives "N".
            If {"A", "POPHA", "POPH A"}.Contains(escalao) Then escalaoAS = "A"
            If {"B", "POPHB", "POPH B"}.Contains(escalao) Then escalaoAS = "B"

            SituacaoAluno = Left(escalaoAS, 1).PadRight(1, " ")

            ' Every piece is cut and padded to a fixed width, so each record is 136 characters
            ' long; the order here, not the order of the assignments above, sets the layout.
            subL.Add(BI + Turma + tipodoc + nome + DtBI + SEXO + Codigo_Curso + AnoLectivo_1 + Nome_Curso + Cod_Entidade + Dom + Rubrica + SituacaoAluno)

        Next

        Return subL

    End Function

    Public Function ExpAlunosMora(ByVal lista As List(Of DTOAlunoParaENES), ByVal anoLectivo As Integer) As List(Of String)

        Dim us As New UtilService
        Dim s As String
        Dim sGeral As String

        Dim lb As New List(Of String)
        Dim subL As New List(Of String)

        ' Student data comes from the identification connection; archive, parish and postal-code
        ' lookups use the general one.
        s = DataService.GetInstance("SubSonicProviderIdentificacao").DefaultConnectionString
        sGeral = DataService.GetInstance("SubSonicProvider").DefaultConnectionString

        Dim t As Date
        Dim Codigo_Curso, Nome_Curso, Cod_Entidade, SEXO, DATA_NASCIMENTO, tipodoc, BI, nome, NOME1, NOME2, NOME3, nomeAproximado, nascimento, Turno, Academia, Turma, Dom, DtBI, AnoLectivo_1, Rubrica, SituacaoAluno, Residencia, CodPostal, CP3, Telefone As String
        Dim CursoBase As Curso
        Dim aux As DTOAlunoParaENES
        Dim dataNasc As Date
        Dim DtBI_1, SEXO_1 As String
        Dim IdCurso As Integer
        Dim idArquivo, idCodigoPostal As Integer


        Dim dt1 As DataTable


        For Each aux In lista
            Dim InOutCMD As String
            InOutCMD = "SELECT BI, DATA_BI, ID_Arquivo, PAI, MAE, ID_Freguesia_Residencia, ID_Codigo_Postal, RESIDENCIA, TELEFONE1, OutroDocIdent, ID_TipoDocIdent, Passaporte FROM I_IdentAluno WHERE Pk_IdentAluno = " & aux.IDAluno

            Dim dt As DataTable = us.GetDataSet(s, InOutCMD).Tables(0)

            If dt.Rows.Count = 0 Then Continue For

            ' Unlike ExpAlunos, the blank document field starts left-aligned, though both blank
            ' values are 9 spaces.
            BI = Left("", 9).PadRight(9, " ")
            Turma = Left("", 4).PadRight(4, " ")


            tipodoc = Left("1", 1).PadRight(1, " ")


            Select Case CInt(dt.Rows(0)("ID_TipoDocIdent"))
                Case 1 'BI
                    If CStr(dt.Rows(0)("OutroDocIdent")) <> "" Then BI = Left(CStr(dt.Rows(0)("OutroDocIdent")), 8).PadLeft(9, " ")
                Case 2 'PASSAPORTE
                    BI = Left("", 8).PadLeft(9, " ")
                    tipodoc = " "
                Case 3 'CEDULA DE IDENTIFICACAO
                    BI = Left("", 8).PadLeft(9, " ")
                    tipodoc = " "

                Case 5 'OUTRO DOCUMENTO
                    If CStr(dt.Rows(0)("OutroDocIdent")) <> "" Then
                        BI = Left(CStr(dt.Rows(0)("OutroDocIdent")), 8).PadLeft(9, " ")
                        If CStr(dt.Rows(0)("OutroDocIdent")).Length > 8 Then
                            Turma = Right(CStr(dt.Rows(0)("OutroDocIdent")), 4).PadRight(4, " ")
                        End If

                    End If
                Case 9
                    tipodoc = Left("9", 1).PadRight(1, " ")
                    If CStr(dt.Rows(0)("OutroDocIdent")) <> "" Then BI = Left(CStr(dt.Rows(0)("OutroDocIdent")), 8).PadLeft(9, " ")

                Case Else
                    tipodoc = " "
            End Select

            If Not {1, 5}.Contains(CInt(dt.Rows(0)("ID_TipoDocIdent"))) Then
                Dim numeroint = DB.Select().From(NumeroInternoENE.Schema).Where(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(NumeroInternoENE.Columns.Fk_Aluno).IsEqualTo(aux.IDAluno).ExecuteSingle(Of NumeroInternoENE)()

                If Not numeroint Is Nothing Then
                    BI = Left(numeroint.Codigo, 8).PadLeft(9, " ")
                    tipodoc = "9"
                End If
            End If


            ' Here the 8-character date is the document date DATA_BI, using the same 1900-01-01
            ' marker for missing values.
            t = If(Not IsDate(dt.Rows(0)("DATA_BI")), New Date(1900, 1, 1), CDate(dt.Rows(0)("DATA_BI")))

            DATA_NASCIMENTO = If(t = New Date(1900, 1, 1), "", t.Year.ToString & t.Month.ToString.PadLeft(2, "0"c) & t.Day.ToString.PadLeft(2, "0"c))

            DtBI = Left(Trim(DATA_NASCIMENTO), 8).PadRight(8, " ")

            idArquivo = us.TryGetValue(Of Integer)(dt.Rows(0)("ID_Arquivo"), 0)

            InOutCMD = "SELECT Descr FROM D_ArquivoIdentificacao WHERE PK_ArquivoIdentificacao = " & idArquivo

            dt1 = us.GetDataSet(sGeral, InOutCMD).Tables(0)

            Codigo_Curso = Left("", 20).PadRight(20, " ")

            ' The archive description fills the 20-character field only when the student has a
            ' non-zero archive id and a matching row exists.
            If dt1.Rows.Count > 0 AndAlso idArquivo <> 0 Then

                Codigo_Curso = Left(us.TryGetValue(Of String)(dt1.Rows(0)("Descr"), ""), 20).PadRight(20, " ")


            End If

            ' These two 60-character fields carry the father's and mother's names, despite the
            ' variable names.
            Nome_Curso = Left(us.TryGetValue(Of String)(dt.Rows(0)("PAI"), ""), 60).PadRight(60, " ")

            SEXO = Left(us.TryGetValue(Of String)(dt.Rows(0)("MAE"), ""), 60).PadRight(60, " ")

            AnoLectivo_1 = Left("", 40).PadRight(40, " ")

            Turno = Left("", 4).PadRight(4, " ")

            Dim idFreguesia = us.TryGetValue(Of Integer)(dt.Rows(0)("ID_Freguesia_Residencia"), 0)

            If idFreguesia <> 0 Then

                InOutCMD = "SELECT CodFreg, Freguesia FROM D_FreguesiasMISI WHERE Pk_FreguesiasMISI = " & idFreguesia

                Dim dt2 As DataTable = us.GetDataSet(sGeral, InOutCMD).Tables(0)

                If dt2.Rows.Count > 0 Then
                    Dim comp As String = CStr(dt2.Rows(0)(0))
                    ' The first 4 characters of the parish code and the parish name, cut to 40,
                    ' fill two fields; without a parish both stay blank.
                    Turno = Left(Mid(comp, 1, 4), 4).PadRight(4, " ")
                    AnoLectivo_1 = Left(Trim(CStr(dt2.Rows(0)("Freguesia"))), 40).PadRight(40, " ")
                End If

            End If

            ' A parish code of "9901" is written out as "9999".
            If Turno = "9901" Then
                Turno = "9999"
            End If
            ' The residence is cut to 40 characters before line breaks are replaced; each CR LF
            ' pair becomes two spaces, so the width stays at 40.
            Residencia = Left(us.TryGetValue(Of String)(dt.Rows(0)("RESIDENCIA"), ""), 40).PadRight(40, " ").Replace(vbCrLf, "  ")
            nomeAproximado = Left("", 40).PadRight(40, " ")
            idCodigoPostal = us.TryGetValue(Of Integer)(dt.Rows(0)("ID_Codigo_Postal"), 0)
            CodPostal = Left("", 4).PadRight(4, " ")
            CP3 = Left("", 3).PadRight(3, " ")
            Rubrica = Left("", 40).PadRight(40, " ")

            If idCodigoPostal <> 0 Then

                InOutCMD = "SELECT * FROM T_CODIGOS_POSTAIS WHERE ID = " & idCodigoPostal


                Dim dt2 As DataTable = us.GetDataSet(sGeral, InOutCMD).Tables(0)

                If dt2.Rows.Count > 0 Then
                    ' The postal code's first 4 characters, the 3-character suffix and a
                    ' 40-character locality are filled only when the postal-code row exists.
                    CodPostal = Left(CStr(dt2.Rows(0)("Codigo")), 4).PadRight(4, " ")

                    CP3 = Left(us.TryGetValue(Of String)(dt2.Rows(0)("CP3"), ""), 3).PadRight(3, " ")
                    Rubrica = Left(us.TryGetValue(Of String)(dt2.Rows(0)("Localidade"), ""), 40).PadRight(40, " ")

                End If
            End If


            SituacaoAluno = Left("", 10).PadRight(10, " ")

            Telefone = Left(us.TryGetValue(Of String)(dt.Rows(0)("TELEFONE1"), ""), 40).PadRight(40, " ")
            ' With every field at a fixed width, each record is 379 characters long.
            subL.Add(BI + tipodoc + DtBI + Codigo_Curso + Nome_Curso + SEXO + Turno + AnoLectivo_1 + Residencia + nomeAproximado + CodPostal + CP3 + Rubrica + SituacaoAluno + Telefone)

        Next

        Return subL

    End Function

#End Region

#Region "Numero Interno"
    Public Function CarregaNInterno(ByVal idAluno As Integer, ByVal anolectivo As Integer) As NumeroInternoENE
        ' Returns the first internal number stored for this student and year, if there is one.
        Dim Ninterno As NumeroInternoENE = DB.Select().From(NumeroInternoENE.Schema).Where(NumeroInternoENE.Columns.AnoLectivo).IsEqualTo(anolectivo).And(NumeroInternoENE.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteAsCollection(Of NumeroInternoENECollection)().FirstOrDefault

        If Ninterno Is Nothing Then
            ' An unsaved instance is returned instead of Nothing, so callers can read Codigo and
            ' check IsNew without a null test.
            CarregaNInterno = New NumeroInternoENE
        Else
            CarregaNInterno = Ninterno
        End If

    End Function

    Public Sub GuardaNInterno(ByVal n As NumeroInternoENE)
        GuardaNInterno(n, Nothing)
    End Sub

    ''' <summary>
    ''' As GuardaNInterno(n), recording user as the author of the change when one is given.
    ''' </summary>
    Public Sub GuardaNInterno(ByVal n As NumeroInternoENE, ByVal user As String)
        ' Loads the stored record by n's key and copies only the code, student and year onto it
        ' before saving, so no other values set on n are written.
        Dim NInterno As New NumeroInternoENE(n.Pk_NumeroInternoEnes)
        NInterno.Codigo = n.Codigo
        NInterno.Fk_Aluno = n.Fk_Aluno
        NInterno.AnoLectivo = n.AnoLectivo

        ' Saving without a user is what the single-argument overload does.
        If user Is Nothing Then NInterno.Save() Else NInterno.Save(user)

    End Sub

#End Region


End Class
End Namespace
