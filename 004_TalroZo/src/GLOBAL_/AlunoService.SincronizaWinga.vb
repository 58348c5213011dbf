' Copies student identification records and their vaccination entries from the WinGA database into
' this school's student tables, matching students by process number and school. It makes two
' passes over the same source rows. The first maps each Ident row onto a new or existing
' IdentAluno and saves them all in one batch. The second reloads each saved student to get its
' primary key, then merges that student's Ident_Boletim rows into BoletimVacina records and saves
' those in a second batch. The first save has to finish before the second pass, because vaccine
' records point at the student's key.
Imports System.Data
Imports System.Data.SqlClient
Imports Ionic.Zip
Imports InovarDal
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports Telerik.Reporting.Drawing
Imports InovarDal.DALIDENT
Imports InovarDal.DALIMP
Imports InovarDal.DALPROF
Imports MilaLia.Avaliacoes
Imports MilaLia.Auxilio
Imports MilaLia.Core
Imports MilaLia.Core.SQL
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Utilizadores
Imports MilaLia.AlterarNome
Imports SubSonic
Imports System.ServiceModel
Imports MilaLia.Notificacoes
Imports i9.Services
Imports SisoDb
Imports TalroZo.EnsinoBasico
Imports MilaLia.LCT
Imports MilaLia.DirectorTurmaServices
Imports InovarDal.DALBE
Imports MilaLia.Core.Web
Imports i9.relatorios.consulta
Imports Newtonsoft.Json
Imports SisoDb.PostgreSql
Imports SisoDb.Sql2005
Imports TalroZo.GLOBAL_PROFISSIONAL_
Imports RestSharp
Imports TalroZo.GLOBAL_INFANTIL_
Imports System.Web
Imports i9.Services.CredentialManager
Imports galnevex.endpoint.api
Imports Relatorios.EFA
Imports Relatorios.Alunos
Imports Relatorios.Common

Namespace GLOBAL_
Partial Public Class AlunoService


#Region "Ensino Básico de Adultos"

    ''' <summary>
    ''' Runs the two-pass import for the school pkEscola; user and ip only feed the audit data for
    ''' the student batch save. The return value is the number of Ident rows read from WinGA. It
    ''' does not count rows actually changed or vaccine rows.
    ''' </summary>
    Public Function SincronizaDadosAlunosWinga(pkEscola As Integer, user As String, ip As String) As Integer
        Dim ut As New UtilService
        ' Reads the whole WinGA Ident table with no filter, so every source student is imported
        ' into pkEscola on each call.
        Dim dtAluno As DataTable = SQL.Q(SubSonicHelper.ConnString.SubsonicProviderHelpers.WinGA, "SELECT * FROM Ident", SQL.EmptyParam)
        ' Builds one map from WinGA socio codes to local codes. It collects the distinct father
        ' and mother codes across all rows, so each code is looked up once instead of once per
        ' student.
        Dim dictProfissoes As Dictionary(Of Integer, Integer) = (New MISIService).DaProfissoesDisponiveis((dtAluno.Distinct(Of Integer)("Codigo_Socio_Pai") _
                                                                                                   .Concat(dtAluno.Distinct(Of Integer)("Codigo_Socio_Mae"))).ToList)

        ' Collects every mapped student, new and existing alike. None of them are written until
        ' the single BatchSave after the loop.
        Dim identAlunoCol As New DALIDENT.IdentAlunoCollection()

        For Each rAluno As DataRow In dtAluno.Rows

            ' The WinGA Numero becomes the local process number and is the matching key for both
            ' passes. CInt throws on a null or non-numeric value, which ends the run before
            ' anything is saved.
            Dim numProc As Integer = CInt(rAluno.Item("Numero"))

            ' Loads any existing student of this school with this process number. A rerun then
            ' overwrites that record instead of adding a second one.
            Dim objIdentAluno As DALIDENT.IdentAluno = New DALIDENT.IdentAlunoCollection().Where(DALIDENT.IdentAluno.Columns.NumeroProcesso, numProc).Where(DALIDENT.IdentAluno.Columns.Fk_Escola, pkEscola).Load().FirstOrDefault()
            If objIdentAluno Is Nothing Then objIdentAluno = New DALIDENT.IdentAluno()
            ' Each TryGetValue call supplies a fallback ("", 0 or False) for the column. An
            ' existing record therefore has every field overwritten, including with blanks where
            ' WinGA has none.
            objIdentAluno.Nome = ut.TryGetValue(Of String)(rAluno.Item("NOME"), "")
            objIdentAluno.Pai = ut.TryGetValue(Of String)(rAluno.Item("PAI"), "")
            objIdentAluno.Mae = ut.TryGetValue(Of String)(rAluno.Item("MAE"), "")
            objIdentAluno.Sexo = ut.TryGetValue(Of String)(rAluno.Item("Sexo"), "")
            ' Dates are reset to Nothing first, so a null in WinGA clears a value an earlier
            ' import had set. Otherwise they are parsed from their string form by CDateMinha.
            objIdentAluno.Nascimento = Nothing
            If Not IsDBNull(rAluno.Item("Nascimento")) Then objIdentAluno.Nascimento = UtilService.CDateMinha(CStr(rAluno.Item("Nascimento")))
            objIdentAluno.Bi = ut.TryGetValue(Of Integer)(rAluno.Item("BI"), 0)
            objIdentAluno.Data_Bi = Nothing
            If Not IsDBNull(rAluno.Item("DATA_BI")) Then objIdentAluno.Data_Bi = UtilService.CDateMinha(CStr(rAluno.Item("DATA_BI")))
            objIdentAluno.Residencia = ut.TryGetValue(Of String)(rAluno.Item("RESIDENCIA"), "")
            objIdentAluno.TELEFONE1 = ut.TryGetValue(Of String)(rAluno.Item("TELEFONE1"), "")
            objIdentAluno.TELEFONE2 = ut.TryGetValue(Of String)(rAluno.Item("TELEFONE2"), "")
            objIdentAluno.TELEFONE3 = ut.TryGetValue(Of String)(rAluno.Item("TELEFONE3"), "")
            objIdentAluno.Fax = ut.TryGetValue(Of String)(rAluno.Item("FAX"), "")
            objIdentAluno.Email = ut.TryGetValue(Of String)(rAluno.Item("EMAIL"), "")
            objIdentAluno.Deslocado = ut.TryGetValue(Of Boolean)(rAluno.Item("Deslocado"), False)
            objIdentAluno.Tempo_Percurso = ut.TryGetValue(Of Integer)(rAluno.Item("Tempo_Percurso"), 0)
            objIdentAluno.N_Benef = ut.TryGetValue(Of String)(rAluno.Item("N_BENEF"), "")
            objIdentAluno.Fotografia = ut.TryGetValue(Of Boolean)(rAluno.Item("FOTOGRAFIA"), False)
            objIdentAluno.Id_Servico_Social = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Servico_Social"), 0)
            objIdentAluno.Id_Naturalidade = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Naturalidade"), 0)
            objIdentAluno.Id_Nacionalidade = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Nacionalidade"), 0)
            objIdentAluno.Id_Codigo_Postal = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Codigo_Postal"), 0)
            objIdentAluno.Codigo_Deficiencia = ut.TryGetValue(Of Integer)(rAluno.Item("Codigo_deficiencia"), 0)
            objIdentAluno.Codigo_Transporte = ut.TryGetValue(Of Integer)(rAluno.Item("Codigo_transporte"), 0)
            objIdentAluno.Codigo_Nivel_Pai = ut.TryGetValue(Of Integer)(rAluno.Item("Codigo_Nivel_Pai"), 0)
            objIdentAluno.Codigo_Nivel_Mae = ut.TryGetValue(Of Integer)(rAluno.Item("Codigo_Nivel_Mae"), 0)
            ' The Dictionary indexer throws KeyNotFoundException when the code, including the
            ' default 0 for a null, is not a key of dictProfissoes. That aborts the whole import
            ' before the batch save.
            objIdentAluno.Codigo_Socio_Pai = dictProfissoes(ut.TryGetValue(Of Integer)(rAluno.Item("Codigo_Socio_Pai"), 0))
            objIdentAluno.Codigo_Socio_Mae = dictProfissoes(ut.TryGetValue(Of Integer)(rAluno.Item("Codigo_Socio_Mae"), 0))
            objIdentAluno.Id_Utilizador = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Utilizador"), 0)
            objIdentAluno.Id_Posto = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Posto"), 0)
            objIdentAluno.Data_Alt = Nothing
            If Not IsDBNull(rAluno.Item("Data_Alt")) Then objIdentAluno.Data_Alt = UtilService.CDateMinha(CStr(rAluno.Item("Data_Alt")))
            objIdentAluno.Hora_Alt = Nothing
            ' Unlike the other dates, Hora_Alt goes straight through CDate rather than CDateMinha.
            If Not IsDBNull(rAluno.Item("Hora_Alt")) Then objIdentAluno.Hora_Alt = CDate(rAluno.Item("Hora_Alt"))
            objIdentAluno.Id_GrupoCultural = ut.TryGetValue(Of Integer)(rAluno.Item("ID_GrupoCultural"), 0)
            objIdentAluno.Id_NaturalidadePais = ut.TryGetValue(Of Integer)(rAluno.Item("ID_NaturalidadePais"), 0)
            objIdentAluno.Observ = ut.TryGetValue(Of String)(rAluno.Item("Observ"), "")
            objIdentAluno.Telemovel = ut.TryGetValue(Of String)(rAluno.Item("Telemovel"), "")
            objIdentAluno.Id_Arquivo = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Arquivo"), 0)
            objIdentAluno.Codigo_Prof_Pai = ut.TryGetValue(Of Integer)(rAluno.Item("Codigo_Prof_Pai"), 0)
            objIdentAluno.Codigo_Prof_Mae = ut.TryGetValue(Of Integer)(rAluno.Item("Codigo_Prof_Mae"), 0)
            objIdentAluno.Passaporte = ut.TryGetValue(Of String)(rAluno.Item("Passaporte"), "")
            objIdentAluno.Cedula = ut.TryGetValue(Of String)(rAluno.Item("Cedula"), "")
            objIdentAluno.NElementosAgregado = ut.TryGetValue(Of Integer)(rAluno.Item("NElementosAgregado"), 0)
            objIdentAluno.NFiscal = ut.TryGetValue(Of Integer)(rAluno.Item("NFiscal"), 0)
            objIdentAluno.NFiscalPAI = ut.TryGetValue(Of Integer)(rAluno.Item("NFiscalPAI"), 0)
            objIdentAluno.NFiscalMAE = ut.TryGetValue(Of Integer)(rAluno.Item("NFiscalMAE"), 0)
            objIdentAluno.Id_Nacionalidade_Pai = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Nacionalidade_Pai"), 0)
            objIdentAluno.Id_Nacionalidade_Mae = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Nacionalidade_Mae"), 0)
            objIdentAluno.Id_Freguesia_Residencia = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Freguesia_Residencia"), 0)
            objIdentAluno.Id_SituacaoEmp_Pai = ut.TryGetValue(Of Integer)(rAluno.Item("ID_SituacaoEmp_Pai"), 0)
            objIdentAluno.Id_SituacaoEmp_Mae = ut.TryGetValue(Of Integer)(rAluno.Item("ID_SituacaoEmp_Mae"), 0)
            objIdentAluno.Id_Naturalidade_Mae = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Naturalidade_Mae"), 0)
            objIdentAluno.Id_Naturalidade_Pai = ut.TryGetValue(Of Integer)(rAluno.Item("ID_Naturalidade_Pai"), 0)
            objIdentAluno.Falecido_Pai = ut.TryGetValue(Of Boolean)(rAluno.Item("Falecido_Pai"), False)
            objIdentAluno.Falecido_Mae = ut.TryGetValue(Of Boolean)(rAluno.Item("Falecido_Mae"), False)
            objIdentAluno.SubsidioEntidade = ut.TryGetValue(Of Integer)(rAluno.Item("SubsidioEntidade"), 0)
            ' Positive SubsidioEntidade values are shifted up by one and 0 is left unchanged. For
            ' example, a source value of 2 is stored as 3.
            If objIdentAluno.SubsidioEntidade > 0 Then objIdentAluno.SubsidioEntidade += 1
            objIdentAluno.SubsidioNumero = ut.TryGetValue(Of String)(rAluno.Item("SubsidioNumero"), "")
            objIdentAluno.Nib = ut.TryGetValue(Of String)(rAluno.Item("NIB"), "")
            objIdentAluno.Email_Pai = ut.TryGetValue(Of String)(rAluno.Item("EMAIL_Pai"), "")
            objIdentAluno.Email_Mae = ut.TryGetValue(Of String)(rAluno.Item("EMAIL_Mae"), "")
            objIdentAluno.Telemovel_Pai = ut.TryGetValue(Of String)(rAluno.Item("Telemovel_Pai"), "")
            objIdentAluno.Telemovel_Mae = ut.TryGetValue(Of String)(rAluno.Item("Telemovel_Mae"), "")
            objIdentAluno.NArquivoMorto = ut.TryGetValue(Of String)(rAluno.Item("NArquivoMorto"), "")

            ' Works out the identity document type and number from the explicit source columns,
            ' falling back to BI, then Cedula, then Passaporte.
            Dim tipoDocIdent As Integer = ut.TryGetValue(Of Integer)(rAluno.Item("ID_TipoDocIdent"), 0)
            Dim outroDocIdent As String = ut.TryGetValue(Of String)(rAluno.Item("OutroDocIdent"), "")
            ' When no type is given, the first document present sets both type and number. For
            ' example, Bi 0 with Cedula "X" gives type 2 and number "X".
            If tipoDocIdent = 0 Then
                If objIdentAluno.Bi <> 0 Then
                    tipoDocIdent = 1
                    outroDocIdent = CStr(objIdentAluno.Bi)
                ElseIf Not ut.Empty(objIdentAluno.Cedula) Then
                    tipoDocIdent = 2
                    outroDocIdent = objIdentAluno.Cedula
                ElseIf Not ut.Empty(objIdentAluno.Passaporte) Then
                    tipoDocIdent = 3
                    outroDocIdent = objIdentAluno.Passaporte
                End If
            End If
            ' A blank number re-runs the same fallback and can replace a nonzero source type. For
            ' example, type 4 with no OutroDocIdent and a Passaporte "P" becomes type 3 with "P".
            ' If all three documents are empty, the type and the blank number stay as they were.
            If outroDocIdent = "" Then
                If objIdentAluno.Bi <> 0 Then
                    tipoDocIdent = 1
                    outroDocIdent = CStr(objIdentAluno.Bi)
                ElseIf Not ut.Empty(objIdentAluno.Cedula) Then
                    tipoDocIdent = 2
                    outroDocIdent = objIdentAluno.Cedula
                ElseIf Not ut.Empty(objIdentAluno.Passaporte) Then
                    tipoDocIdent = 3
                    outroDocIdent = objIdentAluno.Passaporte
                End If
            End If
            objIdentAluno.Id_TipoDocIdent = tipoDocIdent
            objIdentAluno.OutroDocIdent = outroDocIdent

            ' Process number and school are set last, so they carry the same lookup key used
            ' above, even on a newly created record.
            objIdentAluno.NumeroProcesso = numProc
            objIdentAluno.Fk_Escola = pkEscola
            identAlunoCol.Add(objIdentAluno)
        Next

        ' Saves every student in one batch, passing user, ip and 255 to BuildBySubSonic. New
        ' records only get their primary keys from this save, which is why the vaccine pass comes
        ' afterwards.
        identAlunoCol.BatchSave(TalroZo.EnsinoBasico.UtilService.BuildBySubSonic(user, ip, 255))

        ' Gathers vaccine records for all students, saved together at the end.
        Dim boletimVacinaCol As New DALIDENT.BoletimVacinaCollection
        For Each rAluno As DataRow In dtAluno.Rows
            Dim numProc As Integer = CInt(rAluno.Item("Numero"))
            ' Reloaded by process number and school to pick up the primary key set by the save above.
            Dim objAluno As DALIDENT.IdentAluno = New DALIDENT.IdentAlunoCollection().Where(DALIDENT.IdentAluno.Columns.NumeroProcesso, numProc).Where(DALIDENT.IdentAluno.Columns.Fk_Escola, pkEscola).Load().FirstOrDefault()
            If objAluno Is Nothing Then objAluno = New DALIDENT.IdentAluno()

            'BOLETIM VACINAS
            Dim dsVacinas As DataSet = DALWINGA.DB.
                         Select().
                         From(DALWINGA.Ident_Boletim.Schema).
                         Where(DALWINGA.Ident_Boletim.Columns.Id_Aluno).IsEqualTo(objAluno.NumeroProcesso).
                         ExecuteDataSet()
            ' Source vaccine rows are keyed by the WinGA process number, while local ones are
            ' keyed by the local primary key. That is the reason for the reload above.
            For Each rVacina As DataRow In dsVacinas.Tables(0).Rows

                ' The student's current vaccine records are reread from the database for each
                ' source row. Records added earlier in this run are not seen yet, so two source
                ' rows with the same vaccine each produce their own entry.
                Dim boletimVacinas As List(Of BoletimVacina) = New BoletimVacinaCollection().Where(BoletimVacina.Columns.Id_Aluno, objAluno.Pk_IdentAluno).Load.ToList

                Dim idVacina As Integer = CInt(rVacina.Item("ID_Vacina"))

                Dim baseVacina As New BoletimVacina()
                ' Reuses the stored record for the same vaccine so it is updated in place.
                ' Otherwise a new record is inserted.
                If boletimVacinas.Exists(Function(x) x.Id_Vacina = idVacina) Then baseVacina = boletimVacinas.Find(Function(y) y.Id_Vacina = idVacina)

                ' Points the record at the local student key rather than at the WinGA process
                ' number used in the query.
                baseVacina.Id_Aluno = objAluno.Pk_IdentAluno
                baseVacina.Id_Vacina = idVacina
                baseVacina.Ultima_Dose = Nothing
                If Not IsDBNull(rVacina.Item("Ultima_Dose")) Then baseVacina.Ultima_Dose = UtilService.CDateMinha(CStr(rVacina.Item("Ultima_Dose")))
                baseVacina.Proxima_Dose = Nothing
                If Not IsDBNull(rVacina.Item("Proxima_Dose")) Then baseVacina.Proxima_Dose = UtilService.CDateMinha(CStr(rVacina.Item("Proxima_Dose")))
                baseVacina.Atrasada = ut.TryGetValue(Of Boolean)(rVacina.Item("Atrasada"), False)
                baseVacina.Terminada = ut.TryGetValue(Of Boolean)(rVacina.Item("Terminada"), False)
                baseVacina.Id_Utilizador = ut.TryGetValue(Of Integer)(rVacina.Item("ID_Utilizador"), 0)
                baseVacina.Id_Posto = ut.TryGetValue(Of Integer)(rVacina.Item("ID_Posto"), 0)
                baseVacina.Data_Hora_Alt = Nothing
                If Not IsDBNull(rVacina.Item("Data_Hora_Alt")) Then baseVacina.Data_Hora_Alt = UtilService.CDateMinha(CStr(rVacina.Item("Data_Hora_Alt")))
                ' Updated records and new ones are added to the same collection.
                boletimVacinaCol.Add(baseVacina)
            Next
        Next
        ' Saves all vaccine records at once. Unlike the student save, it passes no user or ip.
        boletimVacinaCol.BatchSave()

        ' Counts source rows, not saved records.
        Return dtAluno.Rows.Count

    End Function

#End Region


End Class
End Namespace
