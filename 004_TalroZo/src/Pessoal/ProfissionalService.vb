' Imports a teacher's teaching assignments (class, subject, hour load, course) into
' PessoalActivLectiva records, with one import routine reading the Profissional database and
' another reading the Basico database. Each import first resolves every PK_Professor matching the
' tax number, then walks the assignment rows. For each row it builds a class code, reads an
' optional hour load, resolves a course ID and a subject ID in the VencimentosP tables, and saves
' the record. Course and subject IDs are found by code and, when absent, created or copied from
' the Misi source. Several branches choose their result from the prefix before '#' in the string
' returned by DaTipoDoCursoECodigoMisiPelaTurma.
Imports Microsoft.VisualBasic
Imports System.Data
Imports System.Collections.Generic
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data.DataRows
Imports MilaLia.Core.Web.DB
Imports InovarDal.SubSonicHelper
Imports InovarDal.DALVENC
Imports SQL_ = MilaLia.Core.SQL

Namespace Pessoal
''' <summary>
''' Holds no fields, so nothing is shared between calls. Each method runs its own queries through
''' SQL_.Q or SQL_.X against the connection it names.
''' </summary>
Public Class ProfissionalService
    ''' <summary>
    ''' Resolves a course code to the ID stored in ME_CursosCEF_EFA_Profissional on VencimentosP,
    ''' creating the row when none exists. Codigo is ByRef but never assigned. Da_IDCursoCEF passes
    ''' an empty name, so for a code missing from the table it gets 0 back instead of a new record.
    ''' </summary>
    Public Function DaIDCurso(ByRef Codigo As Integer, ByVal NomeCurso As String, ByVal UtilizadorLOG As String) As Integer
        Dim ID As Integer = 0
        Dim SQL As String = "SELECT ID FROM ME_CursosCEF_EFA_Profissional WHERE (CodCurso = " & Codigo & ") GROUP BY ID"
        Dim Dt As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.VencimentosP, SQL, SQL_.EmptyParam)
        ' No matching course: CreateCursoMISI either inserts one or returns 0 for code 0 or an
        ' empty name.
        If Dt.Rows.Count = 0 Then
            ID = CreateCursoMISI(Codigo, NomeCurso, UtilizadorLOG)
        Else
            ' Only the first row's ID is used; the GROUP BY merely collapses repeated IDs.
            Return Dt.Rows(0).Try("ID", 0)
        End If
        Return ID
    End Function

    ''' <summary>
    ''' Loads the entity by its CodCurso column. It saves only when that load produced a new,
    ''' unsaved object, so an existing record with the same code is returned unchanged. The save is
    ''' tagged "CreateCursoMISI - " plus the user for the audit trail.
    ''' </summary>
    Private Function CreateCursoMISI(ByVal CodigoCurso As Integer, ByVal NomeCurso As String, ByVal UtilizadorLOG As String) As Integer
        If CodigoCurso = 0 OrElse NomeCurso = "" Then
            Return 0
        End If
        Dim C As New Me_CursosCEF_Efa_Profissional(Me_CursosCEF_Efa_Profissional.Columns.CodCurso, CodigoCurso)
        If C.IsNew Then
            C.CodCurso = CodigoCurso
            C.Curso = NomeCurso
            C.Save("CreateCursoMISI - " & UtilizadorLOG)
            Return C.Id
        Else
            Return C.Id
        End If
    End Function

    ''' <summary>
    ''' Returns a string of the form prefix#number for the course of a class. Callers split on '#'
    ''' and use only the prefix ("CH", "T" or empty). For example, Codigo_Interno 204 gives "T#4",
    ''' whose prefix is "T". No row, a null code, or any code outside 200–213 yields "#0", whose
    ''' prefix is the empty string, so callers fall into their default branch.
    ''' </summary>
    Public Function DaTipoDoCursoECodigoMisiPelaTurma(ByVal IDTurma As Integer) As String
        Dim SQL As String = "SELECT C_Curso.Codigo_Interno "
        SQL += "FROM M_Turma INNER JOIN M_OfertaCurricular ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma INNER JOIN C_MatrizCurricular ON M_OfertaCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN C_Curso ON C_MatrizCurricular.FK_Curso = C_Curso.PK_Curso "
        SQL &= "WHERE (M_Turma.PK_Turma = " & IDTurma & ") "
        ' A class can link to its course through several curricular offers. Grouping keeps one row
        ' per internal code, and only the first is read.
        SQL &= "GROUP BY C_Curso.Codigo_Interno"
        Dim Dt As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.Basico, SQL, SQL_.EmptyParam)
        If Dt.Rows.Count = 0 Then
            Return "#0"
        End If
        If IsDBNull(Dt.Rows(0).Item("Codigo_Interno")) Then
            Return "#0"
        End If
        Select Case CInt(Dt.Rows(0).Item("Codigo_Interno"))
            Case 200
                Return "CH#1"
            Case 201
                Return "CH#2"
            Case 202
                Return "CH#6"
            Case 203
                Return "CH#5"
            Case 204
                Return "T#4"
            Case 205
                Return "T#9"
            Case 206
                Return "T#10"
            Case 207
                Return "T#1"
            Case 208
                Return "T#2"
            Case 209
                Return "T#3"
            Case 210
                Return "T#5"
            Case 211
                Return "T#6"
            Case 212
                Return "T#8"
            Case 213
                Return "T#7"
        End Select
        Return "#0"
    End Function

    ''' <summary>
    ''' Maps a school-year ID to a course ID. Years whose education level VerificaSeAnoCEF accepts
    ''' take the course from the class via Da_IDCursoCEF. Otherwise IDAno 1–16 map to fixed numbers.
    ''' Any other IDAno reaches the end with no Return, so the function yields the Integer default
    ''' 0. Both parameters are ByRef but are only read.
    ''' </summary>
    Public Function DaIDCursoInovarSolution(ByRef IDAno As Integer, ByRef IDTurma As Integer) As Integer
        If VerificaSeAnoCEF(IDAno) Then
            Return Da_IDCursoCEF(IDTurma)
        End If

        Select Case IDAno
            Case 1, 2, 3, 4
                Return 900000
            Case 5
                Return 911001
            Case 6
                Return 911002
            Case 7
                Return 911003
            Case 8
                Return 911004
            Case 9
                Return 921005
            Case 10
                Return 921006
            Case 11
                Return 931007
            Case 12
                Return 931008
            Case 13
                Return 931009
            Case 14
                ' Years 14–16 add the course type. If Codigo_Interno is 207, the string is "T#1",
                ' the prefix is "T" and the result is 941310. With "#0" the prefix is "", so the
                ' result is 941110.
                Dim Tipo As String = Split(DaTipoDoCursoECodigoMisiPelaTurma(IDTurma), "#")(0)
                Select Case Tipo
                    Case "T"
                        Return 941310
                    Case "CH"
                        Return 941210
                End Select
                Return 941110
            Case 15
                Dim Tipo As String = Split(DaTipoDoCursoECodigoMisiPelaTurma(IDTurma), "#")(0)
                Select Case Tipo
                    Case "T"
                        Return 941311
                    Case "CH"
                        Return 941211
                End Select
                Return 941111
            Case 16
                Dim Tipo As String = Split(DaTipoDoCursoECodigoMisiPelaTurma(IDTurma), "#")(0)
                Select Case Tipo
                    Case "T"
                        Return 941312
                    Case "CH"
                        Return 941212
                End Select
                Return 941112
        End Select
    End Function


    ''' <summary>
    ''' Reads the year's FK_NivelEnsino from D_NomeAnoEscolar on the Ident connection. It is True
    ''' only for levels 14, 15, 16 and 17, and False when the row or the value is missing.
    ''' </summary>
    Private Function VerificaSeAnoCEF(ByVal IDAno As Integer) As Boolean
        Dim SQL As String = "SELECT FK_NivelEnsino FROM D_NomeAnoEscolar WHERE (PK_NomeAnoEscolar = " & IDAno & ") GROUP BY FK_NivelEnsino"
        Dim Dt As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.Ident, SQL, SQL_.EmptyParam)
        If Dt.Rows.Count = 0 Then
            Return False
        End If
        If IsDBNull(Dt.Rows(0).Item("FK_NivelEnsino")) Then
            Return False
        End If
        Select Case CInt(Dt.Rows(0).Item("FK_NivelEnsino"))
            Case 14, 15, 16, 17
                Return True
        End Select
        Return False
    End Function


    ''' <summary>
    ''' Works in three steps across three connections. Step 1 reads the class's C_Curso row, using
    ''' the first row only. Step 2 runs when PK_Curso is still 0 and searches C_Curso by the row's
    ''' five attributes. Step 3 maps PK_Curso to CodigoCursoMISI on the Misi connection and resolves
    ''' it with DaIDCurso. Any step that finds nothing leaves the result at 0.
    ''' </summary>
    Public Function Da_IDCursoCEF(ByVal IDTurma As Integer) As Integer
        Dim IDCurso As Integer = 0
        Dim DecretoLei As String = ""
        Dim SaidaProfissional As String = ""
        Dim fk_TipoAvaliacao As Integer
        Dim Fk_NivelEnsino As Integer
        Dim Fk_CEFAreaFormacao As Integer
        Dim PK_Curso As Integer
        Dim SQL As String = "SELECT C_Curso.* "
        SQL &= "FROM M_Turma INNER JOIN M_OfertaCurricular ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma INNER JOIN C_MatrizCurricular ON M_OfertaCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN C_Curso ON C_MatrizCurricular.FK_Curso = C_Curso.PK_Curso "
        SQL &= "WHERE (M_Turma.PK_Turma = " & IDTurma & ") "
        Dim Dt As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.Basico, SQL, SQL_.EmptyParam)
        ' Each column is copied only when not null, so a missing value keeps its default of 0 or
        ' "".
        If Dt.Rows.Count <> 0 Then
            If Not IsDBNull(Dt.Rows(0).Item("PK_Curso")) Then
                PK_Curso = CInt(Dt.Rows(0).Item("PK_Curso"))
            End If
            If Not IsDBNull(Dt.Rows(0).Item("DecretoLei")) Then
                DecretoLei = CStr(Dt.Rows(0).Item("DecretoLei"))
            End If
            If Not IsDBNull(Dt.Rows(0).Item("Fk_NivelEnsino")) Then
                Fk_NivelEnsino = CInt(Dt.Rows(0).Item("Fk_NivelEnsino"))
            End If
            If Not IsDBNull(Dt.Rows(0).Item("Fk_TipoAvaliacao")) Then
                fk_TipoAvaliacao = CInt(Dt.Rows(0).Item("Fk_TipoAvaliacao"))
            End If
            If Not IsDBNull(Dt.Rows(0).Item("Fk_CEFAreaFormacao")) Then
                Fk_CEFAreaFormacao = CInt(Dt.Rows(0).Item("Fk_CEFAreaFormacao"))
            End If
            If Not IsDBNull(Dt.Rows(0).Item("SaidaProfissional")) Then
                SaidaProfissional = CStr(Dt.Rows(0).Item("SaidaProfissional"))
            End If
        End If
        ' The attribute search runs when PK_Curso was null or the join returned nothing. In the
        ' latter case every criterion is still its default: empty strings and zeros.
        If PK_Curso = 0 Then
            SQL = "SELECT PK_Curso "
            SQL &= "FROM C_Curso "
            ' Single quotes are doubled so the text values stay valid SQL string literals.
            SQL &= "WHERE (DecretoLei = '" & Replace(DecretoLei, "'", "''") & "') And (Fk_NivelEnsino = " & Fk_NivelEnsino & ") AND (Fk_TipoAvaliacao  = " & fk_TipoAvaliacao & ") And (Fk_CEFAreaFormacao = " & Fk_CEFAreaFormacao & ") AND (SaidaProfissional = '" & Replace(SaidaProfissional, "'", "''") & "') "
            SQL &= "GROUP BY PK_Curso"
            Dt = SQL_.Q(ConnString.SubsonicProviderHelpers.Basico, SQL, SQL_.EmptyParam)
            If Dt.Rows.Count <> 0 Then
                If IsDBNull(Dt.Rows(0).Item("PK_Curso")) = False Then
                    PK_Curso = CInt(Dt.Rows(0).Item("PK_Curso"))
                End If
            End If
        End If
        If PK_Curso <> 0 Then
            SQL = "SELECT CodigoCursoMISI FROM CursosCEF_CodigoMISI WHERE (FK_Curso = " & PK_Curso & ") GROUP BY CodigoCursoMISI"
            Dt = SQL_.Q(ConnString.SubsonicProviderHelpers.Misi, SQL, SQL_.EmptyParam)
            If Dt.Rows.Count <> 0 Then
                If IsDBNull(Dt.Rows(0).Item("CodigoCursoMISI")) = False Then
                    Dim CM As Integer = CInt(Dt.Rows(0).Item("CodigoCursoMISI"))
                    ' An empty name and user are passed, so DaIDCurso returns 0 for a code it does
                    ' not already hold.
                    IDCurso = DaIDCurso(CM, "", "")
                End If
            End If
        End If
        Return IDCurso
    End Function


    ''' <summary>
    ''' Imports assignments from the Profissional database. One tax number may match several
    ''' PK_Professor rows, and all of them feed the IN lists. The method exits without writing when
    ''' none match. It saves one PessoalActivLectiva per grouped row of class, subject and shift
    ''' offer.
    ''' </summary>
    Public Sub ImportaTurmasProfissional(ByVal IdFuncionario As Integer, ByVal Nif As Integer, ByVal UtilizadorLOG As String, ByVal AnoLetivo As Integer)
        Dim TemCH As Boolean
        Dim ListaIDProfessores As New List(Of Integer)
        ' The hour-load table is checked once per call. Without it every record is saved with 0
        ' theory hours.
        If GLOBAL_.UtilService.VerificaExisteTabela(ConnString.SubsonicProviderHelpers.Profissional, "P_ProfessorCargaHoraria") Then
            TemCH = True
        End If
        ' The tax number is compared as a quoted string against NumeroContribuinte.
        Dim SQL As String = "SELECT PK_Professor FROM D_Professor WHERE (NumeroContribuinte = '" & Nif & "') GROUP BY PK_Professor"
        Dim Dt As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.Ident, SQL, SQL_.EmptyParam)
        For Each Row As DataRow In Dt.Rows
            ListaIDProfessores.Add(Row.Try("PK_Professor", 0))
        Next
        If ListaIDProfessores.Count = 0 Then
            Exit Sub
        End If
        SQL = "SELECT M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Cod_ME AS CodigoCurso, C_Curso.Nome AS NomeCurso, C_Disciplina.PK_Disciplina, C_Disciplina.Cod_MISI AS CodigoDisciplina, C_Disciplina.NomeExtenso, M_OfertaTurno.PK_OfertaTurno, M_Turma.FK_ProfessorDirectorTurma "
        SQL &= "FROM M_Turma INNER JOIN M_OfertaCurricular ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma INNER JOIN M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN "
        SQL &= "M_ProfessorTurno ON M_OfertaTurno.PK_OfertaTurno = M_ProfessorTurno.FK_OfertaTurno INNER JOIN C_DistribuicaoCurricular ON M_OfertaCurricular.FK_DistribuicaoCurricular = C_DistribuicaoCurricular.PK_DistribuicaoCurricular INNER JOIN C_MatrizCurricular ON C_DistribuicaoCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN C_Curso ON C_MatrizCurricular.FK_Curso = C_Curso.PK_Curso "
        ' BuildIN turns the collected professor IDs into the IN list, restricted to the requested
        ' school year.
        SQL &= "WHERE (M_ProfessorTurno.FK_Professor IN " & GLOBAL_.UtilService.BuildIN(ListaIDProfessores, "") & ") AND (M_Turma.AnoLectivo = " & AnoLetivo & ") "
        SQL &= "GROUP BY M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Curso.Cod_ME, C_Curso.Nome, C_Disciplina.PK_Disciplina, C_Disciplina.Cod_MISI , C_Disciplina.NomeExtenso, M_OfertaTurno.PK_OfertaTurno, M_Turma.FK_ProfessorDirectorTurma "
        SQL &= "ORDER BY M_Turma.AnoLectivo, M_Turma.FK_Ano "
        ' Caches subject code to subject ID for this call, so DaIDDisciplina runs once per
        ' distinct code.
        Dim DisciplinaMISI As New Dictionary(Of Integer, Integer)
        Dt = SQL_.Q(ConnString.SubsonicProviderHelpers.Profissional, SQL, SQL_.EmptyParam)

        Dim Turma As String
        Dim TurmaCodigo As String = ""

        For Each Row As DataRow In Dt.Rows
            Dim Ano As Integer = Row.Try("FK_Ano", 0)
            Dim TurmaID As Integer = Row.Try("PK_Turma", 0)
            Dim DesignacaoT As String = Row.Try("Designacao", "")
            Dim IDAnoLectivo As Integer = Row.Try("AnoLectivo", 0)
            Dim DisciplinaID As Integer = Row.Try("PK_Disciplina", 0)
            Dim DisciplinaCodigo As Integer = Row.Try("CodigoDisciplina", 0)
            Dim OfertaTurnoID As Integer = Row.Try("PK_OfertaTurno", 0)
            ' TurmaCodigo is declared outside the loop and set only for FK_Ano 14–16. A row with
            ' any other year keeps the previous row's value, or "" on the first row.
            Select Case Ano
                Case 14
                    TurmaCodigo = "10_1"
                Case 15
                    TurmaCodigo = "11_2"
                Case 16
                    TurmaCodigo = "12_3"
            End Select
            ' For example, TurmaID 57, Ano 15 and Designacao "B" give "57_11_2_B".
            Turma = TurmaID & "_" & TurmaCodigo & "_" & DesignacaoT
            ' The + binds tighter than &, so a year y is formatted as "y/" followed by the number
            ' y+1, not as concatenated text.
            Dim AnoLective As String = IDAnoLectivo & "/" & IDAnoLectivo + 1
            Dim CH As Double = 0

            If TemCH Then
                SQL = "SELECT CargaHoraria "
                SQL &= "FROM P_ProfessorCargaHoraria "
                SQL &= "Where (FK_Turma = " & TurmaID & ") And (FK_Disciplina = " & DisciplinaID & ") And (FK_Professor IN " & GLOBAL_.UtilService.BuildIN(ListaIDProfessores, "") & ") And (FK_OfertaTurno = " & OfertaTurnoID & ") "
                SQL &= "GROUP BY CargaHoraria "
                Dim DtCH As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.Profissional, SQL, SQL_.EmptyParam)
                ' Only the first hour load found is used. A missing or null value leaves CH at 0.
                If DtCH.Rows.Count <> 0 AndAlso IsDBNull(DtCH.Rows(0).Item("CargaHoraria")) = False Then
                    CH = CDbl(DtCH.Rows(0).Item("CargaHoraria"))
                End If
            End If
            Dim AC As New PessoalActivLectiva With {.IDFuncionario = IdFuncionario, .Turma = Turma}
            Dim NomeCurso As String = Row.Try("NomeCurso", "")
            Dim Res As String = ""
            ' InStr with CompareMethod.Text finds " (A PARTIR" regardless of case. Left then keeps
            ' only the text before it. For example, "Curso X (a partir de ...)" becomes "Curso X",
            ' and a name without the marker is kept whole.
            Dim Vigor As Integer = InStr(NomeCurso, UCase(" (A PARTIR"), CompareMethod.Text)
            If Vigor = 0 Then
                Res = NomeCurso
            Else
                Res = Left(NomeCurso, Vigor - 1)
            End If
            ' CodigoCurso is read without Try, so this line needs a non-null Cod_ME. DaIDCurso
            ' creates the course under the trimmed name when its code is new.
            AC.IDCurso = DaIDCurso(CInt(Row.Item("CodigoCurso")), Res, UtilizadorLOG)
            If DisciplinaMISI.ContainsKey(DisciplinaCodigo) = False Then
                DisciplinaMISI.Add(DisciplinaCodigo, DaIDDisciplina(DisciplinaCodigo))
            End If
            Dim ID As Integer = DisciplinaMISI(DisciplinaCodigo)
            AC.IDDisciplina = ID
            AC.Disciplina = DisciplinaCodigo & " " & Row.Try("NomeExtenso", "")
            ' CInt rounds to the nearest integer, with halves going to even, so a load of 22.5 is
            ' stored as 22.
            AC.HorasTeoricas = CInt(CH)
            AC.HorasPraticas = 0
            AC.HorasPCT = 0
            AC.AnoLectivo = AnoLective
            ' True when the class's director is any of the professor IDs that share this tax
            ' number.
            AC.DiretorDeTurma = ListaIDProfessores.Contains(Row.Try("FK_ProfessorDirectorTurma", 0))
            AC.Save(UtilizadorLOG)
        Next

    End Sub

    ''' <summary>
    ''' Resolves a subject code to its ID in ME_Tab_Completa_Disciplinas on VencimentosP. When the
    ''' code is absent there but present in DisciplinasMISI, the row is copied across and the method
    ''' calls itself to read the new ID. A code found in neither table returns 0.
    ''' </summary>
    Public Function DaIDDisciplina(ByVal Codigo As Integer) As Integer
        Dim SQL As String = "SELECT ID FROM ME_Tab_Completa_Disciplinas WHERE (CodDisc = " & Codigo & ") GROUP BY ID"
        Dim Dt As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.VencimentosP, SQL, SQL_.EmptyParam)
        If Dt.Rows.Count = 0 Then
            SQL = "SELECT PK_DisciplinasMISI FROM DisciplinasMISI WHERE (CodDisc = " & Codigo & ") GROUP BY PK_DisciplinasMISI"
            Dim Dt1 As DataTable = SQL_.Q([Shared].BdItem.MISI, SQL, SQL_.EmptyParam)
            If Dt1.Rows.Count > 0 Then
                SQL = "INSERT INTO ME_Tab_Completa_Disciplinas (coddisc, Disciplina, disciplinacomparametro, observacoes, educacaopreescolar,BasReg1C,BasReg2C,BasReg3C,BasRec1C,BasRec2C,BasRec3C,Sec_Regular_CursosGeral,Sec_Regular_CursosCH, "
                SQL &= "Sec_Regular_CursosTecnologicos,Sec_Regular_Artistico,Sec_PlanosProprios,Sec_Profissional,Sec_Recorrente_CursosCH,Sec_Recorrente_CursosTecnologicos,Sec_Recorrente_Artistico,cef,efa,Artistico_Musica,Artistico_Danca, cet) "
                SQL &= "select coddisc, Disciplina,TemParametro as disciplinacomoparametro, observacoes,PreEscolar as educacaopreescolar,BasReg1C,BasReg2C,BasReg3C,BasRec1C,BasRec2C,BasRec3C,Sec_Regular_CursosGeral,Sec_Regular_CursosCH, "
                SQL &= "Sec_Regular_CursosTecnologicos,Sec_Regular_Artistico,Sec_PlanosProprios,Sec_Profissional,Sec_Recorrente_CursosCH,Sec_Recorrente_CursosTecnologicos,Sec_Recorrente_Artistico,cef,efa,Artistico_Musica,Artistico_Danca, cet "
                ' The Misi table is named by database, schema and table, so the INSERT running on
                ' the VencimentosP connection can read from the Misi database in one statement.
                SQL &= "FROM " & DataBaseName.SubsonicProviderHelpers.Misi & ".dbo.DisciplinasMISI "
                SQL &= "WHERE (" & DataBaseName.SubsonicProviderHelpers.Misi & ".dbo.DisciplinasMISI.CodDisc = " & Codigo & ") "
                SQL_.X(ConnString.SubsonicProviderHelpers.VencimentosP, SQL, SQL_.EmptyParam)
                ' The second call finds the copied row through the first branch and returns its
                ' ID.
                Return DaIDDisciplina(Codigo)
            End If
            Return 0
        Else
            Return Dt.Rows(0).Try("ID", 0)
        End If
    End Function

    ''' <summary>
    ''' Returns a PIEF class code when any enrolment in the class has AlunoPIEF set. For example,
    ''' Ano "7" with NomeT "A" gives "PIEFEB_7_A". With no such enrolment it returns the default
    ''' passed in.
    ''' </summary>
    Private Function VerificaTurmaPIEF(ByVal IDTurma As Integer, ByVal NomeT As String, ByVal Ano As String, ByVal DesignacaoPorDefeito As String) As String
        Dim SQL As String = "SELECT Pk_Matricula FROM M_Matricula WHERE (FK_Turma = " & IDTurma & ") AND (AlunoPIEF <> 0) GROUP BY PK_Matricula"
        Dim Dt As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.Basico, SQL, SQL_.EmptyParam)
        If Dt.Rows.Count <> 0 Then
            If IsDBNull(Dt.Rows(0).Item("PK_Matricula")) Then
                Return DesignacaoPorDefeito
            Else
                Return "PIEFEB_" & Ano & "_" & NomeT
            End If
        End If
        Return DesignacaoPorDefeito
    End Function

    ''' <summary>
    ''' Builds the class code from the year ID and the class name. Years 9–13 may become PIEF codes,
    ''' and years 14–16 take their prefix from the course type. For example, IDAno 11 with NomeT "C"
    ''' and no PIEF pupils gives "RegEB_7_C". An IDAno not listed, such as 17, returns "".
    ''' </summary>
    Public Function ConstroiCodigoTurmaParaMISI(ByVal IDTurma As Integer, ByVal IDAno As Integer, ByVal NomeT As String) As String
        Dim Turma As String = ""
        Select Case IDAno
            Case 1, 2, 3, 4
                Turma = "Pre_" & NomeT
            Case 5
                Turma = "RegEB_1_" & NomeT
            Case 6
                Turma = "RegEB_2_" & NomeT
            Case 7
                Turma = "RegEB_3_" & NomeT
            Case 8
                Turma = "RegEB_4_" & NomeT
            Case 9
                Turma = VerificaTurmaPIEF(IDTurma, NomeT, "5", "RegEB_5_" & NomeT)
            Case 10
                Turma = VerificaTurmaPIEF(IDTurma, NomeT, "6", "RegEB_6_" & NomeT)
            Case 11
                Turma = VerificaTurmaPIEF(IDTurma, NomeT, "7", "RegEB_7_" & NomeT)
            Case 12
                Turma = VerificaTurmaPIEF(IDTurma, NomeT, "8", "RegEB_8_" & NomeT)
            Case 13
                Turma = VerificaTurmaPIEF(IDTurma, NomeT, "9", "RegEB_9_" & NomeT)
            Case 14
                ' The split prefix picks the secondary variant. "#0" splits to "", which falls to
                ' the plain RegSec code.
                Dim Tipo As String = Split(DaTipoDoCursoECodigoMisiPelaTurma(IDTurma), "#")(0)
                Select Case Tipo
                    Case "CH"
                        Turma = "RegSecCH_10_" & NomeT
                    Case "T"
                        Turma = "RegSecTec_10_" & NomeT
                    Case Else
                        Turma = "RegSec_10_" & NomeT
                End Select
            Case 15
                Dim Tipo As String = Split(DaTipoDoCursoECodigoMisiPelaTurma(IDTurma), "#")(0)
                Select Case Tipo
                    Case "CH"
                        Turma = "RegSecCH_11_" & NomeT
                    Case "T"
                        Turma = "RegSecTec_11_" & NomeT
                    Case Else
                        Turma = "RegSec_11_" & NomeT
                End Select
            Case 16
                Dim Tipo As String = Split(DaTipoDoCursoECodigoMisiPelaTurma(IDTurma), "#")(0)
                Select Case Tipo
                    Case "CH"
                        Turma = "RegSecCH_12_" & NomeT
                    Case "T"
                        Turma = "RegSecTec_12_" & NomeT
                    Case Else
                        Turma = "RegSec_12_" & NomeT
                End Select
            Case 18, 19, 20
                Turma = "CEFEB_1_" & NomeT
            Case 21, 22
                Turma = "CEFEB_2_" & NomeT
            Case 23
                Turma = "CEFEB_3_" & NomeT
        End Select
        Return Turma
    End Function


    ''' <summary>
    ''' Same flow as ImportaTurmasProfissional, but it reads everything from the Basico connection
    ''' and joins teachers through M_OfertaProfessor. The subject code comes from
    ''' D_DisciplinaTurmaMISI per class and matrix. The class code comes from
    ''' ConstroiCodigoTurmaParaMISI, and the course ID from DaIDCursoInovarSolution instead of
    ''' DaIDCurso.
    ''' </summary>
    Public Sub ImportaTurmasInovarSolution(ByVal IdFuncionario As Integer, ByVal Nif As Integer, ByVal UtilizadorLOG As String, ByVal AnoLetivo As Integer)
        Dim TemCH As Boolean
        Dim ListaIDProfessores As New List(Of Integer)
        ' Here the hour-load table is looked up on Basico, the same connection the assignments
        ' come from.
        If GLOBAL_.UtilService.VerificaExisteTabela(ConnString.SubsonicProviderHelpers.Basico, "P_ProfessorCargaHoraria") Then
            TemCH = True
        End If
        Dim SQL As String = "SELECT PK_Professor FROM D_Professor WHERE (NumeroContribuinte = '" & Nif & "') GROUP BY PK_Professor"
        Dim Dt As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.Ident, SQL, SQL_.EmptyParam)
        For Each Row As DataRow In Dt.Rows
            ListaIDProfessores.Add(Row.Try("PK_Professor", 0))
        Next
        If ListaIDProfessores.Count = 0 Then
            Exit Sub
        End If
        SQL = "SELECT M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Disciplina.PK_Disciplina, D_DisciplinaTurmaMISI.CodigoMISI AS CodigoDisciplina, C_Disciplina.NomeExtenso, M_OfertaTurno.PK_OfertaTurno, M_Turma.FK_ProfessorDirectorTurma "
        SQL &= "FROM M_Turma INNER JOIN M_OfertaCurricular ON M_Turma.PK_Turma = M_OfertaCurricular.FK_Turma INNER JOIN M_OfertaTurno ON M_OfertaCurricular.PK_OfertaCurricular = M_OfertaTurno.FK_OfertaCurricular INNER JOIN C_MatrizCurricular ON M_OfertaCurricular.FK_MatrizCurricular = C_MatrizCurricular.PK_MatrizCurricular INNER JOIN C_Disciplina ON C_MatrizCurricular.FK_Disciplina = C_Disciplina.PK_Disciplina INNER JOIN M_OfertaProfessor ON M_OfertaTurno.PK_OfertaTurno = M_OfertaProfessor.FK_OfertaTurno INNER JOIN D_DisciplinaTurmaMISI ON C_MatrizCurricular.PK_MatrizCurricular = D_DisciplinaTurmaMISI.FK_MatrizCurricular AND M_OfertaCurricular.FK_Turma = D_DisciplinaTurmaMISI.FK_Turma "
        SQL &= "WHERE (M_OfertaProfessor.FK_Professor IN " & GLOBAL_.UtilService.BuildIN(ListaIDProfessores, "") & ") AND (M_Turma.AnoLectivo = " & AnoLetivo & ") "
        SQL &= "GROUP BY M_Turma.PK_Turma, M_Turma.FK_Ano, M_Turma.AnoLectivo, M_Turma.Designacao, C_Disciplina.PK_Disciplina, C_Disciplina.NomeExtenso, D_DisciplinaTurmaMISI.CodigoMISI, M_OfertaTurno.PK_OfertaTurno, M_Turma.FK_ProfessorDirectorTurma "
        ' Rows whose MISI subject code is 0 are dropped after grouping, so DaIDDisciplina is never
        ' asked for code 0 by this import.
        SQL &= "Having (D_DisciplinaTurmaMISI.CodigoMISI <> 0) "
        SQL &= "ORDER BY M_Turma.AnoLectivo, M_Turma.FK_Ano "
        Dim DisciplinaMISI As New Dictionary(Of Integer, Integer)
        Dt = SQL_.Q(ConnString.SubsonicProviderHelpers.Basico, SQL, SQL_.EmptyParam)

        Dim Turma As String

        For Each Row As DataRow In Dt.Rows
            Dim Ano As Integer = Row.Try("FK_Ano", 0)
            Dim TurmaID As Integer = Row.Try("PK_Turma", 0)
            Dim DesignacaoT As String = Row.Try("Designacao", "")
            Dim IDAnoLectivo As Integer = Row.Try("AnoLectivo", 0)
            Dim DisciplinaID As Integer = Row.Try("PK_Disciplina", 0)
            Dim OfertaTurnoID As Integer = Row.Try("PK_OfertaTurno", 0)
            Dim DisciplinaCodigo As Integer = Row.Try("CodigoDisciplina", 0)

            '### CONSTROEM O CÓDIGO DA TURMA
            Turma = ConstroiCodigoTurmaParaMISI(TurmaID, Ano, DesignacaoT)

            Dim AnoLective As String = IDAnoLectivo & "/" & IDAnoLectivo + 1
            Dim CH As Double = 0
            If TemCH Then
                SQL = "SELECT CargaHoraria "
                SQL &= "FROM P_ProfessorCargaHoraria "
                SQL &= "Where (FK_Turma = " & TurmaID & ") And (FK_Disciplina = " & DisciplinaID & ") And (FK_Professor IN " & GLOBAL_.UtilService.BuildIN(ListaIDProfessores, "") & ") And (FK_OfertaTurno = " & OfertaTurnoID & ") "
                SQL &= "GROUP BY CargaHoraria "
                Dim DtCH As DataTable = SQL_.Q(ConnString.SubsonicProviderHelpers.Basico, SQL, SQL_.EmptyParam)
                If DtCH.Rows.Count <> 0 AndAlso IsDBNull(DtCH.Rows(0).Item("CargaHoraria")) = False Then
                    CH = CDbl(DtCH.Rows(0).Item("CargaHoraria"))
                End If
            End If
            ' The course ID is not cached. Each row calls DaIDCursoInovarSolution again, which may
            ' run several queries for the same class.
            Dim AC As New PessoalActivLectiva With {.IDFuncionario = IdFuncionario, .Turma = Turma, .IDCurso = DaIDCursoInovarSolution(Ano, TurmaID)}
            If DisciplinaMISI.ContainsKey(DisciplinaCodigo) = False Then
                DisciplinaMISI.Add(DisciplinaCodigo, DaIDDisciplina(DisciplinaCodigo))
            End If
            Dim ID As Integer = DisciplinaMISI(DisciplinaCodigo)
            AC.IDDisciplina = ID
            AC.Disciplina = DisciplinaCodigo & " " & Row.Try("NomeExtenso", "")
            AC.HorasTeoricas = CInt(CH)
            AC.HorasPraticas = 0
            AC.HorasPCT = 0
            AC.AnoLectivo = AnoLective
            AC.DiretorDeTurma = ListaIDProfessores.Contains(Row.Try("FK_ProfessorDirectorTurma", 0))
            AC.Save(UtilizadorLOG)
        Next
    End Sub

End Class
End Namespace
