' Builds the data behind several printed reports of the ImpressoesService class: lessons per
' subject and shift offer for a class, companies with their monitors, internship placements,
' company identification, protocol clauses, a teacher's unsummarised non-teaching hours, and a
' class roster. Each method works alone, fetching through other services or SubSonic query
' builders. Each then returns a DataTable whose column names the report binds to, or a dictionary
' of named fields. No state is shared between calls, and services are created inside each call.
Imports TalroZo.GLOBAL_
Imports TalroZo.DALDTOs

Imports InovarDal
Imports InovarDal.DAL
Imports InovarDal.DALENSINOBASICO
Imports InovarDal.DALIDENT

Imports MilaLia.Core
Imports MilaLia.Core.[Shared]
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Dates
Imports MilaLia.Core.Extensions.Collections

Imports System.Data
Imports System.Data.SqlClient
Imports System.Linq

Imports SubSonic

Namespace EnsinoBasico
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Builds one row per distinct subject and shift-offer pair found in the class's PDAs for
        ''' the period. Both lesson counts are the maximum across the students of that pair; for
        ''' example, students with AulasPrevistas of 30, 32 and 32 yield 32. The count columns are
        ''' String, so the Integer maxima are converted when the row is added.
        ''' </summary>
        Public Function ImprimeMapaA02(anoLetivo As Integer, pkTurma As Integer, periodo As Integer) As DataTable

            Dim dt As New DataTable
            dt.Columns.Add("Disciplina", GetType(String))
            dt.Columns.Add("Turno", GetType(String))
            dt.Columns.Add("AulasPrevistas", GetType(String))
            dt.Columns.Add("AulasDadas", GetType(String))
            dt.AcceptChanges()

            'pk_PDA, PK_Disciplina, PK_OfertaTurno
            Dim _PdasAlunosTurma = (New PDAsService).DaPDAsTurmaSemFaltas(pkTurma, periodo, True)

            ' Subject names are keyed by PK_Disciplina; a missing key falls back to an empty name
            ' when the row is written.
            Dim _HST = UtilService.HashNomesDisciplinas(_PdasAlunosTurma.Select(Function(x) x.PK_Disciplina))

            ' Shift offers are keyed by PK_OfertaTurno; a missing key falls back to a new
            ' OfertaTurno, and its Numero is written instead.
            Dim _HOT = UtilService.HashOfertaTurno(_PdasAlunosTurma.Select(Function(x) x.PK_OfertaTurno))

            'determinar as combinações distintas de Disciplina-Oferta.
            Dim distinctDiscOtr = _PdasAlunosTurma.Select(Function(i) New With {Key .PK_Disciplina = i.PK_Disciplina, Key .PK_OfertaTurno = i.PK_OfertaTurno}).Distinct

            ' The anonymous type has Key fields, so Distinct compares by value and each
            ' subject/offer pair yields exactly one row.
            For Each discOtr In distinctDiscOtr

                Dim pkDisc = discOtr.PK_Disciplina
                Dim pkOt = discOtr.PK_OfertaTurno

                Dim pdasAlunosDiscOt = (From x In _PdasAlunosTurma Where x.PK_Disciplina = pkDisc And x.PK_OfertaTurno = pkOt)

                ' The group can't be empty, because the pair was taken from the same list, so Max
                ' does not throw here.
                Dim aulasPrevAluno As Integer = pdasAlunosDiscOt.Select(Function(x) x.AulasPrevistas).Max

                Dim aulasDadas = pdasAlunosDiscOt.Select(Function(x) x.AulasDadas).Max

                dt.Rows.Add(_HST.Try(pkDisc, ""), _HOT.Try(pkOt, New OfertaTurno()).Numero, aulasPrevAluno, aulasDadas)

            Next

            Return dt

        End Function

        ''' <summary>
        ''' Inner join drops companies with no monitor; DISTINCT collapses repeated company/monitor
        ''' pairs, sorted by company name then monitor name.
        ''' </summary>
        Public Function GetMapaEB128() As DataTable
            Return DALENSINOBASICO.DB.Select(
                String.Concat("DISTINCT ", Empresa.Columns.DesignacaoSocial) + " Empresa",
                MonitorEmpresa.Columns.Nome + " Monitor").From(Empresa.Schema).
                    InnerJoin(MonitorEmpresa.Fk_EmpresaColumn, Empresa.Pk_EmpresaColumn).
                    OrderAsc(Empresa.Columns.DesignacaoSocial).
                    OrderAsc(MonitorEmpresa.Columns.Nome).ExecuteDataSet.Tables(0)
        End Function

        ''' <summary>
        ''' Copies each internship of the class into one row (student, company, monitor, supervising
        ''' teacher), in the order the service returns them.
        ''' </summary>
        Public Function GetMapaEB129(pkTurma As Integer) As DataTable

            'MapaEB129DataTable
            Dim dt As New DataTable
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Empresa", GetType(String))
            dt.Columns.Add("Monitor", GetType(String))
            dt.Columns.Add("Prof_Orientador", GetType(String))
            dt.AcceptChanges()

            Dim servicoEstagio As New Vocacional.EstagioService
            Dim estagiosAlunos = servicoEstagio.GetEstagiosDaTurma(pkTurma)

            For Each estagio In estagiosAlunos

                dt.Rows.Add(estagio.Aluno, estagio.Empresa, estagio.Monitor, estagio.ProfOrientador)

            Next

            dt.AcceptChanges()

            Return dt

        End Function

        ''' <summary>
        ''' Keys of the dictionary are the field names the report template fills, so renaming one
        ''' breaks that field.
        ''' </summary>
        Public Function GetMapaEB130(pkEmpresa As Integer) As Dictionary(Of String, String)

            'MapaEB130DataTable
            Dim _DIC As New Dictionary(Of String, String)

            Dim emp As New Empresa(pkEmpresa)
            _DIC("DesignacaoSocialEmpresa") = emp.DesignacaoSocial
            _DIC("NIPC") = emp.Nif
            _DIC("Morada") = emp.Morada
            _DIC("NumTelefone") = emp.Telefone
            _DIC("Email") = emp.EMail
            _DIC("NaturezaJuridica") = emp.NaturezaJuridica
            _DIC("ActividadePrincipal") = emp.ActividadePrincipal
            _DIC("CAE") = emp.CAE
            _DIC("Representante_Nome") = emp.RepresentanteEmpresa
            _DIC("Representante_Cargo") = emp.CargoRepresentante
            _DIC("Observacoes") = emp.Observacoes

            ' Postal code is formatted as CP4, a hyphen, CP3, a space and the locality.
            Dim codPos = New UtilService().DaDadosCodigoPostal(emp.Fk_CodigoPostal)
            _DIC("Cod_Postal") = codPos.CP4 + "-" + codPos.CP3 + " " + codPos.Localidade

            Return _DIC

        End Function

        ''' <summary>
        ''' Writes the company fields into the caller's dictionary, overwriting any existing keys,
        ''' so the caller must pass an existing instance. Returns the clauses stored for this
        ''' company and protocol pair.
        ''' </summary>
        Public Function GetMapaEB131(pkEmpresa As Integer, pkProtocolo As Integer, ByRef data As Dictionary(Of String, String)) As DataTable

            Dim emp = New Empresa(pkEmpresa)

            data("Empresa") = emp.DesignacaoSocial
            data("MoradaEmpresa") = emp.Morada
            data("RepresentanteEmpresa") = emp.RepresentanteEmpresa
            data("Cargo_RepresentanteEmpresa") = emp.CargoRepresentante

            Dim cp = New UtilService().DaDadosCodigoPostal(emp.Fk_CodigoPostal)
            data("Cod_Postal_Empresa") = cp.CP4 + "-" + cp.CP3 + " " + cp.Localidade

            'ProtocoloEmpresaEB131DataTable
            Return DALENSINOBASICO.DB.Select(
                ProtocoloEmpresa.Columns.Clausula + " Clausula",
                ProtocoloEmpresa.Columns.Contrato + " Descricao",
                ProtocoloEmpresa.Columns.TituloClausula + " Titulo").
                        From(ProtocoloEmpresa.Schema).
                            Where(ProtocoloEmpresa.Columns.Fk_Empresa).IsEqualTo(pkEmpresa).
                            And(ProtocoloEmpresa.Columns.Fk_Protocolo).IsEqualTo(pkProtocolo).
                                ExecuteDataSet.Tables(0)

        End Function

        ''' <summary>
        ''' Lists the teacher's timetabled hours for one non-teaching activity between inicio and
        ''' termo. An hour is left out when a summary exists for the same day and start time.
        ''' comHoras chooses between clock times and the slot name.
        ''' </summary>
        Public Function GetMapaEB132(inicio As Date, termo As Date, pkProfessor As Integer, pkCargo As Integer, comHoras As Boolean) As DataTable

            Dim dt1 As New DataTable()
            Dim us As New UtilService()

            dt1.Columns.Add("Dia", GetType(String))
            dt1.Columns.Add("Tempo", GetType(String))
            dt1.Columns.Add("Professor", GetType(String))
            dt1.AcceptChanges()

            ' WHERE is appended to the built SELECT text and bound through named parameters. The
            ' .Date calls drop time parts so whole days are compared. Rows come ordered by day,
            ' which is the order of the output.
            Dim hrsActividadesLectivas = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.Ident, DALIDENT.DB.Select(Horario.Columns.HoraInicio + " HoraInicio",
                     Horario.Columns.HoraTermo + " HoraTermo",
                     Horario.Columns.Dia + " Dia",
                     Horario.Columns.FK_Turma + " FK_Turma").
                          From(Horario.Schema).BuildSqlStatement + ' inserir os parametros
                            " WHERE " + us.SQLIsBetweenParam(Horario.Columns.Dia, "inicio", "termo") +
                            " AND " + Horario.Columns.FK_Professor + " = @pkProfessor " +
                            " AND " + Horario.Columns.FK_ActividadeNaoLectiva + " = @pkCargo " +
                            " ORDER BY " + Horario.Columns.Dia,
                            SQL.Parameter(Of Date)("inicio", inicio.Date),
                            SQL.Parameter(Of Date)("termo", termo.Date),
                            SQL.Parameter(Of Integer)("pkProfessor", pkProfessor),
                            SQL.Parameter(Of Integer)("pkCargo", pkCargo))

            ' Summaries come from the EB database with the same date, teacher and activity
            ' filters. They are only probed per hour, so no ordering is needed.
            Dim sumarios = SQL.Q(BdItem.EB, DALENSINOBASICO.DB.Select(SumariosActividadesNaoLectiva.Columns.HoraInicio + " HoraInicio",
                                                       SumariosActividadesNaoLectiva.Columns.DataSumario + " DataSumario").
                                                       From(SumariosActividadesNaoLectiva.Schema).BuildSqlStatement + ' inserir os parametros
                  " WHERE " + us.SQLIsBetweenParam(SumariosActividadesNaoLectiva.Columns.DataSumario, "inicio", "termo") +
                  " AND " + SumariosActividadesNaoLectiva.Columns.FK_Professor + " = @pkProfessor " +
                  " AND " + SumariosActividadesNaoLectiva.Columns.FK_ActividadeNaoLectiva + " = @pkCargo ",
                  SQL.Parameter(Of Date)("inicio", inicio.Date),
                  SQL.Parameter(Of Date)("termo", termo.Date),
                  SQL.Parameter(Of Integer)("pkProfessor", pkProfessor),
                  SQL.Parameter(Of Integer)("pkCargo", pkCargo))

            Dim prof As New Professor(pkProfessor)

            ' Distinct class keys let TempoLectivoService resolve slot names for every class that
            ' appears in the timetable.
            Dim turmas = hrsActividadesLectivas.Distinct("FK_Turma")

            Dim tempoService = New TempoLectivoService(turmas)

            For Each row As DataRow In hrsActividadesLectivas.Rows

                Dim horaInicio = row.Try("HoraInicio", "")
                Dim horaTermo = row.Try("HoraTermo", "")
                ' Missing values default to an empty time, the 1900-01-01 date or class 0, so a
                ' row is never skipped for a null.
                Dim dia = row.Try("Dia", New Date(1900, 1, 1))
                Dim pkTurma = row.Try("FK_Turma", 0)

                ' DataTable.Select needs date literals inside # in invariant month/day/year order,
                ' or day and month would swap. HoraInicio is compared as quoted text, so it
                ' matches only the same exact string.
                Dim filter = "HoraInicio = '" + horaInicio + "' AND DataSumario = #" + dia.ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) + "#"
                Dim sos = sumarios.Select(filter)
                ' A match means the hour was already summarised, so it is left out of the report.
                If sos.Length > 0 Then
                    'se existe sumário então nao consideramos esta hora de actividade não lectiva

                Else

                    Dim _tempo = horaInicio + " - " + horaTermo

                    ' When comHoras is false, the "start - end" text is replaced by the lesson
                    ' slot name for that class.
                    If Not comHoras Then
                        _tempo = tempoService.DaTempo(pkTurma, horaInicio, horaTermo)
                    End If


                    dt1.Rows.Add(dia.To_ddmmyyyy_ZeroPadded, _tempo, prof.Nome)

                End If
            Next

            ' Both tables are disposed only after the loop, since the filter above reads sumarios
            ' on every row.
            hrsActividadesLectivas.Dispose()
            sumarios.Dispose()

            dt1.AcceptChanges()
            Return dt1

        End Function

        ''' <summary>
        ''' Builds the class roster for the report. alfabetico takes precedence over processo, and
        ''' if neither is set, rows are ordered by NumMatricula.
        ''' </summary>
        Public Function GetMapaEB133(pkTurma As Integer, alfabetico As Boolean, processo As Boolean) As DataTable

            Dim dt As New DataTable
            dt.Columns.Add("NumMatricula", GetType(Integer))
            dt.Columns.Add("Nome", GetType(String))
            dt.Columns.Add("Idade", GetType(Integer))
            dt.Columns.Add("Ano", GetType(String))
            dt.Columns.Add("ResultadoFinal", GetType(String))
            dt.Columns.Add("NumProcesso", GetType(Integer))
            dt.AcceptChanges()

            Dim mapa As DTOEB133
            For Each mapa In (New TurmaService).Get_AlunosDaTurmaParaEB133(pkTurma)

                ' NumMatricula is filled from NumOrdem, so the default ordering follows the class
                ' order number.
                dt.Rows.Add(mapa.NumOrdem, mapa.Nome, mapa.Idade, mapa.Ano, mapa.Resultado, mapa.NumProcesso)

            Next
            dt.AcceptChanges()

            If alfabetico Then
                Return UtilService.SortDT(Of String)(dt, "Nome", True)
            Else
                If processo Then
                    Return UtilService.SortDT(Of Integer)(dt, "NumProcesso", True)
                Else
                    Return UtilService.SortDT(Of Integer)(dt, "NumMatricula", True)
                End If
            End If

        End Function

    End Class
End Namespace
