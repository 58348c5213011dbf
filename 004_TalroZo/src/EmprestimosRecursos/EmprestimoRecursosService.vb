' Reads and writes per-student resource-loan records, with helpers for the Escola Digital kit
' initiative. Callers work with DTOEmprestimoRecurso; Save maps it to the EmprestimoRecursos model
' and then deletes, inserts or updates the row through OrmLite. When asked, Save first writes an
' audit trail of the changed fields. SaveLog diffs the stored row against the incoming model and
' logs readable lines against the student.
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports ServiceStack.OrmLite
Imports MilaLia.Core.Extensions.Dates
Imports InovarDal.IdentDataConnection
Imports System.Data

Namespace EmprestimosRecursos
	Public Class EmprestimoRecursosService

        ''' <summary>
        ''' True when any row for the student has the kit initiative, whatever its state or dates.
        ''' </summary>
        Public Shared Function TemRegistoKitEscolaDigital(idAluno As Integer) As Boolean
            Return Any(Of EmprestimoRecursos)(Function(x) x.IdAluno = idAluno AndAlso x.IdIniciativa = CInt(Iniciativa.EscolaDigitalKit))
        End Function

        ''' <summary>
        ''' Counts only a kit still held: the state is Sim and no return date has been recorded.
        ''' </summary>
        Public Shared Function TemKitEscolaDigitalPorEntregar(idAluno As Integer) As Boolean
            Return Any(Of EmprestimoRecursos)(Function(x) x.IdAluno = idAluno AndAlso x.IdIniciativa = CInt(Iniciativa.EscolaDigitalKit) AndAlso x.Estado = Estado.Sim.Id AndAlso x.DataDevolucao Is Nothing)
        End Function

        Public Shared Function GetAvisoTransferidoComKitEscolaDigital() As String
            Return "Atenção!" + Environment.NewLine + Environment.NewLine + "Este aluno tem um kit da Escola Digital e não deve ser transferido sem devolvê-lo."
        End Function

        ''' <summary>
        ''' Returns Nothing when there is no kit row. If there are several, FirstOrDefault picks one
        ''' without any ordering.
        ''' </summary>
        Public Shared Function GetRegistoKitEscolaDigital(idAluno As Integer) As DTOEmprestimoRecurso
            Dim registo = FirstOrDefault(Of EmprestimoRecursos)(Function(x) x.IdAluno = idAluno AndAlso x.IdIniciativa = CInt(Iniciativa.EscolaDigitalKit))
            If registo Is Nothing Then Return Nothing
            Return ToDTO(registo)
        End Function

        Public Shared Function SaveRegistoKitEscolaDigital(registo As DTOEmprestimoRecurso, userId As Integer, user As String, ip As String, doSaveLog As Boolean) As DTOEmprestimoRecurso
            ' Forces the kit initiative, whatever the caller set, before the shared Save runs.
            registo.Iniciativa = Iniciativa.EscolaDigitalKit

            Return Save(registo, userId, user, ip, doSaveLog)
        End Function

        Public Shared Function Save(registo As DTOEmprestimoRecurso, userId As Integer, user As String, ip As String, doSaveLog As Boolean) As DTOEmprestimoRecurso
            Dim deleted = False

            ' An IdEstado missing from Estado.GetAll() is treated as a delete request. A new
            ' record (Id <= 0) has nothing to delete, so the DTO is returned as it came in.
            If Not Estado.GetAll().Any(Function(x) x.Id = registo.IdEstado) Then
                deleted = True
                If registo.Id <= 0 Then Return registo
            End If

            ' Context string built from the user and ip, passed to db.Save with the write.
            Dim contextInfo As String = EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 250)

            ' State Nao clears both dates before mapping. If they were set, the audit log then
            ' shows them changed to 'vazio'.
            If registo.IdEstado = Estado.Nao.Id Then
                registo.DataDevolucao = Nothing
                registo.DataRececao = Nothing
            End If

            Dim ormModel As EmprestimoRecursos = FromDTO(registo)

            Using db As IDbConnection = DBFactory.OpenDbConnection()
                ' Only existing rows are logged or deleted. The stored row is read before any
                ' write so that the log can compare old values with new ones.
                If registo.Id > 0 Then
                    If doSaveLog Then
                        Dim beforeSave = db.GetByIdParam(Of EmprestimoRecursos)(registo.Id)
                        SaveLog(beforeSave, ormModel, deleted, userId, ip)
                    End If

                    ' A delete skips db.Save and resets Id to 0, so the caller gets the DTO back
                    ' without an id.
                    If deleted Then
                        db.DeleteByIdParam(Of EmprestimoRecursos)(registo.Id)
                        registo.Id = 0
                        Return registo
                    End If
                End If

                ' For a new record OrmLite inserts and fills ormModel.Id, which is copied back to
                ' the DTO below.
                db.Save(ormModel, contextInfo)
            End Using

            registo.Id = ormModel.Id

            Return registo
        End Function

        Private Shared Function ToDTO(model As EmprestimoRecursos) As DTOEmprestimoRecurso
            Return New DTOEmprestimoRecurso(model.Id, model.IdAluno, model.AnoLetivo, CType(model.IdIniciativa, Iniciativa), model.Estado, model.DataRececao, model.DataDevolucao, model.Observacoes)
        End Function
        Private Shared Function FromDTO(dto As DTOEmprestimoRecurso) As EmprestimoRecursos
            Return New EmprestimoRecursos(
                dto.Id,
                dto.IdAluno,
                dto.AnoLetivo,
                dto.Iniciativa,
                dto.IdEstado,
                dto.DataRececao,
                dto.DataDevolucao,
                dto.Observacoes
            )
        End Function

        Private Shared Sub SaveLog(beforeSave As EmprestimoRecursos, registoToSave As EmprestimoRecursos, deleted As Boolean, idUser As Integer, ip As String)
            ' With no stored row to compare against, nothing is logged.
            If beforeSave Is Nothing OrElse beforeSave.Id = 0 Then Return
            Dim items As New List(Of String)

            Dim estados = Estado.GetAll()
            Dim semInformacao = "vazio"
            ' Prefix for each log line; it stays empty for initiatives other than the kit.
            Dim descricao As String = If(registoToSave.IdIniciativa = CInt(Iniciativa.EscolaDigitalKit), "Kit da escola digital", "")
            ' A delete logs only the removal line with today's date, jumping past the field
            ' comparisons.
            If deleted Then
                items.Add(String.Format("{0} - Informação removida a {1}.", descricao, Now.To_ddmmyyyy_ZeroPadded()))
                GoTo Save
            End If

            If beforeSave.Estado <> registoToSave.Estado Then
                items.Add(String.Format("{0} - Beneficia de kit alterado de '{1}' para '{2}'.", descricao, GetDescricaoEstado(estados, beforeSave.Estado, semInformacao), GetDescricaoEstado(estados, registoToSave.Estado, semInformacao)))
            End If

            ' Nullable.Equals treats two Nothing values as equal, so saving an empty date over an
            ' empty date adds no line.
            If Not Nullable.Equals(beforeSave.DataRececao, registoToSave.DataRececao) Then
                items.Add(String.Format("{0} - Data em que recebeu ou prescindiu alterada de '{1}' para '{2}'.", descricao, GetDataAsString(beforeSave.DataRececao, semInformacao), GetDataAsString(registoToSave.DataRececao, semInformacao)))
            End If

            If Not Nullable.Equals(beforeSave.DataDevolucao, registoToSave.DataDevolucao) Then
                items.Add(String.Format("{0} - Data em que devolveu alterada de '{1}' para '{2}'.", descricao, GetDataAsString(beforeSave.DataDevolucao, semInformacao), GetDataAsString(registoToSave.DataDevolucao, semInformacao)))
            End If

Save:
            ' With no differences no entry is written; for example, resaving unchanged values logs
            ' nothing.
            If items.Any() Then

                LogIdentificacao.Log(registoToSave.IdAluno, idUser, ip, items)
            End If
        End Sub

        ''' <summary>
        ''' A missing date shows as the given placeholder, such as 'vazio', instead of a blank.
        ''' </summary>
        Private Shared Function GetDataAsString(data As Date?, defaultEmpty As String) As String
            If data.HasValue Then
                Return data.To_ddmmyyyy_ZeroPadded("")
            End If

            Return defaultEmpty
        End Function

        ''' <summary>
        ''' An id not found in the state list falls back to the placeholder rather than failing.
        ''' </summary>
        Private Shared Function GetDescricaoEstado(estados As List(Of Estado), idEstado As Integer, defaultEmpty As String) As String
            Dim item = estados.Find(Function(x) x.Id = idEstado)
            If item IsNot Nothing Then
                Return item.Descricao
            End If
            Return defaultEmpty
        End Function

    End Class

End Namespace
