' Reads and writes a student's habilitation data through SubSonic: the Habilitacao record (PAP,
' FCT, MCD, course averages, term book and page), the final grades on LinhaMatricula and the
' module grades on LinhaMatriculaModulo. It also holds the arithmetic that turns module grades
' into discipline, MCD and course averages. DaListaDisciplinasHabilitacoes is the central read: it
' finds up to three turmas of the same course offer up to the given turma, lists the disciplines
' the student is enrolled in there and attaches each one's final grade; the DataTable variant and
' DaListaHabilitacoesAlunosTurma both build on it. Each DataSet save method converts its rows to
' DTOs and hands them to the matching list save method, which opens each record by key and saves
' it under the user name. The Calcula functions never call Save, so a caller computes a grade
' first and stores it with a Grava method afterwards; every method works only through its
' parameters, new service objects and the database.
Imports SubSonic
Imports MilaLia.Core.Extensions.Data
Imports BriteRix.DALDTOs

Namespace DAL
Partial Public Class HabilitacaoService

    Public Function GetLivroFolhaTermos(ByVal IDAluno As Integer) As List(Of String)

        ' Returns exactly two strings, the term book at index 0 and the page at index 1, each ""
        ' when no Habilitacao of the student holds a value.
        Dim lret As New List(Of String) 'livro,Folha
        Dim lDS As DataSet
        ' Both slots are created up front so the indexed assignments below never fall outside the
        ' list, even when the query returns no rows.
        lret.Add("")
        lret.Add("")

        ' Groups on book, page and Pk_Habilitacao over every Matricula of the student, so each
        ' Habilitacao gives one row, newest key first.
        lDS = DB.Select(New Aggregate(Habilitacao.TermoLivroColumn, "Livro", AggregateFunction.GroupBy), New Aggregate(Habilitacao.TermoFolhaColumn, "Folha", AggregateFunction.GroupBy), New Aggregate(Habilitacao.Pk_HabilitacaoColumn, AggregateFunction.GroupBy)).From(Matricula.Schema).InnerJoin(Habilitacao.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(IDAluno).OrderDesc(Habilitacao.Columns.Pk_Habilitacao).ExecuteDataSet
        ' Each non-null value overwrites the previous one, so the result comes from the last row,
        ' the lowest key that has a value, and the two slots are chosen separately. Example: rows
        ' with key 9 (book "3", page null) and key 5 (book "2", page "14") give {"2", "14"}.
        For Each lDR As DataRow In lDS.Tables(0).Rows
            If lDR("Livro") IsNot DBNull.Value Then
                lret(0) = lDR("Livro")
            End If
            If lDR("Folha") IsNot DBNull.Value Then
                lret(1) = lDR("Folha")
            End If

        Next

        Return lret
    End Function

    ''' <summary>
    ''' Função que retorna uma lista de Disciplinas/Habilitações de um aluno e respectivas ClassificacaoFinal
    ''' </summary>
    ''' <param name="IDTurma"></param>
    ''' <param name="PKAluno"></param>
    ''' <param name="IDEscola"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DaListaDisciplinasHabilitacoes(ByVal IDTurma As Integer, ByVal PKAluno As Integer, ByVal IDEscola As Integer) As List(Of DALDTOs.DTODisciplinasHabilitacoes)

        Dim lDR As DataRow
        Dim cmd As QueryCommand
        Dim DS As DataSet
        Dim lDSLinhas As DataSet

        ' Builds one DTO per discipline the student is enrolled in across up to three turmas of
        ' the course offer, each with its hours, its count of time units and its final grade,
        ' ordered by Ordem.
        Dim lMS As New MatriculaService
        Dim lUtil As New UtilService
        Dim LFormula As Dictionary(Of Integer, Double)

        ' The school's formula dictionary is built once here and passed in below to get the
        ' divisor for this turma.
        LFormula = lUtil.ConstroiValorFormulaParaMinutosTempoLectivo(IDEscola)

        Dim NovoValor As Double

        ' NovoValor divides CargaHoraria when the DTO's time count is computed; the result is
        ' rounded up there.
        NovoValor = lUtil.DaValorFormulaParaMinutosTempoLectivo(IDTurma, LFormula, 0)

        Dim Lista As List(Of DALDTOs.DTODisciplinasHabilitacoes)
        Dim LTurma As New List(Of Integer)
        ' Three slots, each starting at 0; they are written straight into the SQL IN list, so a
        ' slot the loop never fills stays 0 in that list.
        LTurma.Add(0)
        LTurma.Add(0)
        LTurma.Add(0)
        Dim index As Integer = 0

        ' Loaded only to read NumeroOfertaCurso, which picks the turmas of the same course offer
        ' in the next query.
        Dim lCurso As New Turma(IDTurma)

        '          0	16	214	1241	A
        '          1	16	220	1241	B
        '          2	16	407	1241	C
        '          3	16	673	1241	D


        Dim lDSTurma As DataSet = DB.Select(New Aggregate(Turma.Pk_TurmaColumn, "IDTurma", AggregateFunction.GroupBy), New Aggregate(Turma.NumeroOfertaCursoColumn, AggregateFunction.GroupBy), New Aggregate(OfertaCurricular.Fk_EscolaColumn, AggregateFunction.GroupBy)).From(Turma.Schema).InnerJoin(OfertaCurricular.Fk_TurmaColumn, Turma.Pk_TurmaColumn).Where(Turma.Columns.NumeroOfertaCurso).IsEqualTo(lCurso.NumeroOfertaCurso).And(OfertaCurricular.Columns.Fk_Escola).IsEqualTo(IDEscola).OrderAsc(Turma.Columns.Pk_Turma).ExecuteDataSet()

        ' The query groups on turma key, offer number and school, so each turma appears once, and
        ' sorts by key so the loop sees older turmas first.
        For Each lDRTurma As DataRow In lDSTurma.Tables(0).Rows

            ' Turmas arrive in ascending Pk_Turma order. Only those up to IDTurma are stored, but
            ' index advances on every row, so each stored turma sits in the slot of its position
            ' and any later slots stay 0. Once the three slots are full, the oldest stored turma
            ' is dropped, so the latest three up to IDTurma are kept.
            If CInt(lDRTurma("IDTurma")) <= IDTurma Then
                ' Example with turmas 10, 20, 30, 40: for IDTurma 40 the slots fill to {10, 20,
                ' 30}, then at index 3 the first is removed and 40 appended, giving {20, 30, 40};
                ' for IDTurma 20 the result is {10, 20, 0}.
                If index < LTurma.Count Then
                    LTurma(index) = CInt(lDRTurma("IDTurma"))
                Else
                    LTurma.RemoveAt(0)
                    LTurma.Add(CInt(lDRTurma("IDTurma")))
                End If
            End If
            index += 1
        Next

        'como está a JOIN com LinhaMatricula, apenas traz as disciplinas efectuadas.

        Dim lQry As String
        ' Grouping is by discipline key, name, Ordem and Sigla, so a discipline offered with two
        ' Ordem values gives two rows. The MAX columns pick one offer, hour load, turno number and
        ' turma per group, enrolment lines in the NF situation are left out, and HAVING drops
        ' groups whose largest hour load is 0 or less.
        lQry = "SELECT " & Tables.Disciplina & "." & Disciplina.Columns.Pk_Disciplina & " AS IDDisciplina, " & Tables.Disciplina & "." & Disciplina.Columns.NomeExtenso & " AS Nome, " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Ordem & " AS Ordem, " & _
               "MAX(" & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Pk_OfertaCurricular & ") AS IDOfertaCurricular, " & _
               "MAX(" & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.CargaHoraria & ") AS CargaHoraria, " & _
               "MAX(" & Tables.OfertaTurno & "." & OfertaTurno.Columns.Numero & ") AS Numero, " & _
            Tables.Disciplina & "." & Disciplina.Columns.Sigla & " AS NomeAbreviado, MAX(" & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & ") AS IDTurma " & _
      "FROM " & Tables.OfertaCurricular & " INNER JOIN " & _
                Tables.DistribuicaoCurricular & " ON " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_DistribuicaoCurricular & _
                " = " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Pk_DistribuicaoCurricular & " INNER JOIN " & _
                Tables.MatrizCurricular & " ON " & Tables.DistribuicaoCurricular & "." & DistribuicaoCurricular.Columns.Fk_MatrizCurricular & _
                " = " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Pk_MatrizCurricular & " INNER JOIN " & _
                Tables.Disciplina & " ON " & Tables.MatrizCurricular & "." & MatrizCurricular.Columns.Fk_Disciplina & _
                " = " & Tables.Disciplina & "." & Disciplina.Columns.Pk_Disciplina & " INNER JOIN " & _
                Tables.OfertaTurno & " ON " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Pk_OfertaCurricular & _
                " = " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Fk_OfertaCurricular & " INNER JOIN " & _
                Tables.LinhaMatricula & " ON " & Tables.OfertaTurno & "." & OfertaTurno.Columns.Pk_OfertaTurno & _
                " = " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_OfertaTurno & " INNER JOIN " & _
                Tables.Matricula & " ON " & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_Matricula & _
                " = " & Tables.Matricula & "." & Matricula.Columns.Pk_Matricula & " " & _
      "WHERE (" & Tables.Matricula & "." & Matricula.Columns.Fk_Aluno & " = " & PKAluno & ") AND (" & Tables.LinhaMatricula & "." & LinhaMatricula.Columns.Fk_SituacaoMatricula & _
             " <> " & lMS.DaIDSituacaoMatriculaNF & ") AND (" & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Fk_Turma & " IN (" & LTurma(0) & ", " & LTurma(1) & ", " & LTurma(2) & ")) " & _
      "GROUP BY " & Tables.Disciplina & "." & Disciplina.Columns.Pk_Disciplina & ", " & Tables.Disciplina & "." & Disciplina.Columns.NomeExtenso & ", " & _
         Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Ordem & ", " & Tables.Disciplina & "." & Disciplina.Columns.Sigla & " " & _
      "HAVING(MAX(" & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.CargaHoraria & ") > 0) " & _
      "ORDER BY " & Tables.OfertaCurricular & "." & OfertaCurricular.Columns.Ordem & " "

        ' The query text runs as is through the named SubSonic provider, so every value in it is
        ' already concatenated into the string.
        cmd = New QueryCommand(lQry, "SubSonicProvider")

        DS = DataService.GetDataSet(cmd)

        Lista = New List(Of DALDTOs.DTODisciplinasHabilitacoes)


        ' Each discipline row triggers a second query, so the cost grows with the number of
        ' disciplines.
        For Each lDR In DS.Tables(0).Rows
            Dim lLinhaMatricula As Integer = 0
            Dim ClassificacaoFinal As Double = 0.0

            ' Narrows to the offer, turma and discipline chosen by the MAX columns of this row and
            ' to the student, to find that enrolment line and its final grade.
            lDSLinhas = DB.Select(LinhaMatricula.Columns.ClassificacaoFinal, LinhaMatricula.Columns.Pk_LinhaMatricula).From(OfertaTurno.Schema).InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn).InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(lDR("IDOfertaCurricular")).And(Matricula.Columns.Fk_Aluno).IsEqualTo(PKAluno).And(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(lDR("IDTurma")).And(Disciplina.Columns.Pk_Disciplina).IsEqualTo(lDR("IDDisciplina")).ExecuteDataSet()


            ' When several lines match, the last one read supplies both the key and the grade;
            ' when none match, both stay 0.
            For Each drLM As DataRow In lDSLinhas.Tables(0).Rows
                lLinhaMatricula = drLM("Pk_LinhaMatricula")
                ' A null grade is treated as 0, the same value the later code reads as "no grade".
                If drLM("ClassificacaoFinal") Is DBNull.Value Then
                    ClassificacaoFinal = 0
                Else
                    ClassificacaoFinal = drLM("ClassificacaoFinal")
                End If
            Next

            ' Arguments follow the column order of DaListaDisciplinasHabilitacoesDataTable. The
            ' time count is CargaHoraria over NovoValor rounded up, for example 50 / 45 = 1.11
            ' gives 2. Numero is passed twice, once as text for Turno and once as a number for
            ' TurnosIniciais, and Modulos is always "+".
            Lista.Add(New DALDTOs.DTODisciplinasHabilitacoes(DataRows.Try(lDR, "IDDisciplina", 0), DataRows.Try(lDR, "Nome", ""), DataRows.Try(lDR, "CargaHoraria", CDbl(0.0)), Math.Ceiling(DataRows.Try(lDR, "CargaHoraria", 0) / NovoValor), DataRows.Try(lDR, "Numero", ""), DataRows.Try(lDR, "Ordem", 0), "+", DataRows.Try(lDR, "IDOfertaCurricular", 0), lLinhaMatricula, ClassificacaoFinal, DataRows.Try(lDR, "Numero", 0), DataRows.Try(lDR, "NomeAbreviado", "")))

        Next

        Return Lista
    End Function

    ''' <summary>
    ''' Função que retorna uma lista de Disciplinas/Habilitações de um aluno e respectivas ClassificacaoFinal
    ''' </summary>
    ''' <param name="IDTurma"></param>
    ''' <param name="PKAluno"></param>
    ''' <param name="IDEscola"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DaListaDisciplinasHabilitacoesDataTable(ByVal IDTurma As Integer, ByVal PKAluno As Integer, ByVal IDEscola As Integer) As DataTable

        ' The columns match, in name and order, the DTO members copied below, so callers can bind
        ' the same data as a table.
        Dim lret As New DataTable
        lret.Columns.Add("Pk_Disciplina", GetType(Integer))
        lret.Columns.Add("NomeExtenso", GetType(String))
        lret.Columns.Add("Horas", GetType(Integer))
        lret.Columns.Add("Tempos", GetType(Integer))
        lret.Columns.Add("Turno", GetType(String))
        lret.Columns.Add("Ordem", GetType(Integer))
        lret.Columns.Add("Modulos", GetType(String))
        lret.Columns.Add("Pk_OfertaCurricular", GetType(Integer))
        lret.Columns.Add("PK_LinhaMatricula", GetType(Integer))
        lret.Columns.Add("ClassificacaoFinal", GetType(Double))
        lret.Columns.Add("TurnosIniciais", GetType(Integer))
        lret.Columns.Add("NomeAbreviado", GetType(String))
        ' AcceptChanges here and after each added row leaves every row Unchanged, so a caller's
        ' GetChanges reports only edits made after this method returns.
        lret.AcceptChanges()

        ' All querying is delegated; this method only copies DTO members into rows.
        Dim L = Me.DaListaDisciplinasHabilitacoes(IDTurma, PKAluno, IDEscola)
        For Each DTO In L

            lret.Rows.Add(
                          DTO.Pk_Disciplina,
                          DTO.NomeExtenso,
                          DTO.Horas,
                          DTO.Tempos,
                          DTO.Turno,
                          DTO.Ordem,
                          DTO.Modulos,
                          DTO.Pk_OfertaCurricular,
                          DTO.PK_LinhaMatricula,
                          DTO.ClassificacaoFinal,
                          DTO.TurnosIniciais,
                          DTO.NomeAbreviado)
            lret.AcceptChanges()
        Next

        Return lret
    End Function

    ''' <summary>
    ''' Função que regista as habilitações do aluno na tabela Habilitacao e 
    ''' as modifica na tabela LinhaMatricula
    ''' </summary>
    ''' <param name="IDMatricula"></param>
    ''' <param name="PAP"></param>
    ''' <param name="FCT"></param>
    ''' <param name="MCD"></param>
    ''' <param name="MediaCurso"></param>
    ''' <param name="DataCurso"></param>
    ''' <param name="MediaES"></param>
    ''' <param name="LivroTermo"></param>
    ''' <param name="FolhaTermo"></param>
    ''' <param name="AnoLectivoConclusao"></param>
    ''' <param name="UtilizadorLOG"></param>
    ''' <remarks></remarks>
    Public Sub GravaHabilitacoesDados(ByVal IDMatricula As Integer, ByVal PAP As Double, ByVal FCT As Double, ByVal MCD As Double, ByVal MediaCurso As Double, ByVal DataCurso As String, ByVal MediaES As Double, ByVal LivroTermo As String, ByVal FolhaTermo As String, ByVal AnoLectivoConclusao As String, ByVal UtilizadorLOG As String, MCDDecLei139 As Double, MediaCursoDecLei139 As Double, MediaESDecLei139 As Double)

        ' Opens the student's Habilitacao by Fk_Matricula; when none exists the record is new and
        ' Save inserts it, otherwise the existing row is updated.
        Dim H As New Habilitacao(Habilitacao.Columns.Fk_Matricula, IDMatricula)

        H.Fk_Matricula = IDMatricula
        ' PAP, FCT and MCD are rounded to one decimal with the default rounding to even, so 14.25
        ' becomes 14.2; the averages below are stored unrounded.
        H.Pap = Math.Round(PAP, 1)
        H.Fct = Math.Round(FCT, 1)
        H.Mcd = Math.Round(MCD, 1)

        H.MediaCurso = MediaCurso
        ' An empty date text clears the course certificate date instead of parsing it; any other
        ' text goes through CDateMinha.
        If DataCurso = "" Then
            H.DataCartaCursoHasValue = False
        Else
            H.DataCartaCurso = UtilService.CDateMinha(DataCurso)
        End If
        H.MediaAcessoES = MediaES


        H.TermoLivro = LivroTermo
        H.TermoFolha = FolhaTermo

        H.AnoLectivoConclusao = AnoLectivoConclusao


        H.Mcd_DecLei139 = MCDDecLei139
        H.MediaCurso_DecLei139 = MediaCursoDecLei139
        H.MediaAcessoES_DecLei139 = MediaESDecLei139


        ' One Save writes every field set above under the given user name.
        H.Save(UtilizadorLOG)
    End Sub


    Public Sub ActualizaHabilitacoesNotaFCT(ByVal IDHabilitacao As Integer, ByVal FCT As Double, ByVal UtilizadorLOG As String)

        ' Opens by primary key; an unknown key leaves the record new and nothing is saved, so this
        ' method never inserts.
        Dim H As New Habilitacao(IDHabilitacao)

        If Not H.IsNew Then


            ' Only FCT changes, rounded to one decimal like in GravaHabilitacoesDados.
            H.Fct = Math.Round(FCT, 1)

            H.Save(UtilizadorLOG)
        End If

    End Sub


    ''' <summary>
    ''' Função que regista/modifica as habilitações do aluno na tabela LinhaMatriculaModulo com o IDLinhaMatriculaModulo igual ao enviado
    ''' </summary>
    ''' <param name="Lista"></param>
    ''' <param name="UtilizadorLOG"></param>
    ''' <remarks></remarks>
    Public Sub GravaHabilitacoesModulos(ByVal Lista As List(Of DALDTOs.DTOMatriculaDeAlunoEmModulo), ByVal UtilizadorLOG As String)

        Dim LM As LinhaMatriculaModulo

        For Each l As DTOMatriculaDeAlunoEmModulo In Lista
            ' Each DTO addresses its LinhaMatriculaModulo directly by key; the only fields changed
            ' are the grade, the date, the equivalence flag and possibly ProvaRecuperacao.
            LM = New LinhaMatriculaModulo(l.Pk_LinhaMatriculaModulo)
            LM.Nota = l.Nota

            ' The date is cleared for DBNull, for "" and for the masked blank "  -  -"; any other
            ' text is parsed with CDateMinha.
            If CObj(l.DataNota) Is DBNull.Value Then
                LM.DataNotaHasValue = False
            ElseIf l.DataNota = "  -  -" Or l.DataNota = "" Then
                LM.DataNotaHasValue = False
            Else
                LM.DataNota = UtilService.CDateMinha(l.DataNota)
            End If
            ' A non-zero grade clears ProvaRecuperacao; a zero grade leaves the stored flag as it
            ' is.
            If l.Nota <> 0 Then
                LM.ProvaRecuperacao = False
            End If

            LM.NotaPorEquivalencia = l.Nota_PorEquivalencia

            LM.Save(UtilizadorLOG)
        Next
    End Sub

    ''' <summary>
    ''' Função que regista/modifica as habilitações do aluno na tabela LinhaMatriculaModulo relativas a using DataSet
    ''' </summary>
    ''' <param name="DSModulos"></param>
    ''' <param name="UtilizadorLog"></param>
    ''' <remarks></remarks>
    Public Sub GravaHabilitacoesModulosDataSet(ByVal DSModulos As DataSet, ByVal UtilizadorLog As String)

        ' The first table must have the key column, a DataNota column and may have Nota and the
        ' equivalence column; missing Nota reads as 0 and missing equivalence as False.
        Dim lista As New List(Of DTOMatriculaDeAlunoEmModulo)
        Dim data As String
        For Each lDRModulos As DataRow In DSModulos.Tables(0).Rows

            data = ""
            ' A null date becomes "", which GravaHabilitacoesModulos treats as no date.
            If Not lDRModulos("DataNota") Is DBNull.Value Then
                data = lDRModulos("DataNota")
            End If
            ' Only the key, the grade, the date text and the equivalence flag taken from the row
            ' reach GravaHabilitacoesModulos, which reads only those four DTO members; the other
            ' arguments are fixed values.
            lista.Add(New DTOMatriculaDeAlunoEmModulo(lDRModulos(LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo), "", DataRows.Try(Of Double)(lDRModulos, "Nota", 0), data, 0, False, DataRows.Try(Of Boolean)(lDRModulos, LinhaMatriculaModulo.Columns.NotaPorEquivalencia, False), "", 0.0, 0, ""))

        Next
        ' All rows are collected first and then saved in one pass by the list method.
        GravaHabilitacoesModulos(lista, UtilizadorLog)

    End Sub


    ''' <summary>
    ''' Função que regista/modifica as habilitações do aluno na tabela LinhaMatricula
    ''' </summary>
    ''' <param name="Lista"></param>
    ''' <param name="UtilizadorLOG"></param>
    ''' <remarks></remarks>
    Public Sub GravaHabilitacoesDisciplinas(ByVal Lista As List(Of DALDTOs.DTODisciplinasHabilitacoes), ByVal UtilizadorLOG As String)

        Dim LM As LinhaMatricula

        ' Only ClassificacaoFinal is written; keys that match no LinhaMatricula are skipped so no
        ' new enrolment line is created.
        For Each l As DTODisciplinasHabilitacoes In Lista
            LM = New LinhaMatricula(l.PK_LinhaMatricula)
            If LM.IsNew Then
                Continue For
            End If
            LM.ClassificacaoFinal = l.ClassificacaoFinal
            LM.Save(UtilizadorLOG)
        Next
    End Sub

    ''' <summary>
    ''' Função que regista/modifica as habilitações do aluno na tabela LinhaMatriula relativas a using DataSet
    ''' </summary>
    ''' <param name="DSDisciplinas"></param>
    ''' <param name="UtilizadorLog"></param>
    ''' <remarks></remarks>
    Public Sub GravaHabilitacoesDisciplinasDataSet(ByVal DSDisciplinas As DataSet, ByVal UtilizadorLog As String)

        ' The first table needs the enrolment line key and ClassificacaoFinal; a DBNull grade
        ' cannot convert to Double, so every row must hold a number.
        Dim lista As New List(Of DTODisciplinasHabilitacoes)

        For Each lDR As DataRow In DSDisciplinas.Tables(0).Rows

            ' Only the ninth and tenth arguments, the line key and the grade, are read by
            ' GravaHabilitacoesDisciplinas; the rest are fixed values.
            lista.Add(New DTODisciplinasHabilitacoes(0, "", 0.0, 0.0, "", 0, "", 0, lDR(LinhaMatricula.Columns.Pk_LinhaMatricula), lDR("ClassificacaoFinal"), 0, ""))

        Next
        GravaHabilitacoesDisciplinas(lista, UtilizadorLog)

    End Sub

    ''' <summary>
    ''' Função que retorna o Nome da Empresa escolhida pelo aluno para a FCT
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DaNomeEmpresaFCT(ByVal IDTurma As Integer, ByVal IDAluno As Integer) As String

        Dim lDS As DataSet

        ' Grouping on name, turma and student yields each distinct company name once for that
        ' student and turma.
        lDS = DB.Select(New Aggregate(Empresa.DesignacaoSocialColumn, "NomeEmpresa", AggregateFunction.GroupBy), New Aggregate(MatriculaAlunoFCT.Fk_TurmaColumn, AggregateFunction.GroupBy), New Aggregate(MatriculaAlunoFCT.Fk_AlunoColumn, AggregateFunction.GroupBy)).From(MatriculaAlunoFCT.Schema).InnerJoin(Empresa.Pk_EmpresaColumn, MatriculaAlunoFCT.Fk_EmpresaColumn).Where(MatriculaAlunoFCT.Columns.Fk_Turma).IsEqualTo(IDTurma).And(MatriculaAlunoFCT.Columns.Fk_Aluno).IsEqualTo(IDAluno).OrderDesc(MatriculaAlunoFCT.Columns.Fk_Turma).ExecuteDataSet
        ' No FCT company gives ""; otherwise the first column of the first row, the company name,
        ' is returned even when several names exist.
        If lDS.Tables(0).Rows.Count = 0 Then
            Return ""
        Else
            Return lDS.Tables(0).Rows(0)(0)
        End If

    End Function

    ''' <summary>
    ''' Função que retorna o Nome do Projecto escolhido pelo aluno para a PAP
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DaNomeProjectoPAP(ByVal IDTurma As Integer, ByVal IDAluno As Integer) As String

        Dim lDS As DataSet

        ' Same shape as DaNomeEmpresaFCT, but rows with a null or empty project name are excluded,
        ' so "" always means no named project.
        lDS = DB.Select(New Aggregate(MatriculaAlunoPAP.ProjectoColumn, "NomeProjecto", AggregateFunction.GroupBy), New Aggregate(MatriculaAlunoPAP.Fk_TurmaColumn, AggregateFunction.GroupBy), New Aggregate(MatriculaAlunoPAP.Fk_AlunoColumn, AggregateFunction.GroupBy)).From(MatriculaAlunoPAP.Schema).Where(MatriculaAlunoPAP.Columns.Fk_Turma).IsEqualTo(IDTurma).And(MatriculaAlunoPAP.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(MatriculaAlunoPAP.Columns.Projecto).IsNotNull.And(MatriculaAlunoPAP.Columns.Projecto).IsNotEqualTo("").OrderDesc(MatriculaAlunoPAP.Columns.Fk_Turma).ExecuteDataSet
        If lDS.Tables(0).Rows.Count = 0 Then
            Return ""
        Else
            Return lDS.Tables(0).Rows(0)(0)
        End If

    End Function

    Public Function DaNotaPAPAlunoTurma(ByVal IDAluno As Integer, ByVal IDTurma As Integer) As Double
        Dim H As Habilitacao

        Dim IDMatricula As Integer

        Dim lMS As New MatriculaService
        ' The grade lives on the Habilitacao of the Matricula found for this student and turma.
        IDMatricula = lMS.DaIDMatriculaAluno(IDAluno, IDTurma)

        H = New Habilitacao(Habilitacao.Columns.Fk_Matricula, IDMatricula)

        ' Both a missing Habilitacao and a null PAP give 0, so callers cannot tell them apart from
        ' a PAP grade of 0.
        If Not H.IsNew Then

            If H.PapHasValue Then
                Return H.Pap
            Else
                Return 0
            End If
        Else
            Return 0
        End If

    End Function

    Public Function GetPKMatriculaAlunoPAP(ByVal IDAluno As Integer, ByVal IDTurma As Integer) As Integer
        Dim lds As DataSet
        ' Returns the first MatriculaAlunoPAP key for the student and turma, or 0 when there is
        ' none or the value is null.
        lds = DB.Select(New Aggregate(MatriculaAlunoPAP.Pk_MatriculaAlunoPAPColumn, "PK", AggregateFunction.GroupBy)).From(MatriculaAlunoPAP.Schema).Where(MatriculaAlunoPAP.Columns.Fk_Turma).IsEqualTo(IDTurma).And(MatriculaAlunoPAP.Columns.Fk_Aluno).IsEqualTo(IDAluno).ExecuteDataSet
        If lds.Tables(0).Rows.Count = 0 Then
            Return 0
        Else
            Return lds.Tables(0).Rows(0).Try("PK", 0)
        End If
    End Function
    ''' <summary>
    ''' Returns string from DataNota of PAP
    ''' </summary>
    ''' <param name="IDAluno"></param>
    ''' <param name="IDTurma"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DaDataNotaPAPAlunoTurma(ByVal IDAluno As Integer, ByVal IDTurma As Integer) As String
        Dim lDS As DataSet
        ' Uses the same filter as DaNomeProjectoPAP, so a PAP row without a project name never
        ' supplies a date.
        lDS = DB.Select(New Aggregate(MatriculaAlunoPAP.DataNotaColumn, "DataNota", AggregateFunction.GroupBy), New Aggregate(MatriculaAlunoPAP.Fk_TurmaColumn, AggregateFunction.GroupBy), New Aggregate(MatriculaAlunoPAP.Fk_AlunoColumn, AggregateFunction.GroupBy)).From(MatriculaAlunoPAP.Schema).Where(MatriculaAlunoPAP.Columns.Fk_Turma).IsEqualTo(IDTurma).And(MatriculaAlunoPAP.Columns.Fk_Aluno).IsEqualTo(IDAluno).And(MatriculaAlunoPAP.Columns.Projecto).IsNotNull.And(MatriculaAlunoPAP.Columns.Projecto).IsNotEqualTo("").ExecuteDataSet
        ' No row or a null date both give ""; otherwise the value is converted to text with CStr.
        If lDS.Tables(0).Rows.Count = 0 OrElse lDS.Tables(0).Rows(0)(0) Is DBNull.Value Then
            Return ""
        Else
            Return CStr(lDS.Tables(0).Rows(0)(0))
        End If
    End Function
    ''' <summary>
    ''' Este metodo gera ou modifica uma linha na Habilitacao para aquele aluno.
    '''-- caso o aluno já esteja na tabela insere
    '''-- caso não esteja vai buscar a Matricula.
    ''' </summary>
    ''' <param name="IDAluno"></param>
    ''' <param name="IDTurma"></param>
    ''' <param name="Nota"></param>
    ''' <remarks></remarks>
    Public Sub GravaNotaPAPAlunoTurma(ByVal IDAluno As Integer, ByVal IDTurma As Integer, ByVal Nota As Double, ByVal UtilizadorLOG As String)

        Dim H As Habilitacao

        Dim IDMatricula As Integer

        Dim lMS As New MatriculaService

        ' The Habilitacao is reached through the Matricula of this student in this turma.
        IDMatricula = lMS.DaIDMatriculaAluno(IDAluno, IDTurma)

        H = New Habilitacao(Habilitacao.Columns.Fk_Matricula, IDMatricula)

        ' A new record gets zero or empty defaults for every other field before the insert; an
        ' existing record keeps them and only PAP changes.
        If H.IsNew Then
            H.Fk_Matricula = IDMatricula
            H.Fct = 0
            H.Mcd = 0
            H.Mcd_DecLei139 = 0
            H.MediaCurso = 0
            H.MediaCurso_DecLei139 = 0
            H.MediaAcessoES = 0
            H.MediaAcessoES_DecLei139 = 0

            H.TermoLivro = 0
            H.TermoFolha = 0

            H.AnoLectivoConclusao = ""
        End If

        ' PAP is stored as given, without the one-decimal rounding GravaHabilitacoesDados applies.
        H.Pap = Nota


        H.Save(UtilizadorLOG)

    End Sub

    ''' <summary>
    ''' Função que retorna uma lista de Habilitações de todos os alunos de uma turma com a média de curso
    ''' </summary>
    ''' <param name="IDTurma"></param>
    ''' <param name="IDEscola"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DaListaHabilitacoesAlunosTurma(ByVal IDTurma As Integer, ByVal IDEscola As Integer) As List(Of DALDTOs.DTOHabilitacoesAluno)
        ' Builds one habilitation summary per student of the turma that passes VerificaAlunoAM_TR,
        ' combining the stored Habilitacao values with the discipline list.
        Dim TS As New TurmaService
        Dim lret As New List(Of DALDTOs.DTOHabilitacoesAluno)
        Dim lMS As New MatriculaService


        Dim TotalDisciplinas As String

        Dim FCT As Double
        Dim MCD As Double

        Dim PAP As Double
        Dim Media As Double
        Dim MediaAcessoES As Double
        Dim AnoLectivo As String = ""
        Dim DataCarta As String = ""
        Dim TermoFolha As String = ""
        Dim TermoLivro As String = ""

        Dim MCD_DecLei139 As Double
        Dim Media_DecLei139 As Double
        Dim MediaAcessoES_DecLei139 As Double


        ' Students come from TurmaService; each returned entry carries the Matricula used below to
        ' find the Habilitacao.
        Dim AlunosTurma As List(Of DALDTOs.DTOListaAlunosDirectorTurma) = TS.DaListaAlunosTurma(IDTurma)

        For Each DTOAluno As DTOListaAlunosDirectorTurma In AlunosTurma
            ' Only students for whom VerificaAlunoAM_TR returns 1 get a summary; the others are
            ' left out of the result.
            If lMS.VerificaAlunoAM_TR(DTOAluno.IDMatricula) = 1 Then   'AM ou TR
                Dim PKHabilitacao As Integer = 0
                ' The accumulators are declared outside the loop, so they are reset here to keep
                ' one student's values from carrying over to the next.
                MCD = 0.0
                FCT = 0.0
                PAP = 0.0
                Media = 0.0
                MediaAcessoES = 0.0
                MCD_DecLei139 = 0.0
                Media_DecLei139 = 0.0
                MediaAcessoES_DecLei139 = 0.0
                AnoLectivo = ""
                DataCarta = ""
                TermoFolha = ""
                TermoLivro = ""

                Dim H As New Habilitacao(Habilitacao.Columns.Fk_Matricula, DTOAluno.IDMatricula)
                ' Without a Habilitacao every value stays at its reset 0 or "", and PKHabilitacao
                ' stays 0.
                If Not H.IsNew Then
                    PKHabilitacao = H.Pk_Habilitacao
                    If H.PapHasValue Then
                        PAP = H.Pap
                    End If
                    If H.FctHasValue Then
                        FCT = H.Fct
                    End If
                    If H.McdHasValue Then
                        MCD = H.Mcd
                    End If
                    If H.MediaCursoHasValue Then
                        Media = H.MediaCurso
                    End If
                    If H.MediaAcessoESHasValue Then
                        MediaAcessoES = H.MediaAcessoES
                    End If

                    If H.Mcd_DecLei139HasValue Then
                        MCD_DecLei139 = H.Mcd_DecLei139
                    End If
                    If H.MediaCurso_DecLei139HasValue Then
                        Media_DecLei139 = H.MediaCurso_DecLei139
                    End If
                    If H.MediaAcessoES_DecLei139HasValue Then
                        MediaAcessoES_DecLei139 = H.MediaAcessoES_DecLei139
                    End If


                    AnoLectivo = H.AnoLectivoConclusao
                    If H.DataCartaCursoHasValue Then
                        Dim data As Date = H.DataCartaCurso
                        ' The certificate date is turned into text in the current culture's short
                        ' date format.
                        DataCarta = data.ToShortDateString
                    End If
                    TermoLivro = H.TermoLivro
                    TermoFolha = H.TermoFolha
                End If


                Dim Lista1 As New List(Of DTODisciplinasHabilitacoes)
                Dim numero As Integer = 0
                Dim NumeroComNota As Integer = 0
                ' Each student triggers a full DaListaDisciplinasHabilitacoes call, including the
                ' turma and formula queries.
                For Each HH As DTODisciplinasHabilitacoes In DaListaDisciplinasHabilitacoes(IDTurma, DTOAluno.FK_Aluno, IDEscola)
                    ' Discipline 323 is left out of both the counts and the list, the same
                    ' exclusion CalculaNotaMCD makes.
                    If HH.Pk_Disciplina <> 323 Then
                        numero = numero + 1
                        If HH.ClassificacaoFinal <> 0 Then
                            NumeroComNota = NumeroComNota + 1

                        End If
                        Lista1.Add(HH)
                    End If
                Next


                ' Text in the form graded/total: five disciplines with four non-zero grades give
                ' "4/5".
                TotalDisciplinas = NumeroComNota & "/" & numero

                lret.Add(New DALDTOs.DTOHabilitacoesAluno(DTOAluno.FK_Aluno, DTOAluno.Processo, DTOAluno.NumOrdem, DTOAluno.NomeAluno, PKHabilitacao, DTOAluno.IDMatricula, TotalDisciplinas, MCD, FCT, PAP, Media, MediaAcessoES, AnoLectivo, DataCarta, TermoFolha, TermoLivro, Lista1, MCD_DecLei139, Media_DecLei139, MediaAcessoES_DecLei139))

            End If

        Next

        Return lret
    End Function
    ''' <summary>
    ''' Verifica se o módulo foi copiado de outra turma... se foi não deixa alterar a nota.
    ''' </summary>
    ''' <param name="PKLinhaMatriculaModulo"></param>
    ''' <returns></returns>
    ''' <remarks>09/11/12</remarks>
    Private Function CheckLinhaMatriculaModuloRecuperada(PKLinhaMatriculaModulo As Integer) As Boolean
        ' True when a log row names this module line as Fk_LinhaMatriculaModuloNova, meaning the
        ' line appears in MatriculasRecuperadasLinhaMatricLOG.
        Dim lDR As New MatriculasRecuperadasLinhaMatricLOG(MatriculasRecuperadasLinhaMatricLOG.Columns.Fk_LinhaMatriculaModuloNova, PKLinhaMatriculaModulo)

        Return Not lDR.IsNew
    End Function

    ''' <summary>
    ''' Calcula a NotaFinal resultante dos módulos da disciplina e respectiva situação
    ''' </summary>
    ''' <param name="LTurma"></param>
    ''' <param name="PK_LinhaMatricula"></param>
    ''' <param name="Pk_OfertaCurricular"></param>
    ''' <param name="PKAluno"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculaNotaFinalDisciplina(ByVal LTurma As List(Of Integer), ByVal PK_LinhaMatricula As Integer, ByVal Pk_OfertaCurricular As Integer, ByVal PKAluno As Integer, idDisciplina As Integer, ConfigOrdemNAturalModulos As Boolean) As Double
        'Subtraido no calculo dos módulos à ordem lectiva as situações de ajustamento 

        Dim lMS As New MatriculaService
        Dim lMODS As New ModuloService
        Dim lUT As New UtilService

        ' Normal and equivalence grades are summed and counted apart, because the equivalence
        ' modules later count together as a single module.
        Dim NotaTotalFinal As Double = 0
        Dim NotaFinal As Double = 0
        Dim NotaTotalEquivalencias As Double = 0
        Dim NotaEquivalencia As Double = 0
        Dim numModulosComNotasEmEquiv As Integer = 0
        Dim numModulosComNotas As Double = 0
        Dim numModulosAjust As Integer = 0
        Dim CasasDecimais As Integer = 0

        ' CasasDecimais is the number of decimals used in every rounding below: one for discipline 323,
        ' none for the rest. With halves away from zero, 12.5 becomes 13 and 12.25 becomes 12.3.
        If idDisciplina = 323 Then
            CasasDecimais = 1
        End If

        ' The module list for this enrolment line and discipline comes from MatriculaService; the
        ' loop reads each module's grade, equivalence flag and situation.
        Dim lListaEmModulo As List(Of DTOMatriculaDeAlunoEmModulo) = lMS.DaModulosMatriculaDisciplinaDosAnosTurmas(PK_LinhaMatricula, Pk_OfertaCurricular, PKAluno, idDisciplina, ConfigOrdemNAturalModulos)

        Dim lnota As Double
        Dim lEquiv As Boolean

        For Each lDEm As DTOMatriculaDeAlunoEmModulo In lListaEmModulo

            lnota = lDEm.Nota
            lEquiv = lDEm.Nota_PorEquivalencia
            ' Annulled modules are only counted, so they can be subtracted from the expected
            ' module total below.
            If lDEm.FK_SituacaoModulo = Type_SituacaoModulo.Anulada Then
                numModulosAjust += 1
            Else
                If lnota <> 0 Then
                    If lEquiv Then 'por equivalencia
                        'Valida se tem nota <> 0 porque a partir de 2011 podem existir 0 em equivalencia. 09/11/12
                        NotaTotalEquivalencias += lnota
                        numModulosComNotasEmEquiv += 1
                    Else
                        NotaTotalFinal += lnota
                        numModulosComNotas += 1
                    End If
                Else
                    'Se houver um módulo não concluído ou sem nota ficam sem notas todos os módulos.
                    numModulosComNotas = 0
                    ' A non-annulled module with grade 0 resets the normal count and stops
                    ' reading; the equivalence count is kept, so earlier equivalence grades can
                    ' still produce a result.
                    Exit For
                End If
            End If
        Next

        ' No counted module of either kind gives 0.
        If numModulosComNotas = 0 And numModulosComNotasEmEquiv = 0 Then
            Return 0.0
        End If

        If numModulosComNotasEmEquiv <> 0 Then

            ' Calcular nota módulos com notas que comtabilizam para a média.
            'somanota/nummodcomnotas
            NotaEquivalencia = Math.Round(NotaTotalEquivalencias / numModulosComNotasEmEquiv, CasasDecimais, MidpointRounding.AwayFromZero)

        End If

        ' The expected module count comes from the course modules of the discipline across the
        ' turmas in LTurma, minus the annulled ones.
        Dim listaModulosDaDisciplinaNoCurso As List(Of Integer) = lMODS.DaListaModulos3AnosCursoPelaDisciplina(LTurma, idDisciplina, Pk_OfertaCurricular)

        Dim numModulosAcabados As Integer = listaModulosDaDisciplinaNoCurso.Count - numModulosAjust


        Dim NumModulosComNotasSistema As Integer = 0
        ' Counted over the whole list, not only the part the loop read, so every non-annulled
        ' module with a non-zero grade counts, normal or equivalence.
        NumModulosComNotasSistema = lListaEmModulo.Where(Function(x) x.Nota <> 0 AndAlso x.FK_SituacaoModulo <> Type_SituacaoModulo.Anulada).Count


        ' The grade is produced only when every expected module has a non-zero grade; otherwise it
        ' is 0.
        If NumModulosComNotasSistema = numModulosAcabados Then

            If NotaEquivalencia <> 0 Then
                'No caso das disciplinas de ChEF e chEF- EA os Ajustamentos feitos pelas Coordenadoras podem ser conciderados como
                'módulos por equivalência e por isso é calculada uma nota equivalente à soma do nº de módulos feitos menos os com ajustamento 
                'a dividir pelo total de módulos ***certos do aluno.
                NotaFinal = Math.Round((NotaTotalFinal + NotaEquivalencia) / (numModulosComNotas + 1), CasasDecimais, MidpointRounding.AwayFromZero)

            Else
                ' Example: grades 12, 14, 15 with three expected modules give 41 / 3 = 13.67,
                ' rounded to 14.
                NotaFinal = Math.Round(NotaTotalFinal / numModulosComNotas, CasasDecimais, MidpointRounding.AwayFromZero)
            End If
        Else
            NotaFinal = 0
        End If

        Return NotaFinal

    End Function


    ''' <summary>
    ''' Cálculo da MCD de um aluno
    ''' </summary>
    ''' <param name="listaDisciplinasHabilit"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculaNotaMCD(ByVal listaDisciplinasHabilit As List(Of DTODisciplinasHabilitacoes)) As Double

        'É necessário verificar primeiro se existe alguma nota com menos de 10 valores, em caso afirmativo MCD = 0 nesse aluno.

        Dim NumDisciplinas As Integer = 0
        Dim NotaHabilit As Double = 0
        Dim classifica As Double = 0

        'Aqui não se contam com as habilitações de ChEF, Intregrar PFC

        For Each Disciplina As DTODisciplinasHabilitacoes In listaDisciplinasHabilit
            ' Discipline 323 adds nothing to the sum or the count.
            If Disciplina.Pk_Disciplina <> 323 Then
                ' The grade is added before the check below, but the early return makes that sum
                ' irrelevant whenever a grade is under 10.
                NotaHabilit = NotaHabilit + Disciplina.ClassificacaoFinal
                NumDisciplinas += 1
                If Disciplina.ClassificacaoFinal < 10 Then
                    Return 0.0
                End If
            End If
        Next
        ' An empty list, or one with only discipline 323, gives 0 instead of dividing by zero.
        If NumDisciplinas = 0 Then
            classifica = 0
        Else
            ' Example: 12, 14 and 15 average to 13.666…, which is passed to UtilService.Arredonda
            ' with one decimal.
            classifica = UtilService.Arredonda(NotaHabilit / NumDisciplinas, 1)
        End If

        Return classifica

    End Function

    ''' <summary>
    ''' Works like CalculaNotaMCD, with one more early return of 0 when discipline 241 has a grade
    ''' of 0.
    ''' </summary>
    Public Function CalculaNotaMCD_DecLei139(ByVal listaDisciplinasHabilit As List(Of DTODisciplinasHabilitacoes)) As Double
        Dim NumDisciplinas As Integer = 0
        Dim NotaHabilit As Double = 0
        Dim classifica As Double = 0

        For Each Disciplina As DTODisciplinasHabilitacoes In listaDisciplinasHabilit
            If Disciplina.Pk_Disciplina <> 323 Then
                If Disciplina.Pk_Disciplina = 241 And Disciplina.ClassificacaoFinal = 0 Then
                    Return 0.0
                End If
                NotaHabilit = NotaHabilit + Disciplina.ClassificacaoFinal
                NumDisciplinas += 1
                If Disciplina.ClassificacaoFinal < 10 Then
                    Return 0.0
                End If
            End If
        Next
        If NumDisciplinas = 0 Then
            classifica = 0
        Else
            classifica = UtilService.Arredonda(NotaHabilit / NumDisciplinas, 1)
        End If

        Return classifica
    End Function
    ''' <summary>
    ''' Calculo discretização de 2:3:7 para obtençâo da nota da Media de Curso
    ''' </summary>
    ''' <param name="MCD"></param>
    ''' <param name="FCT"></param>
    ''' <param name="PAP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculaNotaMediaCurso(ByVal MCD As Decimal, ByVal FCT As Decimal, ByVal PAP As Decimal) As Double

        'É preciso verificar se alguma das pontuações é inferior a 9.5 valores, em caso afirmativo a média de curso não é calculada.

        If MCD < 9.5 Or FCT < 9.5 Or PAP < 9.5 Then
            ' Any of the three below 9.5 gives 0, so 0 also marks "not calculated".
            Return 0
        Else
            ' The weights 2, 0.3 and 0.7 add up to 3, so dividing by 3 keeps the result on the
            ' same scale; MCD 14, FCT 16, PAP 15 give (28 + 4.8 + 10.5) / 3 = 14.43, rounded away
            ' from zero to 14.
            Return CDbl(Math.Round(((2 * MCD) + (0.3D * FCT) + (0.7D * PAP)) / 3, 0, MidpointRounding.AwayFromZero))
        End If

    End Function

    ''' <summary>
    ''' Cálculo da nota de chegada para ingresso no Ensino Superior discretizado de 2:3:7
    ''' </summary>
    ''' <param name="MCD"></param>
    ''' <param name="FCT"></param>
    ''' <param name="PAP"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CalculaNotaMediaAcessoEnsinoSuperior(ByVal MCD As Decimal, ByVal FCT As Decimal, ByVal PAP As Decimal) As Double
        Dim U As New UtilService

        'É preciso verificar se alguma das pontuações é inferior a 9.5 valores, em caso afirmativo a média de curso não é calculada.

        If MCD < 9.5 Or FCT < 9.5 Or PAP < 9.5 Then
            Return 0
        Else
            ' The same weighted average as CalculaNotaMediaCurso, but passed through U.F_Truncate
            ' with one decimal and multiplied by 10 instead of rounded to a whole number; with the
            ' inputs 14, 16, 15 a one-decimal 14.4 becomes 144.
            Return U.F_Truncate(CDbl(((2 * MCD) + (0.3D * FCT) + (0.7D * PAP)) / 3), 1) * 10

        End If

    End Function

    ''' <summary>
    ''' Método que copia as notas de todas as habilitações de um aluno do curso genérico para o curso profissional
    ''' </summary>
    ''' <param name="IDAluno"></param>
    ''' <param name="OrdemNaturalModulos"></param>
    ''' <param name="LNotasCopiar"></param>
    ''' <param name="ListaDAtual"></param>
    ''' <param name="NotaPorEquivalencia"></param>
    ''' <param name="UtilizadorLog"></param>
    ''' <remarks></remarks>
    Public Sub CopiaNotasHabilitacoesDeUmCursoParaOutro(ByVal IDAluno As Integer, ByVal OrdemNaturalModulos As Boolean, ByVal LNotasCopiar As Dictionary(Of DTODisciplinasHabilitacoes, List(Of DTOMatriculaDeAlunoEmModulo)), ByVal ListaDAtual As List(Of DTODisciplinasHabilitacoes), ByVal NotaPorEquivalencia As Boolean, ByVal UtilizadorLog As String)

        Dim CS As New CursoService
        Dim MS As New MatriculaService
        Dim IDCFNovaDisciplinaHab As Integer

        ' Each source discipline in LNotasCopiar is matched to one entry of ListaDAtual, and its
        ' module grades are copied onto the matching modules of that entry.
        For Each Dis As BriteRix.DALDTOs.DTODisciplinasHabilitacoes In LNotasCopiar.Keys

            ' A target entry must share the source's training component, read from each offer
            ' curricular.
            IDCFNovaDisciplinaHab = CS.DaIDComponenteFormacaoPelaOfertaCurricular(Dis.Pk_OfertaCurricular)

            ' Keeps only the entries of ListaDAtual whose discipline key equals the source's.
            Dim lListaDAntiga = From x In ListaDAtual
                                Where Not x.Pk_Disciplina <> Dis.Pk_Disciplina

            ' With no entry of the same discipline there is nothing to copy into, so the next
            ' source discipline is taken.
            If lListaDAntiga Is Nothing Then
                Continue For
            ElseIf lListaDAntiga.Count = 0 Then
                Continue For
            End If

            For Each itm As DTODisciplinasHabilitacoes In lListaDAntiga

                ' Entries from another training component are skipped.
                If CS.DaIDComponenteFormacaoPelaOfertaCurricular(itm.Pk_OfertaCurricular) = IDCFNovaDisciplinaHab Then
                Else
                    Continue For
                End If

                ' The target's current modules are loaded so source modules can be paired with
                ' them.
                Dim lListaMAntigos As List(Of DTOMatriculaDeAlunoEmModulo) = MS.DaModulosMatriculaDisciplinaDosAnosTurmas(itm.PK_LinhaMatricula, itm.Pk_OfertaCurricular, IDAluno, itm.Pk_Disciplina, OrdemNaturalModulos)

                For Each MNotas As DTOMatriculaDeAlunoEmModulo In LNotasCopiar(Dis)

                    ' Source modules with grade 0, or whose date text is shorter than five
                    ' characters (which includes ""), are not copied.
                    If MNotas.Nota = 0 Then
                        Continue For
                    ElseIf MNotas.DataNota.Length < 5 Then
                        Continue For
                    End If

                    ' Pairing is by both Codigo and NomeModulo; when several target modules match,
                    ' the first one receives the grade.
                    Dim lMEnova = From x In lListaMAntigos
                                  Where x.Codigo = MNotas.Codigo _
                                  And x.NomeModulo = MNotas.NomeModulo

                    If lMEnova Is Nothing Then
                        Continue For
                    ElseIf lMEnova.Count = 0 Then
                        Continue For
                    End If

                    Dim LMnova As LinhaMatriculaModulo = New LinhaMatriculaModulo(lMEnova(0).Pk_LinhaMatriculaModulo)
                    ' A target key with no stored LinhaMatriculaModulo is skipped, so the copy
                    ' never inserts module lines.
                    If LMnova.IsNew Then
                        Continue For
                    End If

                    LMnova.Nota = MNotas.Nota
                    LMnova.DataNota = UtilService.CDateMinha(MNotas.DataNota)
                    ' Every copied grade gets the same equivalence flag, the one passed in by the
                    ' caller.
                    LMnova.NotaPorEquivalencia = NotaPorEquivalencia
                    LMnova.Save(UtilizadorLog)

                Next

                ' Only the first entry that passed the component check receives grades; later
                ' matching entries are left unchanged.
                Exit For

            Next

        Next

    End Sub


    Public Function checkHabilitacaoDecLei139(ByVal FKAluno As Integer) As Boolean

        Dim lds As DataSet
        Dim AnoLect As String
        ' Reads AnoLectivoConclusao from every Habilitacao over all Matriculas of the student,
        ' leaving out empty values.
        lds = DB.Select(Habilitacao.Columns.AnoLectivoConclusao).From(Habilitacao.Schema).InnerJoin(Matricula.Pk_MatriculaColumn, Habilitacao.Fk_MatriculaColumn).Where(Matricula.Columns.Fk_Aluno).IsEqualTo(FKAluno).And(Habilitacao.Columns.AnoLectivoConclusao).IsNotEqualTo("").ExecuteDataSet
        For Each lDR As DataRow In lds.Tables(0).Rows
            AnoLect = lDR.Try("AnoLectivoConclusao", "0")
            ' A numeric text such as 2015 is compared; text with a separator fails IsNumeric and
            ' is skipped, so it can never make the result True.
            If IsNumeric(AnoLect) Then
                ' One value of at least 2014 is enough to return True; otherwise the result is
                ' False, including when the student has no Habilitacao.
                If CInt(AnoLect) >= 2014 Then
                    Return True
                End If
            End If
        Next

        Return False
    End Function

End Class



End Namespace
