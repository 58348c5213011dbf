' Reads the assignments that link professors to class shifts and shapes them for display, using
' SubSonic's query builder. GetListaDisciplinasProfessor starts from one professor and school
' year. It joins shift, curricular offer, distribution, matrix, subject and class, then rewrites
' each row's subject label and key in place. GetListaProfessores starts from a list of class keys,
' gathers the professors teaching in them, loads their records in one query and maps them to DTOs
' sorted by name. Neither method writes to the database, and the class holds no state between
' calls.
Imports System.Data.SqlClient
Imports BriteRix.DAL
Imports TalroZo.DALDTOs
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core
Imports SubSonic
Imports System.Web
Imports System.Runtime.InteropServices

Namespace Profissional
Public Class UtilsProfessorService

    ''' <summary>
    ''' Devolve a lista de Disciplinas associadas a um Professor
    ''' </summary>
    ''' <param name="IDProfessor">PK do Professor</param>
    Public Function GetListaDisciplinasProfessor(IDProfessor As Integer, AnoLetivo As Integer, AnoCurricular123 As Boolean) As DataTable

        ' Used once per row to decide whether the shift number belongs in the label.
        Dim _cursoService As New CursoService
        Dim ResultTable As New DataTable
        ' Every column is grouped, so rows repeated by the joins collapse to one per distinct
        ' combination. The subject code is selected twice: its IDDisciplinaIDOfertaTurno copy only
        ' reserves a column that the loop overwrites with the composite key. Offers whose
        ' CargaHoraria is zero are dropped.
        ResultTable = DB.Select( _
            New Aggregate(Disciplina.Pk_DisciplinaColumn, "IDDisciplina", AggregateFunction.GroupBy),
            New Aggregate(Disciplina.SiglaColumn, "IDDisciplinaIDOfertaTurno", AggregateFunction.GroupBy),
                                 New Aggregate(Disciplina.NomeExtensoColumn, "Disciplina", AggregateFunction.GroupBy),
                                 New Aggregate(OfertaTurno.Pk_OfertaTurnoColumn, "IDOfertaTurno", AggregateFunction.GroupBy),
                                 New Aggregate(OfertaTurno.NumeroColumn, "NumeroTurno", AggregateFunction.GroupBy),
                                 New Aggregate(ProfessorTurno.Fk_ProfessorColumn, AggregateFunction.GroupBy),
                                 New Aggregate(OfertaCurricular.Fk_TurmaColumn, AggregateFunction.GroupBy),
                                 New Aggregate(Disciplina.SiglaColumn, "Abreviatura", AggregateFunction.GroupBy),
                                 New Aggregate(MatrizCurricular.Fk_ComponenteFormacaoColumn, "IDComponenteFormacao", AggregateFunction.GroupBy),
                                 New Aggregate(MatrizCurricular.Fk_GrupoOpcaoDisciplinarColumn, "IDGrupoOpcaoDisciplinar", AggregateFunction.GroupBy),
                                 New Aggregate(Turma.Fk_AnoColumn, "IDAno", AggregateFunction.GroupBy),
                                 New Aggregate(Turma.DesignacaoColumn, "NomeTurma", AggregateFunction.GroupBy)
                                 ) _
            .From(ProfessorTurno.Schema) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .InnerJoin(DistribuicaoCurricular.Pk_DistribuicaoCurricularColumn, OfertaCurricular.Fk_DistribuicaoCurricularColumn) _
            .InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, DistribuicaoCurricular.Fk_MatrizCurricularColumn) _
            .InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn) _
            .InnerJoin(Turma.Pk_TurmaColumn, OfertaCurricular.Fk_TurmaColumn) _
            .Where(ProfessorTurno.Columns.Fk_Professor).IsEqualTo(IDProfessor) _
           .And(Turma.Columns.AnoLectivo).IsEqualTo(AnoLetivo) _
            .And(OfertaCurricular.Columns.CargaHoraria).IsNotEqualTo(0) _
            .OrderAsc(Disciplina.NomeExtensoColumn.QualifiedName) _
            .ExecuteDataSet().Tables(0)

        For Each row As DataRow In ResultTable.Rows
            Dim ano As Integer = row.Try("IDAno", 0)
            Dim ipc As Integer = 0
            Dim componentefinal = ""

            ' The DBNull test must come first, since CInt on DBNull throws. The suffix is added
            ' only when the component is 14 and an optional disciplinary group is set.
            If (row("IDComponenteFormacao") IsNot DBNull.Value) Then
                If CInt(row("IDComponenteFormacao")) = 14 And row("IDGrupoOpcaoDisciplinar") IsNot DBNull.Value Then
                    componentefinal = " - F. Técnica"
                End If
            End If

            ' The year key is offset by 4 before lookup, so IDAno 6 is passed as 10. A missing
            ' IDAno becomes 0 and is passed as 4. The class name follows after a space.
            Dim anoTurma = UtilService.GetDescricaoAnoCurricular(row.Try("IDAno", 0) + 4, AnoCurricular123) & " " & row.Try(Of String)("NomeTurma", "")

            ' With shifts, a row gives "(anoTurma)Name (T2)" plus any suffix. Without shifts the
            ' "(T2)" part is omitted. No space follows the closing parenthesis.
            If _cursoService.VerificaDisciplinaTemTurno(CInt(row("IDOfertaTurno"))) Then
                row("Disciplina") = "(" & anoTurma & ")" & CStr(row("Disciplina")) & " (T" & CStr(row("NumeroTurno")) & ")" & componentefinal
            Else
                row("Disciplina") = "(" & anoTurma & ")" & CStr(row("Disciplina")) & componentefinal
            End If
            ' IDDisciplina 12 and IDOfertaTurno 40 give "12#40", so callers can carry both keys in
            ' one value and split on "#".
            row("IDDisciplinaIDOfertaTurno") = CStr(row("IDDisciplina")) & "#" & CStr(row("IDOfertaTurno"))
            ' Marks the rewritten row as unchanged, so these display edits do not show up as
            ' pending modifications through GetChanges or a data adapter.
            row.AcceptChanges()
        Next

        Return ResultTable
    End Function

    ''' <summary>
    ''' Retorna a lista de Professores associados às Turmas indicadas
    ''' </summary>
    ''' <returns>Coleção do tipo DTOProfessores</returns>
    Public Function GetListaProfessores(ByVal LPksTurmas As List(Of Integer)) As List(Of DTOProfessores)
        Dim Professores As New List(Of DTOProfessores)

        ' An empty class list returns at once instead of building an IN clause with no values.
        If LPksTurmas.Count = 0 Then Return Professores

        Dim dsResultado As DataSet = DB.Select( _
           New Aggregate(ProfessorTurno.Fk_ProfessorColumn, "IDProfessor", AggregateFunction.GroupBy) _
           ) _
           .From(ProfessorTurno.Schema) _
           .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, ProfessorTurno.Fk_OfertaTurnoColumn) _
           .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
           .Where(OfertaCurricular.Columns.Fk_Turma).In(LPksTurmas) _
           .ExecuteDataSet()
        ' The grouped IDProfessor values become the key list for loading professor records.
        Dim dtProfessores = dsResultado.Tables(0).Distinct("IDProfessor")
        Dim LPKsProfessores As List(Of Integer) = dtProfessores.ToList()

        If LPKsProfessores.Count = 0 Then Return Professores

        ' All matching professor records are fetched in one query and then searched in memory,
        ' rather than loaded one per id.
        Dim lstProfs = (New DALIDENT.ProfessorCollection) _
                           .Where(DALIDENT.Professor.Columns.Pk_Professor, Comparison.In, IIf(LPKsProfessores.Count = 0, (New Integer() {0}).ToList(), LPKsProfessores)) _
                           .Load.GetList

        ' Walks the grouped rows, so each professor id is handled once. Ids with no loaded record
        ' are skipped silently.
        For Each Item As DataRow In dsResultado.Tables(0).Rows
            Dim IDProfessor = Item.Try("IDProfessor", 0)
            Dim objProfessor As DALIDENT.Professor = lstProfs.Find(Function(x) x.Pk_Professor = IDProfessor)
            If objProfessor IsNot Nothing Then
                ' The final DTO argument is always passed as an empty string.
                Professores.Add(New DTOProfessores(
                                objProfessor.Nome,
                                objProfessor.NomeReduzido,
                                objProfessor.NumeroContribuinte,
                                objProfessor.Email,
                                objProfessor.Fk_Escola,
                                objProfessor.Pk_Professor,
                                objProfessor.Telefone,
                                objProfessor.NumID,
                                objProfessor.Apagado,
                                objProfessor.Fk_Pessoal,
                                objProfessor.ProfessorExternoEscola,
                                objProfessor.NumeroDeProcesso, ""
                                ))
            End If
        Next

        ' Sorting by Nome gives a stable display order, whatever order the query returned.
        Return Professores.OrderBy(Function(x) x.Nome).ToList
    End Function

End Class
End Namespace
