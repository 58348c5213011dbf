' Records, updates and removes student absences, mostly on module enrolment lines
' (MatriculaFaltaModulo), with one path for discipline lines (MatriculaFaltum). Incoming absences
' are either single values or DTO lists, in which a type of 0 means the absence should be removed.
' Depending on the method, writes go one by one, batched through a collection's BatchSave, or
' through a single SQL DELETE. A last method sets the maximum absences on a modular offer reached
' through a shift.
Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core

Public Class FaltasBll
    Public Sub GravaFaltaAlunoDisciplinas(ByVal pkFaltaMatricula As Integer, ByVal pkTipoFalta As Integer, ByVal data As Date, ByVal pkLinhaMatricula As Integer, ByVal horaInicio As String, ByVal horaTermo As String)
        Dim objFalta As New MatriculaFaltum(pkFaltaMatricula)
        objFalta.Fk_TipoFalta = pkTipoFalta
        objFalta.DataFalta = data
        objFalta.Fk_LinhaMatricula = pkLinhaMatricula
        objFalta.HoraInicio = horaInicio
        objFalta.HoraTermo = horaTermo
        objFalta.Save()
    End Sub

    ''' <summary>
    ''' Dictionary keys are existing absence keys and values are the new absence type. Only records
    ''' that already exist are retyped, and all of them are written in one BatchSave.
    ''' </summary>
    Public Sub GravaMarcacaoFaltas(dFaltas As Dictionary(Of Integer, Integer))
        Dim lFaltas As New MatriculaFaltaModuloCollection

        For Each i In dFaltas
            Dim objFalta = New MatriculaFaltaModulo(i.Key)

            ' An IsNew object means the key found no stored absence. Adding it would insert an
            ' absence with no date or line, so it is skipped.
            If objFalta.IsNew Then
                'falta que não existe mas já foi registada anteriormente
            Else
                objFalta.Fk_TipoFalta = i.Value
                lFaltas.Add(objFalta)
            End If
        Next

        lFaltas.BatchSave()
    End Sub

    Public Sub ApagaMarcacaoFalta(IDMatriculaFalta As Integer)
        MatriculaFaltaModulo.Delete(IDMatriculaFalta)
    End Sub

    Public Sub GravaFaltaAluno(ByVal pkFaltaMatricula As Integer, ByVal pkTipoFalta As Integer, ByVal data As Date, ByVal pkLinhaMatricula As Integer, ByVal horaInicio As String, ByVal horaTermo As String)
        Dim objFalta As New MatriculaFaltaModulo(pkFaltaMatricula)
        objFalta.Fk_TipoFalta = pkTipoFalta
        objFalta.DataFalta = data
        objFalta.Fk_LinhaMatriculaModulo = pkLinhaMatricula
        objFalta.HoraInicio = horaInicio
        objFalta.HoraTermo = horaTermo
        objFalta.Save()
    End Sub


    ''' <summary>
    ''' Each absence is saved on its own so its key is known at once. The result maps the
    ''' enrolment-line key to the absence key. If two DTOs share a line, the later one wins.
    ''' </summary>
    Public Function GravaFaltasERetornaPks(ByVal lFaltas As List(Of DALDTOs.DTOFalta)) As Dictionary(Of Integer, Integer)
        Dim dComPks As New Dictionary(Of Integer, Integer)

        Dim lApagar As New List(Of Integer)

        For Each f As DALDTOs.DTOFalta In lFaltas
            ' Type 0 with key 0 was never stored, so it is ignored. Type 0 with a stored key is
            ' queued and removed by one DELETE ... IN after the loop.
            If f.FK_TipoFalta = 0 Then
                'Se não está justificada nem injustificada - apaga a falta
                If f.PK_MatriculaFalta <> 0 Then
                    lApagar.Add(f.PK_MatriculaFalta)
                End If
            Else
                Dim objFalta As New MatriculaFaltaModulo(f.PK_MatriculaFalta)
                objFalta.DataFalta = f.DataFalta
                objFalta.Fk_LinhaMatriculaModulo = f.FK_LinhaMatricula
                objFalta.HoraInicio = f.HoraInicio
                objFalta.HoraTermo = f.HoraTermo
                objFalta.Fk_TipoFalta = f.FK_TipoFalta
                objFalta.Save()
                dComPks(objFalta.Fk_LinhaMatriculaModulo) = objFalta.Pk_MatriculaFaltaModulo
            End If
        Next

        If lApagar.Count > 0 Then
            DB.Delete().From(MatriculaFaltaModulo.Schema).Where(MatriculaFaltaModulo.Columns.Pk_MatriculaFaltaModulo).[In](lApagar).Execute()
        End If

        Return dComPks
    End Function

    ''' <summary>
    ''' Recebe uma lista de alunos (Pks da matricula), e a data de um dia de aulas
    ''' No dia das aulas apaga as faltas destes alunos.
    ''' </summary>
    Public Sub ApagaFaltasTodoDiaAlunosModulos(pksMatricula As List(Of Integer), data As DateTime)
        ' Removes every absence, on any module line of the given enrolments, dated on that day.
        ' The key list is inlined by BuildIN, while the date goes in as a parameter. Style 105 in
        ' CONVERT is dd-mm-yyyy.
        Dim sqlDelete As String = "DELETE " & Tables.MatriculaFaltaModulo _
                            & " FROM " & Tables.MatriculaFaltaModulo _
                            & " JOIN " & Tables.LinhaMatriculaModulo _
                            & " ON " & MatriculaFaltaModulo.Columns.Fk_LinhaMatriculaModulo & " = " & LinhaMatriculaModulo.Columns.Pk_LinhaMatriculaModulo _
                            & " WHERE " & LinhaMatriculaModulo.Fk_MatriculaColumn.QualifiedName & " IN " & GLOBAL_.UtilService.BuildIN(pksMatricula, "") _
                            & " AND " & MatriculaFaltaModulo.Columns.DataFalta & " = CONVERT(DATETIME, @data, 105)"
        Dim utilService As New GLOBAL_.UtilService
        ' data.Date drops the time of day, so only absences stored at that day's midnight match.
        SQL.X(SubSonicHelper.ConnString.SubsonicProviderHelpers.Basico, sqlDelete, SQL.Parameter(Of Date)("data", data.Date))

    End Sub

    ''' <summary>
    ''' Like GravaFaltasERetornaPks but returns nothing. Removals run immediately and one by one,
    ''' while saves are deferred to one BatchSave. Only positive keys are deleted.
    ''' </summary>
    Public Sub GravaFaltas(ByVal lFaltas As List(Of DALDTOs.DTOFalta))
        Dim lFaltasBatchSave As New MatriculaFaltaModuloCollection


        For Each f As DALDTOs.DTOFalta In lFaltas
            If f.FK_TipoFalta = 0 Then
                'Se não está justificada nem injustificada - apaga a falta
                If f.PK_MatriculaFalta > 0 Then
                    MatriculaFaltaModulo.Delete(f.PK_MatriculaFalta)
                End If
            Else
                Dim objFalta As New MatriculaFaltaModulo(f.PK_MatriculaFalta)
                objFalta.DataFalta = f.DataFalta
                objFalta.Fk_LinhaMatriculaModulo = f.FK_LinhaMatricula
                objFalta.Fk_TipoFalta = f.FK_TipoFalta
                objFalta.HoraInicio = f.HoraInicio
                objFalta.HoraTermo = f.HoraTermo
                lFaltasBatchSave.Add(objFalta)
            End If
        Next

        lFaltasBatchSave.BatchSave()

    End Sub

    Public Sub GravaNumeroMaximoFaltas(ByVal pkOfertaTurno As Integer, ByVal carga As Double)

        Dim objOfertaTurno As New OfertaTurnoModulo(pkOfertaTurno)
        Dim objOfertaModular As New OfertaModular(objOfertaTurno.Fk_OfertaModular)

        ' If the shift's offer cannot be loaded, the call does nothing and raises no error.
        If objOfertaModular.IsNew Then
            Exit Sub
        End If

        objOfertaModular.MaximoFaltas = carga
        objOfertaModular.Save()
    End Sub
End Class
