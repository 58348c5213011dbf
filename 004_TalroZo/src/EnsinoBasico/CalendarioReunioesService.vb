' Manages each class's meeting calendar, kept in two parallel stores: a regular table and a
' professional table. ImportBlocosToCalendario turns the scheduled time blocks into one DTO per
' class meeting, with the class director as president and the secretary taken from TurmaService.
' SaveCalendario then writes each DTO into the matching table, reusing the row a class already has
' for the calendar moment, and copies the date and hour into any minutes linked to that row.
' CopiaCalendarioParaDiretorDeTurmaProfissional creates minutes, class links, calendar bridges and
' agenda items for professional rows that have no minutes yet. The ComProfissional flag, fixed at
' construction, decides whether non-regular class lines and professional teacher names are used.
#Region "imports"

Imports System.Web
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.[Shared]
Imports TalroZo.GLOBAL_
Imports DALPROF = BriteRix.DAL

#End Region

Namespace EnsinoBasico
    Public Class CalendarioReunioesService
#Region "propriedades"

        ''' <summary>
        ''' Set once by the constructor and read by ImportBlocosToCalendario and
        ''' GetDicIDProfessorNomeProfissional; when False, non-regular class lines never produce a
        ''' meeting and the professional name dictionary comes back empty.
        ''' </summary>
        Private ComProfissional As Boolean

#End Region

#Region "construtor"

        Public Sub New(ByVal temProfissional As Boolean)
            Me.ComProfissional = temProfissional
        End Sub

#End Region

#Region "operações DO"

        ''' <summary>
        ''' Builds the meeting list for a calendar moment from the scheduled blocks and saves it
        ''' through SaveCalendario, returning the saved DTOs. A class line with no president found
        ''' is dropped, so the result can be shorter than the number of scheduled lines.
        ''' </summary>
        Public Function ImportBlocosToCalendario(ByVal idMomentoCalendario As Integer, ByVal user As String, ByVal ip As String) As List(Of TalroZo.DALDTOs.DTOCalendarioDeReunioes)
            Dim svcEscalonarRueniao As New EscalonarReunioesService
            ' dicBlocos gives each block's date and start hour, keyed by block id; diccalendario
            ' lists, per block id, the class lines meeting in that block. Every key of
            ' diccalendario must also be in dicBlocos, or building the DTO below throws.
            Dim dicBlocos As Dictionary(Of Integer, TalroZo.DALDTOs.DTOBlocoTempo_) = svcEscalonarRueniao.GetDicBlocosTempos(1)
            Dim diccalendario As Dictionary(Of Integer, List(Of LinhaTurmaProfessores)) = svcEscalonarRueniao.GetCalendario(1)
            ' Class ids are split by the Regular flag, so each group can be resolved with its own
            ' TurmaService query; non-regular ids are only gathered when ComProfissional is on.
            Dim idsTurmasEMT As New List(Of Integer)
            Dim idsTurmasNormal As New List(Of Integer)
            For Each listaLinhas In diccalendario.Values
                listaLinhas.ForEach(Sub(x)
                                        If x.Regular Then
                                            idsTurmasEMT.Add(x.IDTurma)
                                        Else
                                            If Me.ComProfissional Then idsTurmasNormal.Add(x.IDTurma)
                                        End If
                                    End Sub)
            Next

            '' A.1 - Carregar dtos de diretores e secretários por turma para posteriormente ir sacar rapidamente sobre as turmas
            Dim laddDtosSecretariosENT = TalroZo.GLOBAL_.TurmaService.GetProfessoresDTSecretariosByIdsTurmas(True, idsTurmasNormal)
            ' ToLookup groups the director/secretary DTOs by class id; indexing a lookup with an
            ' absent key yields an empty sequence, so FirstOrDefault returns Nothing instead of
            ' throwing.
            Dim lookupDTOSendoEnt = laddDtosSecretariosENT.ToLookup(Function(x As DALDTOs.DTODiretorTurmaSecretario) x.idTurma)
            Dim laddDtosSecretariosProf = TalroZo.GLOBAL_.TurmaService.GetProfessoresDTSecretariosByIdsTurmas(False, idsTurmasEMT)
            ' Regular class lines are resolved against this lookup, which comes from the query
            ' called with False over the regular ids.
            Dim lookupDTOSendoProf = laddDtosSecretariosProf.ToLookup(Function(x As DALDTOs.DTODiretorTurmaSecretario) x.idTurma)

            ' Collects one DTO per class line that ends up with a president; it is handed to
            ' SaveCalendario at the end.
            Dim ldto As New List(Of DALDTOs.DTOCalendarioDeReunioes)
            '' A.2 - Percorrer o dicionário que está indexado pelos idBlocos e contém para cada bloco a lista de turmas e professores que lá vão estar/reunir
            For Each ItemCalendario In diccalendario   ''Para cada Bloco
                ''A.3 - Percorrer a ItemCalendario que é a lista de cada bloco com "a linha da turma, o respectivo professor e se esse respectivo professor é regular, de EMR ou de uma disciplina nao-regular"
                For Each linhaTurmaProfessores In ItemCalendario.Value
                    ' Reset for every class line, so a non-regular line when ComProfissional is
                    ' off keeps president id 0 and is dropped by the check below.
                    Dim idProfPres As Integer = 0
                    Dim nomeProfPres As String = ""
                    Dim idProfSEc As Integer = 0
                    Dim nomeProfSec As String = ""
                    Dim idTurma = linhaTurmaProfessores.IDTurma
                    ''A.3b -- Só mete o respetivo DT Secretário, para o DB caso: 1º - seja turma de EMR ou 2º seja turma normal e A preferencia de momento ESTEJA ACTIVA
                    If linhaTurmaProfessores.Regular Then
                        ' A class absent from the lookup has no director/secretary pair, so no
                        ' meeting is created for it.
                        Dim dtoDtSec = lookupDTOSendoProf(idTurma).FirstOrDefault
                        If dtoDtSec Is Nothing Then Continue For
                        idProfPres = dtoDtSec.diretorTurmaId
                        nomeProfPres = dtoDtSec.diretorTurmaNome

                        idProfSEc = dtoDtSec.secretarioId
                        nomeProfSec = dtoDtSec.secretarioNome
                    Else
                        ' With the flag off this branch is skipped entirely, leaving the president
                        ' empty.
                        If Me.ComProfissional Then
                            Dim dtoDtSec = lookupDTOSendoEnt(idTurma).FirstOrDefault
                            If dtoDtSec Is Nothing Then Continue For
                            idProfPres = dtoDtSec.diretorTurmaId
                            nomeProfPres = dtoDtSec.diretorTurmaNome

                            idProfSEc = dtoDtSec.secretarioId
                            nomeProfSec = dtoDtSec.secretarioNome
                        End If
                    End If
                    '' Elimina a reunião de turmas que não tem prof responsável
                    If (nomeProfPres = "" Or idProfPres = 0) Then
                        ' Reached when the president name is empty or the id is 0. For example, a
                        ' non-regular line with ComProfissional False keeps id 0 and name "" and
                        ' is skipped here.
                        Continue For
                    End If

                    ' The calendar id is 0 and the room is 0 at this point; SaveCalendario swaps
                    ' the 0 id for the class's stored row id when one exists. Date, start hour and
                    ' the combined date-time all come from the block the class line belongs to.
                    Dim newdto As New TalroZo.DALDTOs.DTOCalendarioDeReunioes(0, dicBlocos(ItemCalendario.Key).Data, dicBlocos(ItemCalendario.Key).HoraInicio, linhaTurmaProfessores.IDTurma,
                                                                                     linhaTurmaProfessores.Regular, idProfPres, 0, idProfSEc, idMomentoCalendario, False, nomeProfSec, nomeProfPres, "", dicBlocos(ItemCalendario.Key).DataComHoraInicio)
                    ldto.Add(newdto)
                Next
            Next
            '' A.4 - Grava-se os resultados no macro
            ldto = SaveCalendario(idMomentoCalendario, ldto, user, ip)
            ' SaveCalendario writes every DTO to its table and returns the same list.
            Return ldto
        End Function

        ''' <summary>
        ''' Traz o calendario de reunioes definido para as turmas de EMR ou de Ensino Normal no caso de ter profissional mas so'' caso esteja activa a preferência
        ''' </summary>
        ''' <param name="IDMomentoCalendario"></param>
        ''' <returns></returns>
        Private Function GetListTurmaComCalendarioDeReunioesRegularByIDMomento(ByVal IDMomentoCalendario As Integer) As List(Of DALDTOs.DTOCalendarioDeReunioes)

            ' Reads every regular calendar row of the moment into DTOs marked Regular = True. The
            ' closed flag is taken from the linked minutes' ActaBloqueada, not from the row's
            ' Encerrada column, and the name fields are left empty.
            Dim dtcalendarios As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.CalendarioReunio.Columns.Pk_CalendarioReunioes, DALENSINOBASICO.CalendarioReunio.Columns.Data, DALENSINOBASICO.CalendarioReunio.Columns.HoraInicio,
                                           DALENSINOBASICO.CalendarioReunio.Columns.HoraTermo, DALENSINOBASICO.CalendarioReunio.Columns.Fk_Turma, DALENSINOBASICO.CalendarioReunio.Columns.Fk_ProfessorPresidente,
                                           DALENSINOBASICO.CalendarioReunio.Columns.Fk_ProfessorSecretario, DALENSINOBASICO.CalendarioReunio.Columns.Fk_Sala, DALENSINOBASICO.CalendarioReunio.Columns.Fk_CalendarioMomento, DALENSINOBASICO.CalendarioReunio.Columns.Encerrada).From(DALENSINOBASICO.CalendarioReunio.Schema).[Where](DALENSINOBASICO.CalendarioReunio.Columns.Fk_CalendarioMomento).IsEqualTo(IDMomentoCalendario).ExecuteDataSet.Tables(0)

            dtcalendarios.UnNullify(False)

            Dim ldtos As New List(Of DALDTOs.DTOCalendarioDeReunioes)
            For Each row As DataRow In dtcalendarios.Rows
                Dim data As Date? = row.Try(Of Date?)(DALENSINOBASICO.CalendarioReunio.Columns.Data, Nothing)

                Dim hora = row.Try(DALENSINOBASICO.CalendarioReunio.Columns.HoraInicio)
                ' Stays at its default value when the row has no date, so rows without a date
                ' still produce a DTO.
                Dim dataCOmHora As New Date
                If data.HasValue Then
                    dataCOmHora = data.Value
                    dataCOmHora.AddTime(hora)
                End If
                ' The calendar key also finds the minutes row through its Fk_CalendarioReunioes
                ' column.
                Dim idCalendarioReunioes = row.Try(DALENSINOBASICO.CalendarioReunio.Columns.Pk_CalendarioReunioes, 0)
                Dim ata = New DALENSINOBASICO.EquipaPedagogicaActa(DALENSINOBASICO.EquipaPedagogicaActa.Columns.Fk_CalendarioReunioes, idCalendarioReunioes)
                Dim bloqueada As Boolean = False
                If ata.ActaBloqueada Then
                    bloqueada = True
                End If

                ' The date is given as a short date string, or "" when absent;
                ' SaveCalendarioReunioesBasico reads "" as "clear the date".
                Dim linhadto As New DALDTOs.DTOCalendarioDeReunioes(idCalendarioReunioes, If(data.HasValue, data.Value.ToShortDateString(), ""), row.Try(DALENSINOBASICO.CalendarioReunio.Columns.HoraInicio, ""),
                                                                    row.Try(DALENSINOBASICO.CalendarioReunio.Columns.Fk_Turma, 0), True, row.Try(DALENSINOBASICO.CalendarioReunio.Columns.Fk_ProfessorPresidente, 0),
                                                                    row.Try(DALENSINOBASICO.CalendarioReunio.Columns.Fk_Sala, 0), row.Try(DALENSINOBASICO.CalendarioReunio.Columns.Fk_ProfessorSecretario, 0),
                                                                    row.Try(DALENSINOBASICO.CalendarioReunio.Columns.Fk_CalendarioMomento, 0), bloqueada, "", "", "", dataCOmHora)
                ldtos.Add(linhadto)
            Next

            Return ldtos
        End Function
        ''' <summary>
        ''' Traz o calendario de reunioes definido para as turmas de de Ensino Profissional no caso de ter profissional mas so'' caso esteja activa a preferência
        ''' </summary>
        ''' <param name="IDMomentoCalendario"></param>
        ''' <returns></returns>
        Private Function GetListTurmaComCalendarioDeReunioesProfissionaByIDMomento(ByVal IDMomentoCalendario As Integer) As List(Of DALDTOs.DTOCalendarioDeReunioes)
            ' Same mapping as the regular reader, but for the professional table: Regular = False
            ' and the closed flag comes straight from the row's Encerrada column, defaulting to
            ' False.
            Dim dtcalendarios As DataTable = DALENSINOBASICO.DB.Select(DALIDENT.CalendarioReunioesProfissional.Columns.Pk_CalendarioReunioesProfissional, DALIDENT.CalendarioReunioesProfissional.Columns.Data,
                                                       DALIDENT.CalendarioReunioesProfissional.Columns.HoraInicio, DALIDENT.CalendarioReunioesProfissional.Columns.HoraTermo,
                                                       DALIDENT.CalendarioReunioesProfissional.Columns.Fk_Turma, DALIDENT.CalendarioReunioesProfissional.Columns.Fk_ProfessorPresidente,
                                                       DALIDENT.CalendarioReunioesProfissional.Columns.Fk_ProfessorSecretario, DALIDENT.CalendarioReunioesProfissional.Columns.Fk_Sala,
                                                       DALIDENT.CalendarioReunioesProfissional.Columns.Fk_CalendarioMomento, DALIDENT.CalendarioReunioesProfissional.Columns.Encerrada).From(DALIDENT.CalendarioReunioesProfissional.Schema).[Where](DALIDENT.CalendarioReunioesProfissional.Columns.Fk_CalendarioMomento).IsEqualTo(IDMomentoCalendario).ExecuteDataSet.Tables(0)
            dtcalendarios.UnNullify(False)

            Dim ldtos As New List(Of DALDTOs.DTOCalendarioDeReunioes)
            For Each row As DataRow In dtcalendarios.Rows
                Dim data As Date? = row.Try(Of Date?)(DALIDENT.CalendarioReunioesProfissional.Columns.Data, Nothing)
                Dim hora = row.Try(DALIDENT.CalendarioReunioesProfissional.Columns.HoraInicio)
                Dim dataCOmHora As New Date
                If data.HasValue Then
                    dataCOmHora = data.Value
                    dataCOmHora.AddTime(hora)
                End If
                Dim linhadto As New DALDTOs.DTOCalendarioDeReunioes(row.Try(DALIDENT.CalendarioReunioesProfissional.Columns.Pk_CalendarioReunioesProfissional, 0), If(data.HasValue, data.Value.ToShortDateString(), ""), hora,
                                                                    row.Try(DALIDENT.CalendarioReunioesProfissional.Columns.Fk_Turma, 0), False, row.Try(DALIDENT.CalendarioReunioesProfissional.Columns.Fk_ProfessorPresidente, 0),
                                                                    row.Try(DALIDENT.CalendarioReunioesProfissional.Columns.Fk_Sala, 0), row.Try(DALIDENT.CalendarioReunioesProfissional.Columns.Fk_ProfessorSecretario, 0),
                                                                    row.Try(DALIDENT.CalendarioReunioesProfissional.Columns.Fk_CalendarioMomento, 0), row.Try(Of Boolean)(DALIDENT.CalendarioReunioesProfissional.Columns.Encerrada, False), "", "", "", dataCOmHora)
                ldtos.Add(linhadto)
            Next

            Return ldtos
        End Function
        ''' <summary>
        ''' Regular DTOs come first, then professional ones. The id alone does not say which table a
        ''' row came from; the Regular flag does.
        ''' </summary>
        Public Function GetListTurmasComCalendario(ByVal IDMomentoCalendario As Integer) As List(Of DALDTOs.DTOCalendarioDeReunioes)
            Dim ldtos As List(Of DALDTOs.DTOCalendarioDeReunioes) = GetListTurmaComCalendarioDeReunioesRegularByIDMomento(IDMomentoCalendario)
            ldtos.AddRange(GetListTurmaComCalendarioDeReunioesProfissionaByIDMomento(IDMomentoCalendario))

            Return ldtos
        End Function
        ''' <summary>
        ''' Removes the moment's rows from both calendar tables; minutes linked to those rows are
        ''' not touched here.
        ''' </summary>
        Private Sub DeleteCalendarioReunioesByIDMomentoReuniao(ByVal IDMomentoCalendario As Integer)
            DALENSINOBASICO.CalendarioReunio.Delete(DALENSINOBASICO.CalendarioReunio.Columns.Fk_CalendarioMomento, IDMomentoCalendario)
            DALIDENT.CalendarioReunioesProfissional.Delete(DALIDENT.CalendarioReunioesProfissional.Columns.Fk_CalendarioMomento, IDMomentoCalendario)
        End Sub

        ''' <summary>
        ''' grava o calendario da reuniao macro criado
        ''' </summary>
        ''' <param name="lDtos">DTO com os dados a gravar do macro</param>
        ''' <returns>ldtos a gravar DTO com os dados gravados no macro</returns>
        Public Function SaveCalendario(ByVal IDMomento As Integer, ByVal lDtos As List(Of DALDTOs.DTOCalendarioDeReunioes), ByVal user As String, ByVal ip As String) As List(Of DALDTOs.DTOCalendarioDeReunioes)
            ' Loads the rows already stored for the moment so that each incoming class updates its
            ' existing row instead of adding a second one.
            Dim ldtosMacro As List(Of DALDTOs.DTOCalendarioDeReunioes) = GetListTurmaComCalendarioDeReunioesRegularByIDMomento(IDMomento)
            Dim ldtosMacroProf As List(Of DALDTOs.DTOCalendarioDeReunioes) = GetListTurmaComCalendarioDeReunioesProfissionaByIDMomento(IDMomento)
            ' These Distinct queries are deferred, so each Contains below enumerates the already
            ' loaded list again rather than querying the database.
            Dim idsTurmasReuniaoMacro As IEnumerable(Of Integer) = (From x As DALDTOs.DTOCalendarioDeReunioes In ldtosMacro
                                                                   Select x.IDTurma).Distinct
            Dim idsTurmasReuniaoMacroProfissional As IEnumerable(Of Integer) = (From x As DALDTOs.DTOCalendarioDeReunioes In ldtosMacroProf
                                                                              Select x.IDTurma).Distinct

            ' Example: if the regular table already has id 42 for class 7, an incoming regular DTO
            ' for class 7 takes id 42 and updates that row, while a DTO for class 8 with no row
            ' keeps id 0 and is inserted.
            For Each dto In lDtos
                Dim idTurma As Integer = dto.IDTurma
                If dto.Regular = True Then '' Se o profes é Regular
                    ' When a class has several stored rows, only the first one's id is reused.
                    If idsTurmasReuniaoMacro.Contains(dto.IDTurma) Then dto.IDCalendarioReunioes = (From x As DALDTOs.DTOCalendarioDeReunioes In ldtosMacro
                                                                                         Where x.IDTurma = idTurma).FirstOrDefault.IDCalendarioReunioes

                    ' The returned DTO carries the stored key, which the minutes update needs
                    ' next.
                    dto = SaveCalendarioReunioesBasico(dto, user, ip)
                    ' The minutes keep their own copy of date and hour, so they are refreshed
                    ' after every save that has a date; CDate parses the date string with the
                    ' current culture.
                    If dto.Data <> "" Then AtualizaDataEHoraNasAtasRegular(dto.IDCalendarioReunioes, CDate(dto.Data), dto.HoraInicio)
                Else '' o profes é profissional
                    ' Same reuse rule against the professional rows, which are matched only with
                    ' professional DTOs.
                    If idsTurmasReuniaoMacroProfissional.Contains(dto.IDTurma) Then dto.IDCalendarioReunioes = (From x As DALDTOs.DTOCalendarioDeReunioes In ldtosMacroProf
                                                                                                                Where x.IDTurma = idTurma).FirstOrDefault.IDCalendarioReunioes

                    dto = SaveCalendarioReunioesProfissional(dto, user, ip)
                    If dto.Data <> "" Then AtualizaDataEHoraNasAtasProfissional(dto.IDCalendarioReunioes, CDate(dto.Data), dto.HoraInicio)
                End If
            Next

            ' The list that was passed in, after the save helpers have written the stored keys
            ' onto its DTOs.
            Return lDtos
        End Function
        ''' <summary>
        ''' Copies a meeting's date and hour onto the regular minutes linked to the calendar row. If
        ''' no minutes exist (IsNew), nothing is created; the save is stamped with the fixed text
        ''' BLOCOS_UPDATE.
        ''' </summary>
        Public Sub AtualizaDataEHoraNasAtasRegular(ByVal idCalendario As Integer, ByVal data As DateTime, ByVal hora As String)
            Dim ata = New DALENSINOBASICO.EquipaPedagogicaActa(DALENSINOBASICO.EquipaPedagogicaActa.Columns.Fk_CalendarioReunioes, idCalendario)
            If ata.IsNew Then Exit Sub
            ata.Data = data
            ata.Hora = hora
            ata.Save("BLOCOS_UPDATE")
        End Sub
        ''' <summary>
        ''' Professional counterpart, going through the BriteRix minutes table and its
        ''' Fk_CalendarioAta link instead of Fk_CalendarioReunioes.
        ''' </summary>
        Public Sub AtualizaDataEHoraNasAtasProfissional(ByVal idCalendario As Integer, ByVal data As DateTime, ByVal hora As String)
            Dim ata = New DALPROF.EquipaPedagogicaActa(DALPROF.EquipaPedagogicaActa.Columns.Fk_CalendarioAta, idCalendario)
            If ata.IsNew Then Exit Sub
            ata.Data = data
            ata.Hora = hora
            ata.Save("BLOCOS_UPDATE")
        End Sub
        ''' <summary>
        ''' Upserts one regular calendar row from a DTO. It loads by IDCalendarioReunioes, copies
        ''' class, room, secretary, president, moment, date and hour, saves only when something
        ''' changed, and writes the resulting key back onto the DTO.
        ''' </summary>
        Public Function SaveCalendarioReunioesBasico(ByVal dto As TalroZo.DALDTOs.DTOCalendarioDeReunioes, ByVal user As String, ByVal ip As String) As DALDTOs.DTOCalendarioDeReunioes
            Dim calReun As New DALENSINOBASICO.CalendarioReunio(dto.IDCalendarioReunioes)
            calReun.Fk_Turma = dto.IDTurma
            calReun.Fk_Sala = dto.IDSala
            calReun.Fk_ProfessorSecretario = dto.IDProfessorSecretario
            calReun.Fk_ProfessorPresidente = dto.IDProfessorPresidente
            calReun.Fk_CalendarioMomento = dto.IDMomento
            If dto.Data = "" Then
                ' An empty date string clears the stored date instead of parsing it.
                calReun.DataHasValue = False
            Else
                ' Only the date part is kept; the start hour is stored apart, as text.
                calReun.Data = UtilService.CDateMinha(dto.Data).Date
            End If

            calReun.HoraInicio = dto.HoraInicio
            ' Unchanged rows are not saved, so their audit stamp stays as it was.
            If calReun.IsDirty Then
                ' The audit text is built from user and ip and is given the ModifiedBy column's
                ' MaxLength.
                calReun.Save(UtilService.BuildBySubSonic(user, ip, DALENSINOBASICO.CalendarioReunio.ModifiedByColumn.MaxLength))
            End If

            ' For a new row this is the key produced by the save, which lets later calls update
            ' it.
            dto.IDCalendarioReunioes = calReun.Pk_CalendarioReunioes
            Return dto
        End Function
        ''' <summary>
        ''' Same upsert as SaveCalendarioReunioesBasico, aimed at the professional table and its
        ''' Pk_CalendarioReunioesProfissional key.
        ''' </summary>
        Public Function SaveCalendarioReunioesProfissional(ByVal dto As TalroZo.DALDTOs.DTOCalendarioDeReunioes, ByVal user As String, ByVal ip As String) As DALDTOs.DTOCalendarioDeReunioes
            Dim calReun As New DALIDENT.CalendarioReunioesProfissional(dto.IDCalendarioReunioes)
            calReun.Fk_Turma = dto.IDTurma
            calReun.Fk_Sala = dto.IDSala
            calReun.Fk_ProfessorSecretario = dto.IDProfessorSecretario
            calReun.Fk_ProfessorPresidente = dto.IDProfessorPresidente
            calReun.Fk_CalendarioMomento = dto.IDMomento
            If dto.Data = "" Then
                calReun.DataHasValue = False
            Else
                calReun.Data = UtilService.CDateMinha(dto.Data).Date
            End If

            calReun.HoraInicio = dto.HoraInicio
            If calReun.IsDirty Then
                calReun.Save(UtilService.BuildBySubSonic(user, ip, DALIDENT.CalendarioReunioesProfissional.ModifiedByColumn.MaxLength))
            End If

            dto.IDCalendarioReunioes = calReun.Pk_CalendarioReunioesProfissional
            Return dto
        End Function
        ''' <summary>
        ''' Overload for the other DTO type, DTOCalendarioReunioes, with the same field-by-field
        ''' mapping, dirty check and key write-back onto PK_CalendarioReunioes.
        ''' </summary>
        Public Function SaveCalendarioReunioesProfissional(ByVal dto As DALDTOs.DTOCalendarioReunioes, ByVal user As String, ByVal ip As String) As DALDTOs.DTOCalendarioReunioes
            Dim calReun As New DALIDENT.CalendarioReunioesProfissional(dto.PK_CalendarioReunioes)
            calReun.Fk_Turma = dto.FK_Turma
            calReun.Fk_Sala = dto.FK_Sala
            calReun.Fk_ProfessorSecretario = dto.FK_ProfessorSecretario
            calReun.Fk_ProfessorPresidente = dto.FK_ProfessorPresidente
            calReun.Fk_CalendarioMomento = dto.FkMomento
            If dto.Data = "" Then
                calReun.DataHasValue = False
            Else
                calReun.Data = UtilService.CDateMinha(dto.Data).Date
            End If

            calReun.HoraInicio = dto.HoraInicio
            If calReun.IsDirty Then
                calReun.Save(UtilService.BuildBySubSonic(user, ip, DALIDENT.CalendarioReunioesProfissional.ModifiedByColumn.MaxLength))
            End If

            dto.PK_CalendarioReunioes = calReun.Pk_CalendarioReunioesProfissional
            Return dto
        End Function
        ''' <summary>
        ''' Class ids that already have a regular calendar row for the moment, read through the full
        ''' row reader.
        ''' </summary>
        Private Function GetListaIDsTurmasReuniaoRegular(ByVal IDMomento As Integer) As List(Of Integer)
            Dim ldtosMacro As List(Of DALDTOs.DTOCalendarioDeReunioes) = GetListTurmaComCalendarioDeReunioesRegularByIDMomento(IDMomento)
            Dim idsTurmasReuniaoMacro As IEnumerable(Of Integer) = ldtosMacro.Distinct(Function(x) x.IDTurma)
            Return idsTurmasReuniaoMacro.ToList
        End Function
        ''' <summary>
        ''' Class ids that already have a professional calendar row for the moment.
        ''' </summary>
        Private Function GetListaIDsTurmasReuniaoProfissional(ByVal IDMomento As Integer) As List(Of Integer)
            Dim ldtosMacroProf As List(Of DALDTOs.DTOCalendarioDeReunioes) = GetListTurmaComCalendarioDeReunioesProfissionaByIDMomento(IDMomento)
            Dim idsTurmasReuniaoMacroProfissional As IEnumerable(Of Integer) = ldtosMacroProf.Distinct(Function(x) x.IDTurma)
            Return idsTurmasReuniaoMacroProfissional.ToList
        End Function
        ''' <summary>
        ''' Verifica se existem Blocos sem Data e Hora e label àcerca existencia
        ''' </summary>
        ''' <returns></returns>
        Public Function ExistemBlocosSemDataHora() As Boolean
            ' Returns True when no block is linked to classes at all, or when any linked block
            ' lacks a day or a start hour. The inner join keeps only blocks that have classes, and
            ' the left join keeps those blocks even when they have no time row.
            Dim dtBlocosSonda As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.BlocosTempo.Columns.DiaDoAno, DALENSINOBASICO.BlocosTempo.Columns.HoraInicio, DALENSINOBASICO.BlocosTempo.Columns.HoraFim).From(DALENSINOBASICO.Bloco.Schema).InnerJoin(DALENSINOBASICO.BlocosTrumasReunio.Fk_BlocosColumn, DALENSINOBASICO.Bloco.Pk_BlocosColumn).LeftOuterJoin(DALENSINOBASICO.BlocosTempo.Fk_BlocosColumn, DALENSINOBASICO.BlocosTrumasReunio.Fk_BlocosColumn).ExecuteDataSet.Tables(0)
            dtBlocosSonda.UnNullify()
            ' An empty result counts as missing data, so scheduling is not treated as complete.
            If dtBlocosSonda.Rows.Count = 0 Then
                Return True
            End If
            For Each row As DataRow In dtBlocosSonda.Rows
                ' The end hour is selected but plays no part in the check.
                If row.Item(DALENSINOBASICO.BlocosTempo.Columns.DiaDoAno) Is DBNull.Value _
                       OrElse row.Try(Of String)(DALENSINOBASICO.BlocosTempo.Columns.HoraInicio, "") = "" Then
                    Return True
                End If
            Next

            Return False
        End Function

        ''' <summary>
        ''' Sets or clears the closed flag of an existing regular calendar row; an unknown key does
        ''' nothing.
        ''' </summary>
        Public Sub GravaAlteracaoReuniaoEncerradaRegular(ByVal pkcalendario As Integer, ByVal encerrada As Boolean, ByVal user As String, ByVal ip As String)
            Dim calendario As New DALENSINOBASICO.CalendarioReunio(pkcalendario)
            If calendario.IsNew Then Exit Sub
            calendario.Encerrada = encerrada

            calendario.Save(UtilService.BuildBySubSonic(user, ip, DALENSINOBASICO.CalendarioReunio.ModifiedByColumn.MaxLength))
        End Sub
        ''' <summary>
        ''' Professional counterpart; an unknown key likewise does nothing.
        ''' </summary>
        Public Sub GravaAlteracaoReuniaoEncerradaProfissional(ByVal pkcalendario As Integer, ByVal encerrada As Boolean, ByVal user As String, ByVal ip As String)
            Dim calendario As New DALIDENT.CalendarioReunioesProfissional(pkcalendario)
            If calendario.IsNew Then Exit Sub
            calendario.Encerrada = encerrada

            calendario.Save(UtilService.BuildBySubSonic(user, ip, DALIDENT.CalendarioReunioesProfissional.ModifiedByColumn.MaxLength))
        End Sub

        ''' <summary>
        ''' Deletes a regular meeting together with its minutes and the minutes' class links.
        ''' </summary>
        Public Sub ApagaCalendarioReuniaoRegular(ByVal pk As Integer)
            ' The minutes are loaded before anything is deleted, because their key is needed
            ' afterwards to delete the class links.
            Dim ata = New DALENSINOBASICO.EquipaPedagogicaActa(DALENSINOBASICO.EquipaPedagogicaActa.Columns.Fk_CalendarioReunioes, pk)
            DALENSINOBASICO.CalendarioReunio.Delete(pk)
            DALENSINOBASICO.EquipaPedagogicaActa.Delete(DALENSINOBASICO.EquipaPedagogicaActa.Columns.Fk_CalendarioReunioes, pk)
            ' Uses the key read at the start, since the minutes row itself is gone by now.
            DALENSINOBASICO.EquipaPedagogicaActasTurma.Delete(DALENSINOBASICO.EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, ata.Pk_EquipaPedagogicaActas)
        End Sub
        ''' <summary>
        ''' Deletes the professional calendar row and the BriteRix minutes linked to it through
        ''' Fk_CalendarioAta.
        ''' </summary>
        Public Sub ApagaCalendarioReuniaoProfissional(ByVal pk As Integer)
            DALIDENT.CalendarioReunioesProfissional.Delete(pk)
            DALPROF.EquipaPedagogicaActa.Delete(DALPROF.EquipaPedagogicaActa.Columns.Fk_CalendarioAta, pk)
        End Sub

        ''' <summary>
        ''' Maps every professor id to a display name, preferring the short name. A short name that
        ''' is blank after Trim falls back to the full name, and an entry may still end up as "".
        ''' </summary>
        Public Function GetDicIDProfessorNomeRegular() As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            Dim dt As DataTable = DALIDENT.DB.Select(DALIDENT.Professor.Columns.NomeReduzido, DALIDENT.Professor.Columns.Nome, DALIDENT.Professor.Columns.Pk_Professor).From(DALIDENT.Professor.Schema).ExecuteDataSet.Tables(0)
            dt.UnNullify()
            For Each row As DataRow In dt.Rows
                Dim nome As String = row.Try(DALIDENT.Professor.Columns.NomeReduzido, "")
                If Trim(nome) = "" Then nome = row.Try(DALIDENT.Professor.Columns.Nome, "")

                Dim idprofessor = row.Try(DALIDENT.Professor.Columns.Pk_Professor, 0)
                ' Assigning by key means a repeated id keeps the last row read instead of
                ' throwing.
                dic(idprofessor) = nome
            Next

            Return dic
        End Function
        ''' <summary>
        ''' Same short-name-then-full-name rule as the regular version, with two differences: it
        ''' returns an empty dictionary when ComProfissional is off, and it leaves out professors
        ''' whose resolved name is empty.
        ''' </summary>
        Public Function GetDicIDProfessorNomeProfissional() As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            If Me.ComProfissional = False Then Return dic

            Dim dt As DataTable = DALIDENT.DB.Select(DALIDENT.Professor.Columns.NomeReduzido, DALIDENT.Professor.Columns.Nome, DALIDENT.Professor.Columns.Pk_Professor).From(DALIDENT.Professor.Schema).ExecuteDataSet.Tables(0)
            dt.UnNullify()
            For Each row As DataRow In dt.Rows
                Dim nome As String = row.Try(DALIDENT.Professor.Columns.NomeReduzido, "")
                If Trim(nome) = "" Then nome = row.Try(DALIDENT.Professor.Columns.Nome, "")
                If nome = "" Then Continue For
                Dim idprofessor = row.Try(DALIDENT.Professor.Columns.Pk_Professor, 0)
                dic(idprofessor) = nome
            Next

            Return dic
        End Function
        <Obsolete("Usar a função TalroZo.GLOBAL_.SalasService.HashSalasSimples")>
        Public Function GetDicSalas() As Dictionary(Of Integer, String)
            Return GLOBAL_.SalasService.HashSalasSimples
        End Function
        ''' <summary>
        ''' For a calendar moment and school year, creates BriteRix minutes for every professional
        ''' class meeting that has none yet. Each new minutes gets its class links, a calendar
        ''' bridge row and a copy of the moment's agenda items. Returns two lists of display names:
        ''' classes that already had minutes, and classes that were to be processed.
        ''' </summary>
        Public Function CopiaCalendarioParaDiretorDeTurmaProfissional(ByVal pkMomento As Double, ByVal anolectivo As Integer, ByVal user As String, ByVal ip As String) As Tuple(Of List(Of String), List(Of String))
            ' One audit string, limited by the value 50, stamps every save in this method. The
            ' method then loads the school year's professional class ids and, from the calendar,
            ' the rows of this moment for those classes, with their columns aliased to the names
            ' read further down.
            Dim sqlTrans As String = UtilService.BuildBySubSonic(user, ip, 50)
            '' 1 - Guardar os Dados no DTDB
            '' 1.1 - Buscar as turmas ao profissional
            Dim lIDsTurmasProfessional As List(Of Integer) = (DALPROF.DB.Select(DALPROF.Turma.Columns.Pk_Turma).From(DALPROF.Turma.Schema).[Where](DALPROF.Turma.Columns.AnoLectivo).IsEqualTo(anolectivo)).ExecuteDataSet.Tables(0).ColumnAsList(Of Integer)

            '' 1.2 - construir a lista de IDs Com possiveis Ids repetidos
            Dim lIDsTurmasTotal As New List(Of Integer)

            '' 1.3 - buscar as turmas ao macro para verificar que não há repetidos, e para apagar as desnecessárias
            Dim dtRMacro As DataTable = DALIDENT.DB.Select("DISTINCT " & DALIDENT.CalendarioReunioesProfissional.Columns.Pk_CalendarioReunioesProfissional & " Pk_CalendarioReunioes", DALIDENT.CalendarioReunioesProfissional.Columns.Encerrada & " Encerrada",
                                                  DALIDENT.CalendarioReunioesProfissional.Columns.Data & " Data", DALIDENT.CalendarioReunioesProfissional.Columns.Fk_ProfessorPresidente & " Fk_ProfessorPresidente",
                                                  DALIDENT.CalendarioReunioesProfissional.Columns.Fk_ProfessorSecretario & " Fk_ProfessorSecretario", DALIDENT.CalendarioReunioesProfissional.Columns.HoraInicio & " HoraInicio",
                                                  DALIDENT.CalendarioReunioesProfissional.Columns.Fk_Sala & " Fk_Sala", DALIDENT.CalendarioReunioesProfissional.Columns.Fk_Turma & " Fk_Turma", DALIDENT.CalendarioReunioesProfissional.Columns.Fk_Sala).From(DALIDENT.CalendarioReunioesProfissional.Schema).[Where](DALIDENT.CalendarioReunioesProfissional.Columns.Fk_CalendarioMomento).IsEqualTo(pkMomento).And(DALIDENT.CalendarioReunioesProfissional.Columns.Fk_Turma).In(lIDsTurmasProfessional).ExecuteDataSet.Tables(0)

            ''1.3b -- vai buscar as ordens de trabalho do macro
            Dim ordens = DALIDENT.DB.Select.From(DALIDENT.CalendarioReunioesOrdemTrabalhoProfissional.Schema).Where(DALIDENT.CalendarioReunioesOrdemTrabalhoProfissional.Columns.Momento).IsEqualTo(pkMomento).And(DALIDENT.CalendarioReunioesOrdemTrabalhoProfissional.Columns.AnoLectivo).IsEqualTo(anolectivo).ExecuteAsCollection(Of DALIDENT.CalendarioReunioesOrdemTrabalhoProfissionalCollection)()

            '' 1.4 - buscar as Actas para verificar que não há repetidos
            Dim lIDsCalendarioReunioes As List(Of Integer) = dtRMacro.Distinct(Of Integer)("Pk_CalendarioReunioes").ToList
            ' -1 is appended to each id list used in an IN clause, so the clause is never empty;
            ' as a key, -1 matches no row.
            lIDsCalendarioReunioes.Add(-1)
            ' The bridge rows lead from calendar rows to the minutes already created for them.
            Dim dtActasEliminar As DataTable = DALIDENT.DB.Select.From(DALIDENT.CalendarioEquipaPedagogicaActa.Schema).[Where](DALIDENT.CalendarioEquipaPedagogicaActa.Columns.Fk_CalendarioReunioesProfissional).In(lIDsCalendarioReunioes).ExecuteDataSet.Tables(0)
            Dim lIDsEquipasPedagogicas As List(Of Integer) = dtActasEliminar.Distinct(Of Integer)(DALIDENT.CalendarioEquipaPedagogicaActa.Columns.Fk_EquipaPedagogicaActa)
            lIDsEquipasPedagogicas.Add(-1)
            ' These minutes and their class links give the set of classes that already have
            ' minutes.
            Dim equipasPedagogicasApagar As DALPROF.EquipaPedagogicaActaCollection = DALPROF.DB.Select.From(DALPROF.EquipaPedagogicaActa.Schema).Where(DALPROF.EquipaPedagogicaActa.Columns.Pk_EquipaPedagogicaActas).In(lIDsEquipasPedagogicas).ExecuteAsCollection(Of DALPROF.EquipaPedagogicaActaCollection)()
            ' QAt.B - Neste caso como é um profissional não é preciso remover os outros constituintes pois esses são intrísicos do respetivo profissional (Cálculos etc..)
            ' É preciso verificar as turmas repetidas
            Dim lIDsEquipasPedagogicasTotal As List(Of Integer) = (From x As DALPROF.EquipaPedagogicaActa In equipasPedagogicasApagar
                                                                  Select x.Pk_EquipaPedagogicaActas).Distinct.ToList
            lIDsEquipasPedagogicasTotal.Add(-1)
            ' Loads the class links of those minutes; their Fk_Turma values are the classes that
            ' get skipped.
            Dim equipasPedagogicasTurmaApagar As DALPROF.EquipaPedagogicaActasTurmaCollection = (New DALPROF.EquipaPedagogicaActasTurmaCollection()).[Where](DALPROF.EquipaPedagogicaActasTurma.Columns.Fk_EquipaPedagogicaActas, SubSonic.Comparison.In, lIDsEquipasPedagogicasTotal).Load
            Dim lIDsTurmasEquipaPedagogicas As IEnumerable(Of Integer) = (From x As DALPROF.EquipaPedagogicaActasTurma In equipasPedagogicasTurmaApagar
                                                                         Select x.Fk_Turma).Distinct.ToList
            ' Every class with a calendar row, minus those already linked to minutes. Used only
            ' for the second returned list.
            Dim lIDsAProcessarTotal As IEnumerable(Of Integer) = dtRMacro.Distinct("Fk_Turma")
            Dim lIDsTurmasProcessar As IEnumerable(Of Integer) = lIDsAProcessarTotal.Except(lIDsTurmasEquipaPedagogicas)   ''Apanha apenas as turmas que nao foram alvo de processamento


            '' QAt.A - Dados para Sacar Listas de Gente A COpiar para Assunto
            Dim ProfService As New ProfessorService
            ' Agenda items for all new minutes gather here and are saved in one batch after the
            ' loop.
            Dim ordenstrabalho As New DALPROF.EquipaPedagogicaActasOrdemTrabalhoCollection
            Dim utils As New TalroZo.GLOBAL_.UtilService

            '' 1.5 - Por fim criar as turmas que faltam à respetiva equipa pedagógica que a turma pertence
            For Each dr As DataRow In dtRMacro.Rows
                ' The skip set is built once before the loop, so two calendar rows for the same
                ' unlinked class would each get their own minutes.
                Dim idturma As Integer = dr.Try("Fk_Turma", 0)
                If idturma = 0 Then Continue For
                If lIDsTurmasEquipaPedagogicas.Contains(idturma) = True Then Continue For

                Dim ataProfissional As New DALPROF.EquipaPedagogicaActa()
                ' The room abbreviation comes from loading the room by the row's Fk_Sala.
                ataProfissional.NomeSala = New DALIDENT.Sala(dr.Try(DALIDENT.CalendarioReunioesProfissional.Columns.Fk_Sala, 0)).Abreviatura
                ataProfissional.Acta = ""
                ataProfissional.ActaBloqueada = utils.TryGetValue(Of Boolean)(dr("Encerrada"), False)
                ' A row without a date gets 1900-01-01.
                ataProfissional.Data = dr.Try("Data", New Date(1900, 1, 1)).Date
                ataProfissional.Fk_Presidente = dr.Try("Fk_ProfessorPresidente", 0)
                ataProfissional.Fk_Secretario = dr.Try("Fk_ProfessorSecretario", 0)
                ataProfissional.Hora = dr.Try("HoraInicio", "")
                ' Links the minutes back to the calendar row they were created from.
                ataProfissional.Fk_CalendarioAta = dr.Try("Pk_CalendarioReunioes", 0)
                ' Saved first so its new key can be used by the class links, the bridge and the
                ' agenda items.
                ataProfissional.Save(sqlTrans)

                ' The minutes cover the class itself plus the classes grouped with it, each
                ' getting one class link row.
                Dim ltur As List(Of Integer) = RestricoesTurmasAgrupadasService.GetAgregadasAMim(idturma, AppItem.EnsinoBasico, anolectivo).Select(Function(x) x.IdTurma).ToList
                ltur.Add(idturma)
                ltur.ForEach(Sub(x)
                                 Dim equipaPedagogicaTurmaProfissional As New DALPROF.EquipaPedagogicaActasTurma()
                                 equipaPedagogicaTurmaProfissional.Fk_Turma = x
                                 equipaPedagogicaTurmaProfissional.Fk_EquipaPedagogicaActas = ataProfissional.Pk_EquipaPedagogicaActas
                                 equipaPedagogicaTurmaProfissional.Save(sqlTrans)
                             End Sub)
                ''5 - Copia a Reuniao tb á associacao CalendarioeEquipaPedagogicaActa
                Dim idCalendarioReuniaoMacro As Integer = dr.Try("Pk_CalendarioReunioes", 0)
                Dim idActa As Integer = ataProfissional.Pk_EquipaPedagogicaActas
                ' The bridge row ties the calendar row to the new minutes and is what the next run
                ' reads to find existing minutes.
                Dim calendarioponteSNR2 As New DALIDENT.CalendarioEquipaPedagogicaActa()
                calendarioponteSNR2.Anexo = Nothing
                calendarioponteSNR2.NomeFicheiroAnexo = ""
                calendarioponteSNR2.Fk_EquipaPedagogicaActa = idActa
                calendarioponteSNR2.Fk_Sala = dr.Try("Fk_Sala", 0)
                calendarioponteSNR2.Fk_CalendarioReunioesProfissional = idCalendarioReuniaoMacro
                calendarioponteSNR2.Save(sqlTrans)

                '' copia as ordens de trabalho do macro para a nova acta
                For Each ordemben In ordens
                    ' Example: with 3 agenda items for the moment and 2 classes processed, 6
                    ' agenda rows are queued.
                    Dim ordembenordemNImp As New DALPROF.EquipaPedagogicaActasOrdemTrabalho
                    ordembenordemNImp.Fk_EquipaPedagogicaActas = ataProfissional.Pk_EquipaPedagogicaActas
                    ordembenordemNImp.OrdemTrabalhos = ordemben.OrdemTrabalho
                    ordenstrabalho.Add(ordembenordemNImp)
                Next
            Next
            ' Saves all queued agenda rows at once, after every minutes row has its key.
            ordenstrabalho.BatchSave(sqlTrans)

            '' Parte Grafica Retorno
            Dim turDRMacro As DALPROF.TurmaCollection =
                DALPROF.DB.Select().From(DALPROF.Turma.Schema).Where(DALPROF.Turma.Columns.Pk_Turma).In(lIDsTurmasEquipaPedagogicas.Concat({-1}).ToList).ExecuteAsCollection(Of DALPROF.TurmaCollection)
            ' Both class queries add -1 as well so their IN lists are never empty.
            Dim turDRProf As DALPROF.TurmaCollection =
                DALPROF.DB.Select().From(DALPROF.Turma.Schema).Where(DALPROF.Turma.Columns.Pk_Turma).In(lIDsTurmasProcessar.Concat({-1}).ToList).ExecuteAsCollection(Of DALPROF.TurmaCollection)

            ' Every class in either list must have Fk_Ano 14, 15 or 16, since any other key throws
            ' when indexed below.
            Dim dicAnos As New Dictionary(Of Integer, String)
            dicAnos(14) = "Pro - 10º"
            dicAnos(15) = "Pro - 11º"
            dicAnos(16) = "Pro - 12º"

            ' Each name is the year label, a space and the class designation; the first list holds
            ' classes that already had minutes, the second those without.
            Dim lstNomesMacro As New List(Of String)
            Dim lstNomesProfissional As New List(Of String)
            For Each t In turDRMacro
                lstNomesMacro.Add(dicAnos(t.Fk_Ano) & " " & t.Designacao)
            Next
            For Each t In turDRProf
                lstNomesProfissional.Add(dicAnos(t.Fk_Ano) & " " & t.Designacao)
            Next
            Dim result As New Tuple(Of List(Of String), List(Of String))(lstNomesMacro, lstNomesProfissional)

            Return result
        End Function
        ''' <summary>
        ''' Removes a professional minutes row after its other-elements and agenda-item rows, so the
        ''' minutes row is deleted last.
        ''' </summary>
        Public Sub ApagaActasEquipaPedagogicaProfissional(ByVal pkActa As Integer)
            DALPROF.EquipaPedagogicaActasOutrosElemento.Delete(DALPROF.EquipaPedagogicaActasOutrosElemento.Columns.Fk_EquipaPedagogicaActas, pkActa)
            DALPROF.EquipaPedagogicaActasOrdemTrabalho.Delete(DALPROF.EquipaPedagogicaActasOrdemTrabalho.Columns.Fk_EquipaPedagogicaActas, pkActa)
            DALPROF.EquipaPedagogicaActa.Delete(pkActa)
        End Sub
        ''' <summary>
        ''' Returns, for a professional class, a map from professor id to email, covering professors
        ''' with an active shift in one of the class's curricular offers.
        ''' </summary>
        Public Function DaListaProfessoresTurmaProfissional(ByVal IDTurma As Integer) As Dictionary(Of Integer, String)
            Dim hash As New Dictionary(Of Integer, String)
            Dim serUtil As New UtilService

            ' Grouping by professor gives one row per professor, however many active shifts they
            ' hold.
            Dim dtproftur As DataTable = DALPROF.DB.Select(SubsonicExtensions.Group(DALPROF.ProfessorTurno.Fk_ProfessorColumn, "IDProfessor")).From(DALPROF.ProfessorTurno.Schema).InnerJoin(DALPROF.OfertaTurno.Pk_OfertaTurnoColumn, DALPROF.ProfessorTurno.Fk_OfertaTurnoColumn).InnerJoin(DALPROF.OfertaCurricular.Pk_OfertaCurricularColumn, DALPROF.OfertaTurno.Fk_OfertaCurricularColumn).[Where](DALPROF.OfertaCurricular.Columns.Fk_Turma).IsEqualTo(IDTurma).And(DALPROF.ProfessorTurno.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dtproftur.Rows
                Dim idprof As Integer = dr.Try("IDProfessor", 0)
                Dim prof As New DALIDENT.Professor(idprof)
                ' A professor id with no matching record, or one with an invalid email, is left
                ' out.
                If prof.IsNew Then Continue For
                If serUtil.EmailValido(prof.Email) = False Then Continue For

                hash(idprof) = prof.Email
            Next

            Return hash
        End Function
        ''' <summary>
        ''' Keys are class ids (Pk_Turma) and values are the class director's professor id; a class
        ''' with no director gets 0.
        ''' </summary>
        Private Function GetDicIDDirectorDeTurmaTurmaBasico() As Dictionary(Of Integer, Integer)
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.Turma.Columns.Pk_Turma, DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma).From(DALENSINOBASICO.Turma.Schema).ExecuteDataSet.Tables(0)
            dt.UnNullify()

            Dim dic As New Dictionary(Of Integer, Integer)
            For Each row As DataRow In dt.Rows
                Dim idprofessor = row.Try(DALENSINOBASICO.Turma.Columns.Pk_Turma, 0)
                Dim iturma = row.Try(DALENSINOBASICO.Turma.Columns.Fk_ProfessorDirectorTurma, 0)
                dic(idprofessor) = iturma
            Next

            Return dic
        End Function
        ''' <summary>
        ''' Same class-to-director map, read from the BriteRix class table.
        ''' </summary>
        Private Function GetDicIDDirectorDeTurmaTurmaProfissional() As Dictionary(Of Integer, Integer)
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALPROF.Turma.Columns.Pk_Turma, DALPROF.Turma.Columns.Fk_ProfessorDirectorTurma).From(DALPROF.Turma.Schema).ExecuteDataSet.Tables(0)
            dt.UnNullify()

            Dim dic As New Dictionary(Of Integer, Integer)
            For Each row As DataRow In dt.Rows
                Dim idprofessor = row.Try(DALPROF.Turma.Columns.Pk_Turma, 0)
                Dim iturma = row.Try(DALPROF.Turma.Columns.Fk_ProfessorDirectorTurma, 0)
                dic(idprofessor) = iturma
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Maps professor id to full name, with no fallback to the short name.
        ''' </summary>
        Private Function GetDicProfessoresBasico() As Dictionary(Of Integer, String)
            ''vai buscar os nomes dos professores de Basico
            Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALIDENT.Professor.Columns.Pk_Professor, DALIDENT.Professor.Columns.Nome).From(DALIDENT.Professor.Schema).ExecuteDataSet.Tables(0)
            dt.UnNullify()

            Dim dic As New Dictionary(Of Integer, String)
            For Each row As DataRow In dt.Rows
                Dim idprofessor = row.Try(DALIDENT.Professor.Columns.Pk_Professor, 0)
                Dim nome As String = row.Try(DALIDENT.Professor.Columns.Nome, "")
                dic(idprofessor) = nome
            Next

            Return dic
        End Function

        ''' <summary>
        ''' Maps each teaching level id to its abbreviation.
        ''' </summary>
        Public Function GetDicIDNivelNivel() As Dictionary(Of Integer, String)
            Dim dic As New Dictionary(Of Integer, String)
            Dim dt As DataTable = DALMISI.DB.Select(DALMISI.NivelEnsino.Columns.Pk_NivelEnsino, DALMISI.NivelEnsino.Columns.Abreviatura).From(DALMISI.NivelEnsino.Schema).ExecuteDataSet.Tables(0)
            For Each row As DataRow In dt.Rows
                Dim idNivel = row.Try(DALMISI.NivelEnsino.Columns.Pk_NivelEnsino, 0)
                Dim desig As String = row.Try(DALMISI.NivelEnsino.Columns.Abreviatura, "")
                dic(idNivel) = desig
            Next

            Return dic
        End Function
        ''' <summary>
        ''' Maps professor id to full name; the name column is read without a default value.
        ''' </summary>
        Private Function GetDicProfessoresProfissional() As Dictionary(Of Integer, String)
            ''vai buscar os nomes dos professores
            Dim dt As DataTable = DALIDENT.DB.Select(DALIDENT.Professor.Columns.Pk_Professor, DALIDENT.Professor.Columns.Nome).From(DALIDENT.Professor.Schema).ExecuteDataSet.Tables(0)
            dt.UnNullify()

            Dim dic As New Dictionary(Of Integer, String)
            For Each row As DataRow In dt.Rows
                Dim idprofessor = row.Try(DALIDENT.Professor.Columns.Pk_Professor, 0)
                Dim nome As String = row.Try(DALIDENT.Professor.Columns.Nome)
                dic(idprofessor) = nome
            Next

            Return dic
        End Function
        ''' <summary>
        ''' Maps each school-year name id to its teaching level id.
        ''' </summary>
        Public Function GetDisAnoNivelDeEnsino() As Dictionary(Of Integer, Integer)
            Dim dic As New Dictionary(Of Integer, Integer)
            Dim dtAnos As DataTable = DALIDENT.DB.Select(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar).From(DALIDENT.NomeAnoEscolar.Schema).ExecuteDataSet.Tables(0)
            For Each row As DataRow In dtAnos.Rows
                Dim idAno = row.Try(DALIDENT.NomeAnoEscolar.Columns.Pk_NomeAnoEscolar, 0)
                Dim idNivelEnsino As Integer = row.Try(DALIDENT.NomeAnoEscolar.Columns.Fk_NivelEnsino, 0)
                dic(idAno) = idNivelEnsino
            Next

            Return dic
        End Function
        ''' <summary>
        ''' Sets the closed flag of a professional calendar row by id and saves it. Unlike
        ''' GravaAlteracaoReuniaoEncerradaProfissional, there is no IsNew check before saving.
        ''' </summary>
        Public Shared Sub SetReuniaoProfissionalComoBloqueada(ByVal idReuniao As Integer, ByVal bloqueado As Boolean, ByVal user As String, ByVal ip As String)
            Dim r As New DALIDENT.CalendarioReunioesProfissional(idReuniao)
            r.Encerrada = bloqueado
            r.Save(UtilService.BuildBySubSonic(user, ip, DALIDENT.CalendarioReunioesProfissional.ModifiedByColumn.MaxLength))
        End Sub


        ''' <summary>
        ''' Verifica que a data é nula ou é uma data entre 1 de setembro do ano anterior e 31 agosto do ano letivo seguinte
        ''' </summary>
        ''' <param name="anoLetivo">ano letivo</param>
        ''' <param name="txtData">Data em string</param>
        ''' <returns>resultado da validacao</returns>
        ''' <remarks></remarks>
        Shared Function ValidaSeDataNoAnoLetivoEntreSetAgo(ByVal anoLetivo As Integer, ByVal txtData As String) As ValidationResult
            ' !-- Variaveis da validacao
            Dim ok As Boolean
            ' The result starts as EData's verdict on the text. For blank text, that verdict alone
            ' decides the outcome.
            Dim su As New UtilService
            ok = su.EData(txtData)
            Dim dataEntre = New Date()
            Dim dataEntre2 = New Date()
            ' The allowed range runs from the school year's minimum date to its maximum date, as
            ' AnoLetivoService defines them.
            dataEntre = AnoLetivoService.DaDataMinima(anoLetivo)
            dataEntre2 = AnoLetivoService.DaDataMaxima(anoLetivo)
            ' !-- Validacao e preparacao da msg
            If Not String.IsNullOrWhiteSpace(txtData) Then
                Dim d = txtData.ToDate
                If d.HasValue Then
                    ' A parsable date outside the range makes the result invalid, even if EData
                    ' accepted it. Text that does not parse keeps EData's verdict.
                    If Not d.Value.IsBetween(dataEntre, dataEntre2) Then
                        ok = False
                    End If
                End If
            End If

            If ok Then
                Return ValidationResult.ValidResult()
            Else
                ' The message names the accepted range as zero-padded dd/mm/yyyy dates, so the
                ' user sees both bounds.
                Return ValidationResult.NotValidResult("Há datas inválidas." & Environment.NewLine & "Devem estar compreendidas entre " &
                                                       dataEntre.Date.To_ddmmyyyy_ZeroPadded & " e " & dataEntre2.Date.To_ddmmyyyy_ZeroPadded & Environment.NewLine)
            End If
        End Function


#End Region

    End Class
End Namespace
