' Saves the modular offers of a turma with their numbered shifts, lists the shift numbers of a
' discipline or module, and saves teacher assignments with their weekly workload.
' GravaModulosTurma creates or updates each module with hours, gives a new one shift 1, and adds
' or deletes shifts to move from TurnoInicial to Turno. GravaProfessorUnidadesCurriculares sends
' teacher entries to the module or the discipline path. Each path saves the assignments, can copy
' active ones to every shift of the turma's other offers, then adds a ProfessorCargaHorarium row
' for each entry that lacks one. DaListaTurnosUnidadeCurricular likewise picks the module or
' discipline query.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.InovarProfij
Imports SubSonic


Namespace InovarProfij
Partial Public Class TurmasService

    ''' <summary>
    ''' Returns the keys of the saved OfertaModular rows in input order. Entries with zero or
    ''' negative weekly hours are skipped entirely, so their shifts are neither added nor removed.
    ''' </summary>
    Private Function GravaModulosTurma(ByVal pkTurma As Integer, ByVal lDisciplinas As List(Of DALDTOs.DtoModulosDisciplinasTurmaProfij)) As List(Of Integer)
        Dim lPKsModulos As New List(Of Integer)

        ' New shift rows from all modules are gathered here and written in one BatchSave after the
        ' loop, while deletions run at once inside the loop.
        Dim cOferataTurnos As New GalmelioDal.DALENSINOBASICO.OfertaTurnoModuloCollection


        For Each md In lDisciplinas.Where(Function(x) x.CargaHorariaSemanal > 0)
            ' Loads the offer for FK_OfertaModular or starts a new one. IsNew is read before Save
            ' because saving marks the record as stored and fills Pk_OfertaModular, which the
            ' shift rows below need.
            Dim modulo As New OfertaModular(md.FK_OfertaModular)
            modulo.Fk_Turma = pkTurma
            modulo.Fk_MatrizModular = md.FK_MatrizModular
            modulo.CargaHorariaSemanal = md.CargaHorariaSemanal
            Dim isNew As Boolean = modulo.IsNew
            modulo.Save()
            lPKsModulos.Add(modulo.Pk_OfertaModular)

            ' A newly created offer gets shift number 1, with NumeroInicialSumario starting at 1.
            If isNew Then
                'TRATA O PRIMEIRO
                Dim ot As New GalmelioDal.DALENSINOBASICO.OfertaTurnoModulo
                ot.Fk_OfertaModular = modulo.Pk_OfertaModular
                ot.Numero = 1 'Ovb, é novo!
                ot.NumeroInicialSumario = 1
                cOferataTurnos.Add(ot)
            End If



            ' Shifts are numbered from 1 upward. The gap between TurnoInicial and Turno decides
            ' whether shifts are added, removed or left as they are.
            If md.Turno = md.TurnoInicial Then
                'NÃO FAZ NADA
            ElseIf md.Turno > md.TurnoInicial Then
                'Tem que inserir todos os turnos da adição
                For i = md.TurnoInicial + 1 To md.Turno
                    Dim ot As New GalmelioDal.DALENSINOBASICO.OfertaTurnoModulo
                    ot.Fk_OfertaModular = modulo.Pk_OfertaModular
                    ot.Numero = i
                    ot.NumeroInicialSumario = 1
                    cOferataTurnos.Add(ot)
                Next
            Else
                'Tem que eliminar os turnos finais
                Dim lTurnos As New List(Of Integer)

                ' Counts down from TurnoInicial to Turno+1. For example, TurnoInicial 4 and Turno
                ' 2 give [4, 3], and those shifts of this offer are deleted.
                For i = md.TurnoInicial To md.Turno + 1 Step -1
                    lTurnos.Add(i)
                Next

                DB.Delete.From(OfertaTurnoModulo.Schema) _
                    .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).IsEqualTo(md.FK_OfertaModular) _
                    .And(OfertaTurnoModulo.Columns.Numero).In(lTurnos).Execute()
            End If
        Next

        ' Runs after every offer in the loop is saved, so each queued shift already holds its
        ' module key.
        cOferataTurnos.BatchSave()

        Return lPKsModulos
    End Function

    ''' <summary>
    ''' eModulo picks the module-shift query or the discipline-shift query. Both return a single
    ''' column with the alias Turno.
    ''' </summary>
    Public Function DaListaTurnosUnidadeCurricular(ByVal pkTurma As Integer, ByVal pkOfertaCurricular As Integer, ByVal pkUnidadeCurricular As Integer, eModulo As Boolean) As DataTable
        If eModulo Then
            Return DaListaTurnosModulos(pkTurma, pkOfertaCurricular, pkUnidadeCurricular)
        Else
            Return DaListaTurnosDisciplina(pkTurma, pkOfertaCurricular, pkUnidadeCurricular)
        End If
    End Function

    Public Function DaListaTurnosDisciplina(ByVal pkTurma As Integer, ByVal pkOfertaCurricular As Integer, ByVal pkDisciplina As Integer) As DataTable
        ' Groups by shift number so each number appears once. For example, stored shifts 1, 1, 2
        ' give rows 1 and 2, sorted in ascending order.
        Return DB.Select(Aggregate.GroupBy(OfertaTurno.NumeroColumn, "Turno")).From(OfertaTurno.Schema) _
            .Where(OfertaTurno.Columns.Fk_OfertaCurricular).IsEqualTo(pkOfertaCurricular) _
            .OrderAsc(OfertaTurno.Columns.Numero) _
            .ExecuteDataSet().Tables(0)
    End Function

    Public Function DaListaTurnosModulos(ByVal pkTurma As Integer, ByVal pkOfertaCurricular As Integer, ByVal pkModulo As Integer) As DataTable
        ' Joins the module offer to its matrix row and its shift rows. It keeps shifts of the
        ' given turma whose matrix has Fk_Modulo pkModulo and whose offer key equals
        ' pkOfertaCurricular, and grouping gives each shift number once.
        Return DB.Select(Aggregate.GroupBy(OfertaTurnoModulo.NumeroColumn, "Turno")).From(OfertaModular.Schema) _
            .InnerJoin(MatrizModular.Pk_MatrizModularColumn, OfertaModular.Fk_MatrizModularColumn) _
            .InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn) _
            .Where(OfertaTurnoModulo.Columns.Fk_OfertaModular).IsEqualTo(pkOfertaCurricular) _
            .And(OfertaModular.Columns.Fk_Turma).IsEqualTo(pkTurma) _
            .And(MatrizModular.Columns.Fk_Modulo).IsEqualTo(pkModulo) _
            .OrderAsc(OfertaTurno.Columns.Numero) _
            .ExecuteDataSet().Tables(0)
    End Function

    ''' <summary>
    ''' Saves each discipline teacher entry and can copy the active ones. It then makes sure a
    ''' workload row exists per entry for idTurma and idDisciplina.
    ''' </summary>
    Private Sub GravaProfessorDisciplina(ByVal idTurma As Integer, ByVal listaP As List(Of DALDTOs.DTOProfessoresDaModuloDisciplina), insereTodasDisciplinas As Boolean, ByVal idDisciplina As Integer)
        Dim collectionProfDisciplina As New OfertaProfessorCollection
        Dim collectionProfDisciplinaComplemento As New OfertaProfessorCollection

        Dim lProfessores As New List(Of Integer)
        Dim lOfertaTurno As New List(Of Integer)
        Dim lOfertaCurricular As New List(Of Integer)
        For Each p In listaP
            ' A key with no stored row, such as the 0 used for the copies below, gives a new
            ' record. Otherwise the existing row is loaded and its fields are overwritten.
            Dim pd As New OfertaProfessor(p.PK_OfertaProfessor)
            pd.Fk_OfertaTurno = p.FK_OfertaTurno
            pd.Fk_Professor = p.FK_Professor
            pd.Inicio = p.Inicio
            pd.Fim = p.Fim
            pd.Activo = p.Activo
            collectionProfDisciplina.Add(pd)


            ' When copying is requested, an active entry is copied to every shift of the turma's
            ' other curricular offers that have nonzero weekly hours. Inactive entries are never
            ' copied.
            If insereTodasDisciplinas And p.Activo Then
                ' Each result row is one shift of another offer. The shift key is read through the
                ' PKOfertaTurno alias.
                Dim dtT As DataSet = DB.Select(Aggregate.GroupBy(OfertaTurno.Pk_OfertaTurnoColumn, "PKOfertaTurno"), Aggregate.GroupBy(OfertaCurricular.Fk_TurmaColumn), Aggregate.GroupBy(OfertaCurricular.Pk_OfertaCurricularColumn)).From(OfertaCurricular.Schema) _
                            .InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn) _
                            .Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                            .And(OfertaCurricular.Columns.Pk_OfertaCurricular).IsNotEqualTo(p.FK_OfertaCurricular) _
                            .And(OfertaCurricular.Columns.CargaHorariaSemanal).IsNotEqualTo(0) _
                            .ExecuteDataSet

                For Each r As DataRow In dtT.Tables(0).Rows
                    ' Copies are always new and active, and they take the professor, Inicio and
                    ' Fim of the source entry.
                    Dim pdc As New OfertaProfessor(0)
                    pdc.Fk_OfertaTurno = CInt(r("PKOfertaTurno"))
                    pdc.Fk_Professor = p.FK_Professor
                    pdc.Inicio = p.Inicio
                    pdc.Fim = p.Fim
                    pdc.Activo = True

                    collectionProfDisciplinaComplemento.Add(pdc)
                Next

            End If

            ' These lists feed the IN filters of the two lookups that run after saving.
            lOfertaTurno.Add(p.FK_OfertaTurno)
            lProfessores.Add(p.FK_Professor)
            lOfertaCurricular.Add(p.FK_OfertaCurricular)
        Next

        ' Assignments are saved before the workload lookups. The copies get no
        ' ProfessorCargaHorarium rows, because the later loop walks only listaP.
        collectionProfDisciplina.BatchSave()
        collectionProfDisciplinaComplemento.BatchSave()

        Dim dtOfC As DataTable = DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular, OfertaCurricular.Columns.CargaHorariaSemanal).From(OfertaCurricular.Schema) _
            .Where(OfertaCurricular.Columns.Pk_OfertaCurricular).In(lOfertaCurricular) _
            .ExecuteDataSet.Tables(0)
        ' The separate IN filters on shift and professor can return pairings that are not in
        ' listaP. The exact match for each entry is done in memory below.
        Dim dtTCH As DataTable = DB.Select(ProfessorCargaHorarium.Columns.Fk_OfertaTurno, ProfessorCargaHorarium.Columns.Fk_Professor, ProfessorCargaHorarium.Columns.Fk_Turma, ProfessorCargaHorarium.Columns.Fk_Disciplina).From(ProfessorCargaHorarium.Schema) _
            .Where(ProfessorCargaHorarium.Columns.Fk_OfertaTurno).In(lOfertaTurno) _
            .And(ProfessorCargaHorarium.Columns.Fk_Professor).In(lProfessores) _
            .And(ProfessorCargaHorarium.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .And(ProfessorCargaHorarium.Columns.Fk_Disciplina).IsEqualTo(idDisciplina) _
            .ExecuteDataSet.Tables(0)
        Dim cphs As New ProfessorCargaHorariumCollection

        For Each p In listaP
            ' Builds a DataTable filter for this entry's exact shift, professor, turma and
            ' discipline. Any match means the workload row exists, so the entry is skipped. dtTCH
            ' is read once before the loop, so two identical entries both add a row.
            Dim rowI As String = ProfessorCargaHorarium.Columns.Fk_OfertaTurno & " = " & p.FK_OfertaTurno & " AND " & ProfessorCargaHorarium.Columns.Fk_Professor & " = " & p.FK_Professor & " AND " & ProfessorCargaHorarium.Columns.Fk_Turma & " = " & idTurma & " AND " & ProfessorCargaHorarium.Columns.Fk_Disciplina & " = " & idDisciplina
            If dtTCH.Select(rowI).Count > 0 Then Continue For

            Dim pch As New ProfessorCargaHorarium
            Dim cH As Integer = 0
            ' Takes the weekly hours of the entry's curricular offer. With no matching row, the
            ' workload stays 0.
            For Each rowOf As DataRow In dtOfC.Select(OfertaCurricular.Columns.Pk_OfertaCurricular & " = " & p.FK_OfertaCurricular)
                cH = CInt(rowOf(OfertaCurricular.Columns.CargaHorariaSemanal))
            Next

            pch.CargaHoraria = cH
            pch.Fk_Disciplina = idDisciplina
            pch.Fk_OfertaTurno = p.FK_OfertaTurno
            pch.Fk_Professor = p.FK_Professor
            pch.Fk_Turma = idTurma
            cphs.Add(pch)
        Next

        cphs.BatchSave()

    End Sub
    ''' <summary>
    ''' Module version of GravaProfessorDisciplina with the same steps, using OfertaModuloProfessor,
    ''' module shifts and the substitute professor. Workload rows still go to
    ''' ProfessorCargaHorarium, with idModulo stored in Fk_Disciplina.
    ''' </summary>
    Private Sub GravaProfessorModulo(ByVal idTurma As Integer, ByVal listaP As List(Of DALDTOs.DTOProfessoresDaModuloDisciplina), insereTodosModulos As Boolean, ByVal idModulo As Integer)
        Dim collectionProfDisciplina As New OfertaModuloProfessorCollection
        Dim collectionProfDisciplinaComplemento As New OfertaModuloProfessorCollection

        Dim lProfessores As New List(Of Integer)
        Dim lOfertaTurno As New List(Of Integer)
        Dim lOfertaCurricular As New List(Of Integer)
        For Each p In listaP
            Dim pd As New OfertaModuloProfessor(p.PK_OfertaProfessorModulo)
            pd.Fk_OfertaTurnoModulo = p.FK_OfertaTurnoMoludo
            pd.Fk_Professor = p.FK_Professor
            pd.Inicio = p.Inicio
            pd.Fim = p.Fim
            pd.Activo = p.Activo
            ' A missing substitute is stored as no value rather than left at a default key.
            If p.FK_ProfessorSubstitui.HasValue Then pd.Fk_ProfessorSubstitui = p.FK_ProfessorSubstitui.Value Else pd.Fk_ProfessorSubstituiHasValue = False
            collectionProfDisciplina.Add(pd)

            If insereTodosModulos And p.Activo Then
                Dim dtT As DataSet = DB.Select(Aggregate.GroupBy(OfertaTurnoModulo.Pk_OfertaTurnoModuloColumn, "PKOfertaTurno"), Aggregate.GroupBy(OfertaModular.Fk_TurmaColumn), Aggregate.GroupBy(OfertaModular.Pk_OfertaModularColumn)).From(OfertaModular.Schema) _
                            .InnerJoin(OfertaTurnoModulo.Fk_OfertaModularColumn, OfertaModular.Pk_OfertaModularColumn) _
                            .Where(OfertaModular.Columns.Fk_Turma).IsEqualTo(idTurma) _
                            .And(OfertaModular.Columns.Pk_OfertaModular).IsNotEqualTo(p.FK_OfertaModular) _
                            .And(OfertaModular.Columns.CargaHorariaSemanal).IsNotEqualTo(0) _
                            .ExecuteDataSet

                For Each r As DataRow In dtT.Tables(0).Rows
                    Dim pdc As New OfertaModuloProfessor(0)
                    pdc.Fk_OfertaTurnoModulo = CInt(r("PKOfertaTurno"))
                    pdc.Fk_Professor = p.FK_Professor
                    pdc.Inicio = p.Inicio
                    pdc.Fim = p.Fim
                    pdc.Activo = True
                    ' Copies carry the substitute only when the source entry has one. Otherwise
                    ' the new record keeps its default.
                    If p.FK_ProfessorSubstitui.HasValue Then pdc.Fk_ProfessorSubstitui = p.FK_ProfessorSubstitui.Value

                    collectionProfDisciplinaComplemento.Add(pdc)
                Next
            End If

            lOfertaTurno.Add(p.FK_OfertaTurnoMoludo)
            lProfessores.Add(p.FK_Professor)
            ' Holds module offer keys, which are used to look up weekly hours in OfertaModular.
            lOfertaCurricular.Add(p.FK_OfertaModular)
        Next

        collectionProfDisciplina.BatchSave()
        collectionProfDisciplinaComplemento.BatchSave()

        Dim dtOfC As DataTable = DB.Select(OfertaModular.Columns.Pk_OfertaModular, OfertaModular.Columns.CargaHorariaSemanal).From(OfertaModular.Schema) _
            .Where(OfertaModular.Columns.Pk_OfertaModular).In(lOfertaCurricular) _
            .ExecuteDataSet.Tables(0)
        Dim dtTCH As DataTable = DB.Select(ProfessorCargaHorarium.Columns.Fk_OfertaTurno, ProfessorCargaHorarium.Columns.Fk_Professor, ProfessorCargaHorarium.Columns.Fk_Turma, ProfessorCargaHorarium.Columns.Fk_Disciplina).From(ProfessorCargaHorarium.Schema) _
            .Where(ProfessorCargaHorarium.Columns.Fk_OfertaTurno).In(lOfertaTurno) _
            .And(ProfessorCargaHorarium.Columns.Fk_Professor).In(lProfessores) _
            .And(ProfessorCargaHorarium.Columns.Fk_Turma).IsEqualTo(idTurma) _
            .And(ProfessorCargaHorarium.Columns.Fk_Disciplina).IsEqualTo(idModulo) _
            .ExecuteDataSet.Tables(0)
        Dim cphs As New ProfessorCargaHorariumCollection

        For Each p In listaP
            ' Matches FK_OfertaTurnoMoludo against the Fk_OfertaTurno column, the same value
            ' stored in new rows below.
            Dim rowI As String = ProfessorCargaHorarium.Columns.Fk_OfertaTurno & " = " & p.FK_OfertaTurnoMoludo & " AND " & ProfessorCargaHorarium.Columns.Fk_Professor & " = " & p.FK_Professor & " AND " & ProfessorCargaHorarium.Columns.Fk_Turma & " = " & idTurma & " AND " & ProfessorCargaHorarium.Columns.Fk_Disciplina & " = " & idModulo
            If dtTCH.Select(rowI).Count > 0 Then Continue For

            Dim pch As New ProfessorCargaHorarium
            Dim cH As Integer = 0
            ' Weekly hours come from the module offer, and stay 0 when it is not found.
            For Each rowOf As DataRow In dtOfC.Select(OfertaModular.Columns.Pk_OfertaModular & " = " & p.FK_OfertaModular)
                cH = CInt(rowOf(OfertaModular.Columns.CargaHorariaSemanal))
            Next

            pch.CargaHoraria = cH
            pch.Fk_Disciplina = idModulo
            pch.Fk_OfertaTurno = p.FK_OfertaTurnoMoludo
            pch.Fk_Professor = p.FK_Professor
            pch.Fk_Turma = idTurma
            cphs.Add(pch)
        Next

        cphs.BatchSave()

    End Sub

    ''' <summary>
    ''' Splits entries by EModulo and saves only one group: module entries when any exist, otherwise
    ''' discipline entries. For example, two module and three discipline entries save just the two
    ''' modules. An empty list saves nothing.
    ''' </summary>
    Public Sub GravaProfessorUnidadesCurriculares(ByVal idTurma As Integer, ByVal listaP As List(Of DALDTOs.DTOProfessoresDaModuloDisciplina), insereTodasUnidadesCurriculares As Boolean, ByVal idUnidadeCurricular As Integer)
        Dim professoresModulos As New List(Of DALDTOs.DTOProfessoresDaModuloDisciplina)
        Dim professoresDisciplinas As New List(Of DALDTOs.DTOProfessoresDaModuloDisciplina)
        For Each p In listaP.Where(Function(x) x.EModulo)

            professoresModulos.Add(p)

        Next
        For Each p In listaP.Where(Function(x) Not x.EModulo)

            professoresDisciplinas.Add(p)

        Next
        If professoresModulos.Count <> 0 Then
            GravaProfessorModulo(idTurma, professoresModulos, insereTodasUnidadesCurriculares, idUnidadeCurricular)
        ElseIf professoresDisciplinas.Count <> 0 Then
            GravaProfessorDisciplina(idTurma, professoresDisciplinas, insereTodasUnidadesCurriculares, idUnidadeCurricular)
        End If
    End Sub

End Class
End Namespace
