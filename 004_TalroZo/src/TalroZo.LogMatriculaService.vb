' Keeps a readable change history for a student's enrolment and reads it back. Each public Log
' method compares the stored values, passed in as an entity or as plain arguments, with the values
' about to be saved. It turns every difference into one Portuguese sentence through the Trata
' helpers and hands the list to SaveLog. SaveLog writes the list as a JSON array in a MatriculaLog
' row keyed by app, enrolment and student. GetLogs reads those rows, adds escalão changes recorded
' from SIGA, and returns everything newest first. Callers must pass the pre-save state, since
' nothing is reread here.
Imports InovarDal
Imports InovarDal.IdentOrmModel
Imports Newtonsoft.Json
Imports ServiceStack.OrmLite
Imports MilaLia.Core.Shared
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports TalroZo.DALDTOs
Imports DALProfissional = BriteRix.DAL

''' <summary>
''' Holds no instance state and every member is Shared, so the log methods can be called from any
''' save path without creating an object, and calls share nothing.
''' </summary>
Public Class LogMatriculaService

    ''' <summary>
    ''' Entry shape returned by GetLogs. detalhe holds one sentence per changed field. tipo and ip
    ''' are filled only by the source that has them: SIGA entries set tipo and leave ip empty, while
    ''' stored rows set ip.
    ''' </summary>
    Public Class ObjLog
        Public Property data As Date
        Public Property tipo As String
        Public Property detalhe As List(Of String)
        Public Property user As String
        Public Property ip As String
    End Class

    ''' <summary>
    ''' Combines two sources for one enrolment of one student: rows written by SaveLog for the given
    ''' app, and escalão changes recorded from SIGA. appOrigem is cast to its integer value because
    ''' MatriculaLog.App stores the app as a number, the same value SaveLog writes.
    ''' </summary>
    Public Shared Function GetLogs(appOrigem As AppItem, fkMatricula As Int32, fkAluno As Int32) As List(Of ObjLog)

        Dim rtn As New List(Of ObjLog)
        Dim lListLog As New List(Of MatriculaLog)
        Dim app As Int32 = CInt(appOrigem)

        ' The connection is opened only for the single Select and is disposed before the JSON work
        ' below, so deserialization does not keep it open.
        Using db = IdentDataConnection.DBFactory.OpenDbConnection
            ' All three filters must match. A row saved under another app with the same enrolment
            ' id is not returned, so ids that repeat across apps do not mix.
            lListLog = db.Select(Of MatriculaLog)(Function(x) x.App = app AndAlso x.FK_Matricula = fkMatricula AndAlso x.FK_Aluno = fkAluno)
        End Using

        For Each item In lListLog
            ' Detalhe was written by SaveLog as a serialized List(Of String), so it deserializes
            ' straight back into the list of lines shown to the user. tipo is not copied onto
            ' these entries. CreatedOn is read with .Value, so each row is expected to carry a
            ' creation date.
            Dim obj As New ObjLog With
                    {
                     .data = item.CreatedOn.Value,
                     .detalhe = JsonConvert.DeserializeObject(Of List(Of String))(item.Detalhe),
                     .ip = item.Ip,
                     .user = item.CreatedBy
                    }
            rtn.Add(obj)
        Next

        '-- 20220407
        '-- Antes era preciso controlar as alterações do escalão do aluno devido a ter sido rejeitado pelo SIGA
        '-- Esta informação era adiciona ao log caso algum matrícula do aluno alterasse o escalão.
        '-- A alteração necessária agora é fazer log das alterações sempre que haja alterações no escalão provenientes do SIGA (alterações ou rejeições).
        Dim lLogs = GetLogUpdateEscalaoPeloSIGA(appOrigem, fkMatricula, fkAluno)
        ' SIGA entries are appended after the stored ones. Their position does not matter, because
        ' the sort below reorders the whole list by date.
        rtn.AddRange(lLogs)

        ' Sorting by data in descending order merges both sources into one timeline, newest first,
        ' and replaces the order the SIGA query already applied. Entries with equal dates keep
        ' their relative order because OrderByDescending is a stable sort.
        Return rtn.OrderByDescending(Function(x) x.data).ToList
    End Function

    ''' <summary>
    ''' Builds display entries from the escalão change table that SIGA updates feed. The query uses
    ''' SubSonic rather than OrmLite and returns a DataTable whose cells are read by column name.
    ''' </summary>
    Private Shared Function GetLogUpdateEscalaoPeloSIGA(appOrigem As AppItem, fkMatricula As Int32, fkAluno As Int32) As List(Of ObjLog)

        Dim lList As New List(Of ObjLog)

        ' Only these six columns are selected, so the row lookups in the loop below can only use
        ' these names.
        Dim columns = {
            DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.AnoLetivo,
            DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.EscalaoInicial,
            DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.EscalaoSIGA,
            DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.EscalaoNEESIGA,
            DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.ModifiedOn,
            DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.ModifiedBy
            }

        ' The student filter is always applied, and the enrolment filter is added next according
        ' to the app.
        Dim qry As SubSonic.SqlQuery = CType(DALIDENT.DB.Select(columns), SubSonic.SqlQuery).From(DALIDENT.LogUpdateEscalaoPeloSIGA.Schema).
            Where(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.Fk_Aluno).IsEqualTo(fkAluno)

        ' Regular and professional enrolments are kept in different columns of the same table, so
        ' the app decides which column fkMatricula is matched against. For any other AppItem value
        ' no enrolment filter is added, and every SIGA change for the student is returned.
        If appOrigem = AppItem.Inovar Then
            qry.And(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.Fk_MatriculaRegular).IsEqualTo(fkMatricula)
        ElseIf appOrigem = AppItem.InovarProfissional Then
            qry.And(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.Fk_MatriculaProfissional).IsEqualTo(fkMatricula)
        End If

        ' Orders rows newest first, although GetLogs sorts the merged list again.
        qry.OrderDesc(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.ModifiedOn)

        ' Runs the query at this point, and the first table of the returned DataSet holds the
        ' rows.
        Dim lDataTable As DataTable = qry.ExecuteDataSet.Tables(0)
        ' Returns the empty list when the DataSet has no table. An empty table also produces an
        ' empty list, because the loop below then never runs.
        If lDataTable Is Nothing Then
            Return lList
        End If

        ' Each cell is an Object converted implicitly into the declared type, so the column types
        ' must fit: AnoLetivo numeric, EscalaoNEESIGA boolean, ModifiedOn a date, and the rest
        ' text.
        For Each row In lDataTable.Rows
            Dim anoLetivo As Integer = row(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.AnoLetivo)
            Dim escalaoInicial As String = row(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.EscalaoInicial)
            Dim escalaoSIGA As String = row(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.EscalaoSIGA)
            Dim escalaoNEESIGA As Boolean = row(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.EscalaoNEESIGA)
            Dim modifiedOn As Date = row(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.ModifiedOn)
            Dim modifiedBy As String = row(DALIDENT.LogUpdateEscalaoPeloSIGA.Columns.ModifiedBy)

            ' Each change always produces three lines in the same order, whether or not each value
            ' actually changed.
            Dim detalhe = New List(Of String)

            ' Empty escalão values are shown as Vazio. For example, an empty initial escalão and a
            ' SIGA value of A give 'Escalão inicial: Vazio' and 'Escalão SIGA: A'.
            detalhe.Add(String.Format("Escalão inicial: {0}", If(String.IsNullOrEmpty(escalaoInicial), "Vazio", escalaoInicial)))
            detalhe.Add(String.Format("Escalão SIGA: {0}", If(String.IsNullOrEmpty(escalaoSIGA), "Vazio", escalaoSIGA)))
            ' The NEE flag is written as Sim or Não instead of the Boolean text.
            detalhe.Add(String.Format("Escalão NEE SIGA: {0}", If(escalaoNEESIGA, "Sim", "Não")))

            ' Tagged SIGA so these entries can be told apart from stored ones. ip is left empty
            ' and user comes from ModifiedBy.
            lList.Add(New ObjLog With {
                      .detalhe = detalhe,
                      .data = modifiedOn,
                      .tipo = "SIGA",
                      .user = modifiedBy
                      })
        Next

        Return lList
    End Function

    ''' <summary>
    ''' Single write path for every Log method: it serializes the detail lines to JSON and saves a
    ''' MatriculaLog row. The category in tipo is stored as given, but GetLogs does not read it
    ''' back.
    ''' </summary>
    Private Shared Sub SaveLog(appOrigem As AppItem, pkMatricula As Int32, fkAluno As Int32, tipo As String, detalhe As List(Of String), user As String, ip As String)
        ' An empty list means no field changed, so no row is written. Callers therefore build
        ' their list and call this unconditionally. detalhe must not be Nothing, because Any is
        ' called on it.
        If Not detalhe.Any Then Return

        Dim jsonDetalhe As String = JsonConvert.SerializeObject(detalhe)
        ' TrataVazio marks an empty value as '' and TextoDePara wraps each value in quotes, which
        ' gives four apostrophes. The Replace chain first collapses four apostrophes to two, then
        ' turns every two-apostrophe pair into 'vazio'. Example: TextoDePara("", "B") gives
        ' alterado de '''' para 'B', which is stored as alterado de 'vazio' para 'B'. A bare ''
        ' returned by another helper, such as TrataSimNaoPorSelecionar, is turned into 'vazio'
        ' too.
        Dim lObj As MatriculaLog = New MatriculaLog With {
            .FK_Aluno = fkAluno,
            .FK_Matricula = pkMatricula,
            .App = CInt(appOrigem),
            .Tipo = tipo,
            .Detalhe = jsonDetalhe.Replace("''''", "''").Replace("''", "'vazio'"),
            .Ip = ip
        }

        ' Opens a new connection for each save, and passes the user name to Save together with the
        ' record.
        Using db = IdentDataConnection.DBFactory.OpenDbConnection
            db.Save(lObj, user)
        End Using
    End Sub

    ''' <summary>
    ''' Compares a stored guardian record with the DTO about to be saved, field by field. Lookup
    ''' fields hold ids, so both sides are translated into descriptions before TextoDePara, which
    ''' keeps the log readable. Nothing is logged if either id is 0 or either object is Nothing.
    ''' </summary>
    Public Shared Sub LogEncEdu(appOrigem As AppItem, pkMatricula As Int32, fkAluno As Int32, atual As DALIDENT.EncarregadoEducacao, paraGravar As DTOEncEducacao, user As String, ip As String)
        If pkMatricula = 0 OrElse fkAluno = 0 OrElse atual Is Nothing OrElse paraGravar Is Nothing Then Return

        ' Lines are collected in a fixed field order, and that is the order the user sees.
        Dim lista As New List(Of String)

        ' Tipo is an id. TrataTipoParentesco turns each side into its description and falls back
        ' to '' when there is none.
        If atual.Tipo <> paraGravar.Tipo Then lista.Add(String.Format("Tipo {0}", TextoDePara(TrataTipoParentesco(atual.Tipo), TrataTipoParentesco(paraGravar.Tipo))))
        ' String fields use VB's <> operator, which treats Nothing and an empty string as equal,
        ' so switching between the two does not produce a line.
        If atual.Nome <> paraGravar.Nome Then lista.Add(String.Format("Nome {0}", TextoDePara(atual.Nome, paraGravar.Nome)))
        If atual.Residencia <> paraGravar.Residencia Then lista.Add(String.Format("Residência {0}", TextoDePara(atual.Residencia, paraGravar.Residencia)))
        If atual.Fk_CodigoPostal <> paraGravar.Fk_CodigoPostal Then lista.Add(String.Format("Código postal {0}", TextoDePara(LogIdentificacaoCompare.TrataCodPostal(atual.Fk_CodigoPostal), LogIdentificacaoCompare.TrataCodPostal(paraGravar.Fk_CodigoPostal))))
        If atual.Telefone <> paraGravar.Telefone Then lista.Add(String.Format("Telefone {0}", TextoDePara(atual.Telefone, paraGravar.Telefone)))
        If atual.Telemovel <> paraGravar.Telemovel Then lista.Add(String.Format("Telemóvel {0}", TextoDePara(atual.Telemovel, paraGravar.Telemovel)))
        If atual.Fax <> paraGravar.Fax Then lista.Add(String.Format("Fax {0}", TextoDePara(atual.Fax, paraGravar.Fax)))
        If atual.Email <> paraGravar.Email Then lista.Add(String.Format("Email {0}", TextoDePara(atual.Email, paraGravar.Email)))
        ' Nif is passed to TextoDePara's string parameters and converted to text implicitly.
        If atual.Nif <> paraGravar.Nif Then lista.Add(String.Format("NIF {0}", TextoDePara(atual.Nif, paraGravar.Nif)))
        If atual.Fk_Nacionalidade <> paraGravar.Fk_Nacionalidade Then lista.Add(String.Format("Nacionalidade {0}", TextoDePara(LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(atual.Fk_Nacionalidade), LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(paraGravar.Fk_Nacionalidade))))
        If atual.Fk_Naturalidade <> paraGravar.Fk_Naturalidade Then lista.Add(String.Format("Naturalidade {0}", TextoDePara(LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(atual.Fk_Naturalidade), LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(paraGravar.Fk_Naturalidade))))
        If atual.Fk_Distrito <> paraGravar.Fk_Distrito Then lista.Add(String.Format("Distrito {0}", TextoDePara(TrataDistrito(atual.Fk_Distrito), TrataDistrito(paraGravar.Fk_Distrito))))
        If atual.Fk_Concelho <> paraGravar.Fk_Concelho Then lista.Add(String.Format("Concelho {0}", TextoDePara(TrataConcelho(atual.Fk_Concelho), TrataConcelho(paraGravar.Fk_Concelho))))
        If atual.Fk_Freguesia <> paraGravar.Fk_Freguesia Then lista.Add(String.Format("Freguesia {0}", TextoDePara(LogIdentificacaoCompare.TrataFreguesia(atual.Fk_Freguesia), LogIdentificacaoCompare.TrataFreguesia(paraGravar.Fk_Freguesia))))
        If atual.Fk_FormacaoProfissional <> paraGravar.Fk_FormacaoProfissional Then lista.Add(String.Format("Formação {0}", TextoDePara(LogIdentificacaoCompare.TrataFormacaoAcademica(atual.Fk_FormacaoProfissional), LogIdentificacaoCompare.TrataFormacaoAcademica(paraGravar.Fk_FormacaoProfissional))))
        If atual.Fk_Profissao <> paraGravar.Fk_Profissao Then lista.Add(String.Format("Profissão {0}", TextoDePara(LogIdentificacaoCompare.TrataProfissao(atual.Fk_Profissao), LogIdentificacaoCompare.TrataProfissao(paraGravar.Fk_Profissao))))
        If atual.Fk_SituacaoEmprego <> paraGravar.Fk_SituacaoEmprego Then lista.Add(String.Format("Situação emprego {0}", TextoDePara(LogIdentificacaoCompare.TrataSituacaoEmprego(atual.Fk_SituacaoEmprego), LogIdentificacaoCompare.TrataSituacaoEmprego(paraGravar.Fk_SituacaoEmprego))))
        If atual.DocIdent <> paraGravar.DocIdent Then lista.Add(String.Format("N.º identificação {0}", TextoDePara(atual.DocIdent, paraGravar.DocIdent)))
        ' Dates are compared as formatted text, so a difference only in the time of day produces
        ' no line. Dates that EData rejects compare as '' on both sides.
        If TrataData(atual.DataNascimento.Date) <> TrataData(paraGravar.DataNascimento) Then lista.Add(String.Format("Data nascimento {0}", TextoDePara(TrataData(atual.DataNascimento.Date), TrataData(paraGravar.DataNascimento.Date))))
        If atual.Sexo <> paraGravar.Sexo Then lista.Add(String.Format("Sexo {0}", TextoDePara(LogIdentificacaoCompare.TrataSexo(atual.Sexo), LogIdentificacaoCompare.TrataSexo(paraGravar.Sexo))))
        If atual.IdTipoDoc <> paraGravar.IdTipoDoc Then lista.Add(String.Format("Tipo identificação {0}", TextoDePara(LogIdentificacaoCompare.TrataTipoIdent(atual.IdTipoDoc), LogIdentificacaoCompare.TrataTipoIdent(paraGravar.IdTipoDoc))))
        ' The issuing country is compared only when the DTO carries one. If the DTO has no value,
        ' no change is logged for this field, even when the stored record has a country.
        If paraGravar.Fk_PaisEmissorDoc.HasValue Then
            If atual.Fk_PaisEmissorDoc <> paraGravar.Fk_PaisEmissorDoc.Value Then lista.Add(String.Format("País emissor {0}", TextoDePara(LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(atual.Fk_PaisEmissorDoc), LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(paraGravar.Fk_PaisEmissorDoc.Value))))
        End If
        If atual.EmailInstitucional <> paraGravar.EmailInstitucional Then lista.Add(String.Format("Email institucional {0}", TextoDePara(atual.EmailInstitucional, paraGravar.EmailInstitucional)))
        If atual.Niss <> paraGravar.Niss Then lista.Add(String.Format("NISS {0}", TextoDePara(atual.Niss, paraGravar.Niss)))
        If atual.Sns <> paraGravar.Sns Then lista.Add(String.Format("N.º SNS {0}", TextoDePara(atual.Sns, paraGravar.Sns)))
        ' The flag change goes through TrataBoolValues, giving the same 'alterado de ... para ...'
        ' form with boolean labels.
        If atual.IgnoraSincronizacao <> paraGravar.IgnoraSincronizacao Then lista.Add(String.Format("Aplicar nome diferente do da filiação {0}", TrataBoolValues(atual.IgnoraSincronizacao, paraGravar.IgnoraSincronizacao)))

        ' All guardian changes share one category, whichever method recorded them.
        SaveLog(appOrigem, pkMatricula, fkAluno, "DADOS_ENCARREGADO_EDUCACAO", lista, user, ip)
    End Sub

    ''' <summary>
    ''' Overload for callers that do not pass the ignoraSincronizacao flag. It forwards to the full
    ''' overload with False, so the comparison there treats the new value as False.
    ''' </summary>
    Public Shared Sub LogEncEduProfissional(
                                            appOrigem As AppItem,
                                            pkMatricula As Int32,
                                            fkAluno As Int32,
                                            atual As DALProfissional.EncarregadoEducacao,
                                            tipoEncEdu As Int32,
                                            nome As String,
                                            residencia As String,
                                            idCodPostal As Int32,
                                            telefone As String,
                                            telemovel As String,
                                            fax As String,
                                            email As String,
                                            nif As Int32,
                                            idNacionalidade As Int32,
                                            idNaturalidade As Int32,
                                            idDistrito As Int32,
                                            idConcelho As Int32,
                                            idFreguesia As Int32,
                                            idFormacaoProfissional As Int32,
                                            idProfissao As Int32,
                                            idSituacaoEmprego As Int32,
                                            dataNascimentoEE As String,
                                            docIdentEE As String,
                                            sexo As String,
                                            idTipoDocIdentificacao As Int32,
                                            emailInstitucional As String,
                                            niss As String,
                                            sns As String,
                                            user As String,
                                            ip As String)

        LogEncEduProfissional(appOrigem, pkMatricula, fkAluno, atual, tipoEncEdu, nome, residencia, idCodPostal, telefone, telemovel, fax,
            email, nif, idNacionalidade, idNaturalidade, idDistrito, idConcelho, idFreguesia, idFormacaoProfissional, idProfissao, idSituacaoEmprego,
            dataNascimentoEE, docIdentEE, sexo, idTipoDocIdentificacao, emailInstitucional, niss, sns, False, user, ip)
    End Sub

    ''' <summary>
    ''' Same comparison as LogEncEdu, but for the professional-course guardian entity, with the new
    ''' values passed as separate arguments instead of a DTO. There is no issuing-country check
    ''' here. A Nothing entity or a zero id ends the call with nothing logged.
    ''' </summary>
    Public Shared Sub LogEncEduProfissional(
                                            appOrigem As AppItem,
                                            pkMatricula As Int32,
                                            fkAluno As Int32,
                                            atual As DALProfissional.EncarregadoEducacao,
                                            tipoEncEdu As Int32,
                                            nome As String,
                                            residencia As String,
                                            idCodPostal As Int32,
                                            telefone As String,
                                            telemovel As String,
                                            fax As String,
                                            email As String,
                                            nif As Int32,
                                            idNacionalidade As Int32,
                                            idNaturalidade As Int32,
                                            idDistrito As Int32,
                                            idConcelho As Int32,
                                            idFreguesia As Int32,
                                            idFormacaoProfissional As Int32,
                                            idProfissao As Int32,
                                            idSituacaoEmprego As Int32,
                                            dataNascimentoEE As String,
                                            docIdentEE As String,
                                            sexo As String,
                                            idTipoDocIdentificacao As Int32,
                                            emailInstitucional As String,
                                            niss As String,
                                            sns As String,
                                            ignoraSincronizacao As Boolean,
                                            user As String,
                                            ip As String)

        If pkMatricula = 0 OrElse fkAluno = 0 OrElse atual Is Nothing Then Return

        Dim lista As New List(Of String)

        ' Uses the same field order and labels as LogEncEdu, so both apps produce comparable
        ' entries, except that the SNS label here is shorter.
        If atual.Tipo <> tipoEncEdu Then lista.Add(String.Format("Tipo {0}", TextoDePara(TrataTipoParentesco(atual.Tipo), TrataTipoParentesco(tipoEncEdu))))
        If atual.Nome <> nome Then lista.Add(String.Format("Nome {0}", TextoDePara(atual.Nome, nome)))
        If atual.Residencia <> residencia Then lista.Add(String.Format("Residência {0}", TextoDePara(atual.Residencia, residencia)))
        If atual.Fk_CodigoPostal <> idCodPostal Then lista.Add(String.Format("Código postal {0}", TextoDePara(LogIdentificacaoCompare.TrataCodPostal(atual.Fk_CodigoPostal), LogIdentificacaoCompare.TrataCodPostal(idCodPostal))))
        If atual.Telefone <> telefone Then lista.Add(String.Format("Telefone {0}", TextoDePara(atual.Telefone, telefone)))
        If atual.Telemovel <> telemovel Then lista.Add(String.Format("Telemóvel {0}", TextoDePara(atual.Telemovel, telemovel)))
        If atual.Fax <> fax Then lista.Add(String.Format("Fax {0}", TextoDePara(atual.Fax, fax)))
        If atual.Email <> email Then lista.Add(String.Format("Email {0}", TextoDePara(atual.Email, email)))
        ' nif is an Int32; both the comparison and the conversion to text for the message are
        ' implicit.
        If atual.Nif <> nif Then lista.Add(String.Format("NIF {0}", TextoDePara(atual.Nif, nif)))
        If atual.Fk_Nacionalidade <> idNacionalidade Then lista.Add(String.Format("Nacionalidade {0}", TextoDePara(LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(atual.Fk_Nacionalidade), LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(idNacionalidade))))
        If atual.Fk_Naturalidade <> idNaturalidade Then lista.Add(String.Format("Naturalidade {0}", TextoDePara(LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(atual.Fk_Naturalidade), LogIdentificacaoCompare.TrataNaturalidadeENacionalidade(idNaturalidade))))
        If atual.Fk_Distrito <> idDistrito Then lista.Add(String.Format("Distrito {0}", TextoDePara(TrataDistrito(atual.Fk_Distrito), TrataDistrito(idDistrito))))
        If atual.Fk_Concelho <> idConcelho Then lista.Add(String.Format("Concelho {0}", TextoDePara(TrataConcelho(atual.Fk_Concelho), TrataConcelho(idConcelho))))
        If atual.Fk_Freguesia <> idFreguesia Then lista.Add(String.Format("Freguesia {0}", TextoDePara(LogIdentificacaoCompare.TrataFreguesia(atual.Fk_Freguesia), LogIdentificacaoCompare.TrataFreguesia(idFreguesia))))
        If atual.Fk_FormacaoProfissional <> idFormacaoProfissional Then lista.Add(String.Format("Formação {0}", TextoDePara(LogIdentificacaoCompare.TrataFormacaoAcademica(atual.Fk_FormacaoProfissional), LogIdentificacaoCompare.TrataFormacaoAcademica(idFormacaoProfissional))))
        If atual.Fk_Profissao <> idProfissao Then lista.Add(String.Format("Profissão {0}", TextoDePara(LogIdentificacaoCompare.TrataProfissao(atual.Fk_Profissao), LogIdentificacaoCompare.TrataProfissao(idProfissao))))
        If atual.Fk_SituacaoEmprego <> idSituacaoEmprego Then lista.Add(String.Format("Situação emprego {0}", TextoDePara(LogIdentificacaoCompare.TrataSituacaoEmprego(atual.Fk_SituacaoEmprego), LogIdentificacaoCompare.TrataSituacaoEmprego(idSituacaoEmprego))))
        If atual.DocIdent <> docIdentEE Then lista.Add(String.Format("N.º identificação {0}", TextoDePara(atual.DocIdent, docIdentEE)))
        ' The stored date is formatted, but the new date arrives as text. The two count as equal
        ' only when the text has exactly the form To_ddmmyyyy_ZeroPadded produces. Blank text, or
        ' text made only of dashes, becomes '' on the new side.
        If TrataData(atual.DataNascimento.Date) <> TrataTextoData(dataNascimentoEE) Then lista.Add(String.Format("Data nascimento {0}", TextoDePara(TrataData(atual.DataNascimento.Date), TrataTextoData(dataNascimentoEE))))
        If atual.Sexo <> sexo Then lista.Add(String.Format("Sexo {0}", TextoDePara(LogIdentificacaoCompare.TrataSexo(atual.Sexo), LogIdentificacaoCompare.TrataSexo(sexo))))
        ' Compares TipoDocumentoIdentificacao, which this entity uses where LogEncEdu compares
        ' IdTipoDoc.
        If atual.TipoDocumentoIdentificacao <> idTipoDocIdentificacao Then lista.Add(String.Format("Tipo identificação {0}", TextoDePara(LogIdentificacaoCompare.TrataTipoIdent(atual.TipoDocumentoIdentificacao), LogIdentificacaoCompare.TrataTipoIdent(idTipoDocIdentificacao))))
        If atual.EmailInstitucional <> emailInstitucional Then lista.Add(String.Format("Email institucional {0}", TextoDePara(atual.EmailInstitucional, emailInstitucional)))
        If atual.Niss <> niss Then lista.Add(String.Format("NISS {0}", TextoDePara(atual.Niss, niss)))
        If atual.Sns <> sns Then lista.Add(String.Format("SNS {0}", TextoDePara(atual.Sns, sns)))
        If atual.IgnoraSincronizacao <> ignoraSincronizacao Then lista.Add(String.Format("Aplicar nome diferente do da filiação {0}", TrataBoolValues(atual.IgnoraSincronizacao, ignoraSincronizacao)))

        ' Uses the same category as LogEncEdu, so entries from either app read as guardian
        ' changes.
        SaveLog(appOrigem, pkMatricula, fkAluno, "DADOS_ENCARREGADO_EDUCACAO", lista, user, ip)
    End Sub

    ''' <summary>
    ''' Item1 is the old value and Item2 the new one. Equal values or a Nothing tuple mean there is
    ''' nothing to record, so at most one line is written.
    ''' </summary>
    Public Shared Sub LogRepresentantePais(appOrigem As AppItem, pkMatricula As Int32, fkAluno As Int32, representantePais As Tuple(Of Boolean, Boolean), user As String, ip As String)
        If pkMatricula = 0 OrElse fkAluno = 0 OrElse representantePais Is Nothing OrElse representantePais.Item1 = representantePais.Item2 Then Return

        Dim lista As New List(Of String) From {
            String.Format("Representante dos EE {0}", TrataBoolValues(representantePais.Item1, representantePais.Item2))
        }

        SaveLog(appOrigem, pkMatricula, fkAluno, "REPRESENTANTE_ENCARREGADO_EDUCACAO", lista, user, ip)
    End Sub

    ''' <summary>
    ''' Logs changes to a regular enrolment against the stored Matricula. Returns without logging
    ''' when an id is 0 or the entity is Nothing.
    ''' </summary>
    Public Shared Sub LogDadosMatricula(appOrigem As AppItem, pkMatricula As Int32, fkAluno As Int32, atual As DALENSINOBASICO.Matricula, sairLivre As Int32, sairAlmoco As Int32, sairTempo As Int32, trabalhador As Boolean, alunoNEE As Boolean, escalaoASe As String, transporte As Int32, zona As Int32, naoSujeitoAval As Boolean, motivoNaoAval As Int32, planoDespacho As Int32, escalaoEIniciativas As String, escalaoAbonoFamilia As Int32, curriculoAlternativo As Boolean, pief As Boolean, fkTipoContractoME As Int32, encOrgEstatal As Boolean, encEncEdc As Boolean, inicio As String, validade As String, capAgrFamiliar As Double, delegado As Boolean, subdelegado As Boolean, user As String, admitidoExame As Boolean, alunoCEI As Boolean, exportaMISI As Boolean, ip As String, extra As String, ensinoArtisticoIntegrado As Boolean, ensinoArticulado As Boolean, aec As Boolean, reduzturma As Int32, sairAcompanhado As Int32, sairFuros As Int32, sairIntervalos As Int32, ID_MatricMISI As String, dataAlteracaoASE As Date, ensinoSupletivo As Boolean, escalaoAlternativo1 As String, escalaoAlternativo2 As String, aaaf As Boolean, caf As Boolean)
        If pkMatricula = 0 OrElse fkAluno = 0 OrElse atual Is Nothing Then Return

        Dim lista As New List(Of String)

        ' Several permissions arrive as Int32, and only 1 means true, so each is turned into a
        ' Boolean before the comparison. For example, sairLivre 1 is True, while 0, -1 or 2 all
        ' count as False.
        If atual.AutorizaSairLivre <> (sairLivre = 1) Then lista.Add(String.Format("Autorização para sair livre {0}", TrataBoolValues(atual.AutorizaSairLivre, sairLivre = 1)))
        If atual.AutorizaSairAlmoco <> (sairAlmoco = 1) Then lista.Add(String.Format("Autorização para sair à hora de almoço {0}", TrataBoolValues(atual.AutorizaSairAlmoco, sairAlmoco = 1)))
        If atual.AutorizaSairTempo <> (sairTempo = 1) Then lista.Add(String.Format("Autorização para sair ao último tempo {0}", TrataBoolValues(atual.AutorizaSairTempo, sairTempo = 1)))
        If atual.TrabalhadorEstudante <> trabalhador Then lista.Add(String.Format("Trabalhador-estudante {0}", TrataBoolValues(atual.TrabalhadorEstudante, trabalhador)))
        If atual.AlunoComNEE <> alunoNEE Then lista.Add(String.Format("Com necessidades educativas especiais {0}", TrataBoolValues(atual.AlunoComNEE, alunoNEE)))
        If atual.EscalaoAse <> escalaoASe Then lista.Add(String.Format("Escalão ASE {0}", TextoDePara(atual.EscalaoAse, escalaoASe)))
        If (atual.UsaTransporte <> (transporte = 1)) Then lista.Add(String.Format("Usa transporte escolar {0}", TrataBoolValues(atual.UsaTransporte, transporte = 1)))
        ' Numeric values are converted with ToString so TextoDePara receives text. A zone of 0
        ' shows as '0', not as empty.
        If atual.Zona <> zona Then lista.Add(String.Format("Zona {0}", TextoDePara(atual.Zona.ToString, zona.ToString)))
        If atual.NaoSujeitoAvaliacao <> naoSujeitoAval Then lista.Add(String.Format("Não sujeito à avaliação {0}", TrataBoolValues(atual.NaoSujeitoAvaliacao, naoSujeitoAval)))
        ' The reason id is resolved to its description on both sides, and an id without a
        ' description shows as ''.
        If atual.Fk_MotivoNaoSujeitoAvaliacao <> motivoNaoAval Then lista.Add(String.Format("Motivo não sujeito à avaliação {0}", TextoDePara(TrataMotivosNaoSujeitosAv(atual.Fk_MotivoNaoSujeitoAvaliacao), TrataMotivosNaoSujeitosAv(motivoNaoAval))))
        ' Despacho50_2005 holds a plan code from 0 to 3 that TrataDespacho names; any other code
        ' shows as ''.
        If atual.Despacho50_2005 <> planoDespacho Then lista.Add(String.Format("Plano incluído no despacho normativo 13/2014 {0}", TextoDePara(TrataDespacho(atual.Despacho50_2005), TrataDespacho(planoDespacho))))
        If atual.EscalaoAlternativo1 <> escalaoAlternativo1 Then lista.Add(String.Format("Escalão alternativo 1 {0}", TextoDePara(atual.EscalaoAlternativo1, escalaoAlternativo1)))
        If atual.EscalaoAlternativo2 <> escalaoAlternativo2 Then lista.Add(String.Format("Escalão alternativo 2 {0}", TextoDePara(atual.EscalaoAlternativo2, escalaoAlternativo2)))
        If atual.EscalaoEIniciativas <> escalaoEIniciativas Then lista.Add(String.Format("Escalão e iniciativas {0}", TextoDePara(atual.EscalaoEIniciativas, escalaoEIniciativas)))
        If (atual.EscalaoAbonoFamilia <> escalaoAbonoFamilia) Then lista.Add(String.Format("Escalão de abono família {0}", TextoDePara(atual.EscalaoAbonoFamilia.ToString, escalaoAbonoFamilia.ToString)))
        If (atual.CurriculoAlternativo <> curriculoAlternativo) Then lista.Add(String.Format("Currículo alternativo {0}", TrataBoolValues(atual.CurriculoAlternativo, curriculoAlternativo)))
        If atual.AlunoPIEF <> pief Then lista.Add(String.Format("Aluno PIEF {0}", TrataBoolValues(atual.AlunoPIEF, pief)))
        ' Contract ids are described through the MISI contract table used for regular enrolments.
        ' The professional method uses a different table.
        If atual.Fk_TipoContratoME <> fkTipoContractoME Then lista.Add(String.Format("Tipo contrato ME {0}", TextoDePara(TrataTipoContratoME(atual.Fk_TipoContratoME), TrataTipoContratoME(fkTipoContractoME))))
        If atual.EncaminhadoOrganismoEstatal <> encOrgEstatal Then lista.Add(String.Format("Encaminhado por organismo estatal {0}", TrataBoolValues(atual.EncaminhadoOrganismoEstatal, encOrgEstatal)))
        If atual.EncaminhadoEncEdc <> encEncEdc Then lista.Add(String.Format("Encaminhado pelo encarregado de educação {0}", TrataBoolValues(atual.EncaminhadoEncEdc, encEncEdc)))
        ' The comparison uses TrataData on the stored date, but the old value shown is the
        ' formatted date itself. If it formats as 01-01-1900, TrataVazio still turns it into '',
        ' and SaveLog turns that into 'vazio'.
        If TrataData(atual.EncaminhadoInicio) <> TrataTextoData(inicio) Then lista.Add(String.Format("Encaminhamento inicio {0}", TextoDePara(atual.EncaminhadoInicio.To_ddmmyyyy_ZeroPadded, TrataTextoData(inicio))))
        If TrataData(atual.EncaminhadoValidade) <> TrataTextoData(validade) Then lista.Add(String.Format("Encaminhamento validade {0}", TextoDePara(atual.EncaminhadoValidade.To_ddmmyyyy_ZeroPadded, TrataTextoData(validade))))
        ' The Double values are converted to text implicitly for TextoDePara, using the current
        ' culture's number format.
        If atual.CapitacaoAgregadoFamiliar <> capAgrFamiliar Then lista.Add(String.Format("Capitação do agregado familiar {0}", TextoDePara(atual.CapitacaoAgregadoFamiliar, capAgrFamiliar)))
        If atual.DelegadoTurma <> delegado Then lista.Add(String.Format("Delegado turma {0}", TrataBoolValues(atual.DelegadoTurma, delegado)))
        If atual.SubdelegadoTurma <> subdelegado Then lista.Add(String.Format("Subdelegado turma {0}", TrataBoolValues(atual.SubdelegadoTurma, subdelegado)))
        If atual.AdmitidoExameCasosEspeciais <> admitidoExame Then lista.Add(String.Format("Admitido a exame {0}", TrataBoolValues(atual.AdmitidoExameCasosEspeciais, admitidoExame)))
        If (atual.Cei <> alunoCEI) Then lista.Add(String.Format("Com currículo específico individual (CEI) {0}", TrataBoolValues(atual.Cei, alunoCEI)))
        If (atual.ExportaAlunoMISI <> exportaMISI) Then lista.Add(String.Format("Exportar MISI {0}", TrataBoolValues(atual.ExportaAlunoMISI, exportaMISI)))

        If atual.Extra <> extra Then lista.Add(String.Format("Dias {0}", TextoDePara(atual.Extra, extra)))
        If atual.EnsinoArtisticoIntegrado <> ensinoArtisticoIntegrado Then lista.Add(String.Format("Ensino artístico integrado {0}", TrataBoolValues(atual.EnsinoArtisticoIntegrado, ensinoArtisticoIntegrado)))
        If atual.AlunoComEnsinoArticulado <> ensinoArticulado Then lista.Add(String.Format("Ensino artístico articulado {0}", TrataBoolValues(atual.AlunoComEnsinoArticulado, ensinoArticulado)))
        If atual.Aec <> aec Then lista.Add(String.Format("Atividades extracurriculares {0}", TrataBoolValues(atual.Aec, aec)))
        ' ReduzTurma codes 0, 1 and 2 map to Não, Sim and Não Aplicavel.
        If (atual.ReduzTurma <> reduzturma) Then lista.Add(String.Format("Reduz turma {0}", TextoDePara(TrataReduzTurma(atual.ReduzTurma), TrataReduzTurma(reduzturma))))
        If (atual.AutorizaSairAcompanhado <> (sairAcompanhado = 1)) Then lista.Add(String.Format("Autorização para sair acompanhado {0}", TrataBoolValues(atual.AutorizaSairAcompanhado, sairAcompanhado = 1)))
        If (atual.AutorizaSairFuros <> (sairFuros = 1)) Then lista.Add(String.Format("Autorização para sair furos {0}", TrataBoolValues(atual.AutorizaSairFuros, sairFuros = 1)))
        If (atual.AutorizaSairIntervalos <> (sairIntervalos = 1)) Then lista.Add(String.Format("Autorização para sair nos intervalos {0}", TrataBoolValues(atual.AutorizaSairIntervalos, sairIntervalos = 1)))

        If atual.IDMatriculaMISI <> ID_MatricMISI Then lista.Add(String.Format("N.º matricula eletrónica {0}", TextoDePara(atual.IDMatriculaMISI, ID_MatricMISI)))
        ' Compared on the formatted day only, so a change in the time of day alone is not logged.
        If atual.DataAlteracaoEscalao.To_ddmmyyyy_ZeroPadded <> dataAlteracaoASE.To_ddmmyyyy_ZeroPadded Then lista.Add(String.Format("Apoios economicos / Data de atribuição {0}", TextoDePara(atual.DataAlteracaoEscalao.To_ddmmyyyy_ZeroPadded, dataAlteracaoASE.To_ddmmyyyy_ZeroPadded)))

        If atual.EnsinoArtisticoSupletivo <> ensinoSupletivo Then lista.Add(String.Format("Ensino artístico supletivo {0}", TrataBoolValues(atual.EnsinoArtisticoSupletivo, ensinoSupletivo)))

        If atual.Aaaf <> aaaf Then lista.Add(String.Format("Atividades de Animação e de Apoio à Família (AAAF) {0}", TrataBoolValues(atual.Aaaf, aaaf)))
        If atual.Caf <> caf Then lista.Add(String.Format("Componente de Apoio à Família (CAF) {0}", TrataBoolValues(atual.Caf, caf)))

        ' DADOS_MATRICULA is shared with the professional method.
        SaveLog(appOrigem, pkMatricula, fkAluno, "DADOS_MATRICULA", lista, user, ip)
    End Sub

    ''' <summary>
    ''' Professional-course counterpart of LogDadosMatricula. It uses the same Int32-as-flag
    ''' convention, where only 1 is true, and adds contract, regime and cooperation fields specific
    ''' to that entity. Returns without logging when an id is 0 or the entity is Nothing.
    ''' </summary>
    Public Shared Sub LogDadosMatriculaProfissional(appOrigem As AppItem, pkMatricula As Int32, fkAluno As Int32, atual As DALProfissional.Matricula, sairLivre As Int32, sairAlmoco As Int32, sairTempo As Int32, sairAcompanhado As Int32, sairFuro As Int32, sairIntervalo As Int32, trabalhador As Boolean, alunoNEE As Boolean, escalaoASe As String, escalaoEIniciativas As String, Transporte As Int32, zona As Int32, contratoME As Int32, idRegime_Patrocinio As Int32, Escola_Patrocinio As String, grau_Patrocinio As Int32, capitacao_Desenvol As Double, encaminhamento_Cooperacao As String, inicio_Cooperacao As String, validade_Cooperacao As String, escalaoAbono As Int32, exportarMISI As Boolean, exportarFSE As Boolean, extra As String, codigoMISINEE As Int32, cei As Boolean, repetente As Boolean, numeroMatriculaPortalEsc As Int32, dataAlteracaoASE As Date, user As String, ip As String)
        If pkMatricula = 0 OrElse fkAluno = 0 OrElse atual Is Nothing Then Return

        Dim lista As New List(Of String)

        If atual.AutorizaSairLivre <> (sairLivre = 1) Then lista.Add(String.Format("Autorização para sair livre {0}", TrataBoolValues(atual.AutorizaSairLivre, sairLivre = 1)))
        If atual.AutorizaSairAlmoco <> (sairAlmoco = 1) Then lista.Add(String.Format("Autorização para sair à hora de almoço {0}", TrataBoolValues(atual.AutorizaSairAlmoco, sairAlmoco = 1)))
        If atual.AutorizaSairTempo <> (sairTempo = 1) Then lista.Add(String.Format("Autorização para sair ao último tempo {0}", TrataBoolValues(atual.AutorizaSairTempo, sairTempo = 1)))
        If atual.AutorizaSairAcompanhado <> (sairAcompanhado = 1) Then lista.Add(String.Format("Autorização para sair acompanhado {0}", TrataBoolValues(atual.AutorizaSairAcompanhado, sairAcompanhado = 1)))
        If atual.AutorizaSairFuros <> (sairFuro = 1) Then lista.Add(String.Format("Autorização para sair furos {0}", TrataBoolValues(atual.AutorizaSairFuros, sairFuro = 1)))
        If atual.AutorizaSairIntervalo <> (sairIntervalo = 1) Then lista.Add(String.Format("Autorização para sair nos intervalos {0}", TrataBoolValues(atual.AutorizaSairIntervalo, sairIntervalo = 1)))
        If atual.TrabalhadorEstudante <> trabalhador Then lista.Add(String.Format("Trabalhador-estudante {0}", TrataBoolValues(atual.TrabalhadorEstudante, trabalhador)))
        If atual.AlunoComNEE <> alunoNEE Then lista.Add(String.Format("Com necessidades educativas especiais {0}", TrataBoolValues(atual.AlunoComNEE, alunoNEE)))
        If atual.EscalaoAse <> escalaoASe Then lista.Add(String.Format("Escalão ASE {0}", TextoDePara(atual.EscalaoAse, escalaoASe)))
        If atual.EscalaoEIniciativas <> escalaoEIniciativas Then lista.Add(String.Format("Escalão e iniciativas {0}", TextoDePara(atual.EscalaoEIniciativas, escalaoEIniciativas)))
        If atual.UsaTransporte <> (Transporte = 1) Then lista.Add(String.Format("Usa transporte escolar {0}", TrataBoolValues(atual.UsaTransporte, Transporte = 1)))
        If atual.Zona <> zona Then lista.Add(String.Format("Zona {0}", TextoDePara(atual.Zona.ToString, zona.ToString)))
        ' Contract ids are described through the professional MISI table. contratoME is also used
        ' below to decide whether the cooperation referral is logged.
        If atual.Fk_ContratoME <> contratoME Then lista.Add(String.Format("Tipo contrato ME {0}", TextoDePara(TrataTipoContratoProfissionalMEMISI(atual.Fk_ContratoME), TrataTipoContratoProfissionalMEMISI(contratoME))))
        ' The regime id goes to TrataRegimePatrocinio, which names codes 0 to 3 and shows any
        ' other value as ''.
        If atual.IDRegime_Patrocinio <> idRegime_Patrocinio Then lista.Add(String.Format("Regime {0}", TextoDePara(TrataRegimePatrocinio(atual.IDRegime_Patrocinio), TrataRegimePatrocinio(idRegime_Patrocinio))))
        If atual.EscolaEnsinoRegular_Patrocinio <> Escola_Patrocinio Then lista.Add(String.Format("Escola Ens. Regular {0}", TextoDePara(atual.EscolaEnsinoRegular_Patrocinio, Escola_Patrocinio)))
        If atual.Grau_Patrocinio <> grau_Patrocinio Then lista.Add(String.Format("Grau {0}", TextoDePara(atual.Grau_Patrocinio, grau_Patrocinio.ToString)))
        If atual.Capitacao_Desenvolvimento <> capitacao_Desenvol Then lista.Add(String.Format("Capitação do agregado familiar {0}", TextoDePara(atual.Capitacao_Desenvolvimento, capitacao_Desenvol)))

        ' TrataTipoEncaminhamento builds the referral line and returns an empty string when
        ' nothing should be logged, so only a non-empty result is added.
        Dim logEncaminhamento As String = TrataTipoEncaminhamento(contratoME, atual.Encaminhamento_Cooperacao, encaminhamento_Cooperacao)
        If Not String.IsNullOrEmpty(logEncaminhamento) Then lista.Add(logEncaminhamento)

        ' Uses the same text comparison as the regular enrolment's referral dates: the incoming
        ' string must match the formatted stored date to count as unchanged.
        If TrataData(atual.Inicio_Cooperacao) <> TrataTextoData(inicio_Cooperacao) Then lista.Add(String.Format("Início cooperação {0}", TextoDePara(atual.Inicio_Cooperacao.To_ddmmyyyy_ZeroPadded, TrataTextoData(inicio_Cooperacao))))
        If TrataData(atual.Validade_Cooperacao) <> TrataTextoData(validade_Cooperacao) Then lista.Add(String.Format("Validade cooperação {0}", TextoDePara(atual.Validade_Cooperacao.To_ddmmyyyy_ZeroPadded, TrataTextoData(validade_Cooperacao))))
        If atual.EscalaoAbonoFamilia <> escalaoAbono Then lista.Add(String.Format("Escalão de abono família {0}", TextoDePara(atual.EscalaoAbonoFamilia.ToString, escalaoAbono.ToString)))
        If atual.ExportarMISI <> exportarMISI Then lista.Add(String.Format("Exportar MISI {0}", TrataBoolValues(atual.ExportarMISI, exportarMISI)))
        If atual.ExportarParaFSE <> exportarFSE Then lista.Add(String.Format("FSE {0}", TrataBoolValues(atual.ExportarParaFSE, exportarFSE)))
        If atual.Extra <> extra Then lista.Add(String.Format(" {0}", TextoDePara(atual.Extra, extra)))
        ' CodigoMISI_Nee is shown under the class-reduction label, using the two-value mapping for
        ' professional courses.
        If atual.CodigoMISI_Nee <> codigoMISINEE Then lista.Add(String.Format("Reduz turma {0}", TextoDePara(TrataReduzTurmaProfissional(atual.CodigoMISI_Nee), TrataReduzTurmaProfissional(codigoMISINEE))))
        If atual.AlunoCEI <> cei Then lista.Add(String.Format("Com currículo específico individual (CEI) {0}", TrataBoolValues(atual.AlunoCEI, cei)))
        If atual.AlunoRepetente <> repetente Then lista.Add(String.Format("Repetente {0}", TrataBoolValues(atual.AlunoRepetente, repetente)))
        ' The new number is converted to text for the message, while the stored value is passed as
        ' it is.
        If atual.NumeroALPortalMatriculas <> numeroMatriculaPortalEsc Then lista.Add(String.Format("N.º matricula eletrónica {0}", TextoDePara(atual.NumeroALPortalMatriculas, numeroMatriculaPortalEsc.ToString)))
        If atual.DataAlteracaoEscalao.To_ddmmyyyy_ZeroPadded <> dataAlteracaoASE.To_ddmmyyyy_ZeroPadded Then lista.Add(String.Format("Apoios economicos / Data de atribuição {0}", TextoDePara(atual.DataAlteracaoEscalao.To_ddmmyyyy_ZeroPadded, dataAlteracaoASE.To_ddmmyyyy_ZeroPadded)))

        SaveLog(appOrigem, pkMatricula, fkAluno, "DADOS_MATRICULA", lista, user, ip)
    End Sub

    ''' <summary>
    ''' Logs the enrolment's statistical answers. There is no entity, so each old value arrives as
    ''' its own argument next to the new one. Only the two ids are checked before comparing.
    ''' </summary>
    Public Shared Sub LogDadosMatriculaEstatisticos(appOrigem As AppItem, pkMatricula As Int32, fkAluno As Int32, atualTemComputador As Int32, atualTemInternet As Int32, atualHorasApoio As Double, atualHorasSPO As Double, atualAbandonouApoio As Boolean, atualActividade As Boolean, atualHorasActividade As Double, temComputador As Int32, temInternet As Int32, horasApoio As Double, horasSPO As Double, abandonouApoio As Boolean, actividade As Boolean, horasActividade As Int32, user As String, ip As String)
        If pkMatricula = 0 OrElse fkAluno = 0 Then Return

        Dim lista As New List(Of String)

        ' Computer and internet answers have three states: -1 not yet chosen, 0 no, 1 yes. Any
        ' other value shows as '' and therefore becomes 'vazio' when saved.
        If atualTemComputador <> temComputador Then lista.Add(String.Format("Tem computador {0}", TrataSimNaoPorSelecionar(atualTemComputador, temComputador)))
        If atualTemInternet <> temInternet Then lista.Add(String.Format("Tem internet {0}", TrataSimNaoPorSelecionar(atualTemInternet, temInternet)))
        ' Hours are written as raw numbers rather than through TextoDePara, so no quotes appear
        ' and zero shows as 0.
        If atualHorasSPO <> horasSPO Then lista.Add(String.Format("N.º horas de SPO alterado de {0} para {1}", atualHorasSPO, horasSPO))
        If atualHorasApoio <> horasApoio Then lista.Add(String.Format("Apoio na educação especial / N.º de horas alterado de {0} para {1}", atualHorasApoio, horasApoio))
        If atualAbandonouApoio <> abandonouApoio Then lista.Add(String.Format("Apoio na educação especial / Absentismo (abandonou) {0}", TrataBoolValues(atualAbandonouApoio, abandonouApoio)))
        If atualActividade <> actividade Then lista.Add(String.Format("Atividade de orientação escolar e profissional {0}", TrataBoolValues(atualActividade, actividade)))
        ' The old hours are a Double and the new ones an Int32, and the line shows only whether
        ' each is non-zero. Going from 2 to 3 hours logs a line whose old and new labels are the
        ' same, since both are non-zero. Going from 0 to 3 shows false changing to true.
        If atualHorasActividade <> horasActividade Then lista.Add(String.Format("Atividade de orientação escolar e profissional / N.º de horas {0}", TrataBoolValues(atualHorasActividade <> 0, horasActividade <> 0)))

        SaveLog(appOrigem, pkMatricula, fkAluno, "DADOS_ESTATISTICOS", lista, user, ip)
    End Sub

    ''' <summary>
    ''' Professional-course variant. It has no SPO hours, but it also logs the despacho plan and the
    ''' delegate and subdelegate flags, which for regular enrolments are logged by
    ''' LogDadosMatricula.
    ''' </summary>
    Public Shared Sub LogDadosMatriculaEstatisticosProfissional(appOrigem As AppItem, pkMatricula As Int32, fkAluno As Int32, atualTemComputador As Int32, atualTemInternet As Int32, atualhorasApoio As Double, atualAbandonouApoio As Boolean, atualActividade As Boolean, atualHorasActividade As Double, atualPlanoDespacho As Int32, atualdelegado As Boolean, atualSubDelegado As Boolean, temComputador As Int32, temInternet As Int32, horasApoio As Double, abandonouApoio As Boolean, actividade As Boolean, horasActividade As Int32, planoDespacho As Int32, delegado As Boolean, subDelegado As Boolean, user As String, ip As String)
        If pkMatricula = 0 OrElse fkAluno = 0 Then Return

        Dim lista As New List(Of String)

        If atualTemComputador <> temComputador Then lista.Add(String.Format("Tem computador {0}", TrataSimNaoPorSelecionar(atualTemComputador, temComputador)))
        If atualTemInternet <> temInternet Then lista.Add(String.Format("Tem internet {0}", TrataSimNaoPorSelecionar(atualTemInternet, temInternet)))
        If atualhorasApoio <> horasApoio Then lista.Add(String.Format("Apoio na educação especial / N.º de horas alterado de {0} para {1}", atualhorasApoio, horasApoio))
        If atualAbandonouApoio <> abandonouApoio Then lista.Add(String.Format("Apoio na educação especial / Absentismo (abandonou) {0}", TrataBoolValues(atualAbandonouApoio, abandonouApoio)))
        If atualActividade <> actividade Then lista.Add(String.Format("Atividade de orientação escolar e profissional {0}", TrataBoolValues(atualActividade, actividade)))
        If atualHorasActividade <> horasActividade Then lista.Add(String.Format("Atividade de orientação escolar e profissional / N.º de horas {0}", TrataBoolValues(atualHorasActividade <> 0, horasActividade <> 0)))
        ' The plan id is an Int32, but TrataDespacho50_2005 takes a String. The value becomes text
        ' there and is converted back to a number for the Case comparisons, so 2 still gives Plano
        ' de Desenvolvimento.
        If atualPlanoDespacho <> planoDespacho Then lista.Add(String.Format("Plano incluído no despacho normativo {0}", TextoDePara(TrataDespacho50_2005(atualPlanoDespacho), TrataDespacho50_2005(planoDespacho))))
        If atualdelegado <> delegado Then lista.Add(String.Format("Delegado turma {0}", TrataBoolValues(atualdelegado, delegado)))
        If atualSubDelegado <> subDelegado Then lista.Add(String.Format("Subdelegado turma {0}", TrataBoolValues(atualSubDelegado, subDelegado)))

        SaveLog(appOrigem, pkMatricula, fkAluno, "DADOS_ESTATISTICOS", lista, user, ip)
    End Sub

    ''' <summary>
    ''' Sets empty text to vazio before comparing, so Nothing and an empty string produce no entry,
    ''' and an empty side is shown as vazio. The whole old and new texts go into one line, without
    ''' the quotes TextoDePara adds.
    ''' </summary>
    Public Shared Sub LogMatriculaObservacao(appOrigem As AppItem, pkMatricula As Int32, fkAluno As Int32, observacaoatual As String, observacaoParaGravar As String, user As String, ip As String)
        If pkMatricula = 0 OrElse fkAluno = 0 Then Return

        If String.IsNullOrEmpty(observacaoatual) Then observacaoatual = "vazio"
        If String.IsNullOrEmpty(observacaoParaGravar) Then observacaoParaGravar = "vazio"

        ' Returning here keeps unchanged observations out of the log, because SaveLog would
        ' otherwise write the line.
        If observacaoatual = observacaoParaGravar Then Return

        Dim lista As New List(Of String) From {"Observação alterada de " & observacaoatual & " para " & observacaoParaGravar}

        SaveLog(appOrigem, pkMatricula, fkAluno, "OBSERVACAO", lista, user, ip)
    End Sub

#Region "Trata de para"

    ''' <summary>
    ''' Returns the '' marker for text that should count as empty: Nothing, an empty string, or the
    ''' text 01-01-1900. SaveLog later rewrites the marker as 'vazio'.
    ''' </summary>
    Private Shared Function TrataVazio(valor As String) As String
        If String.IsNullOrEmpty(valor) Then Return "''"

        ' Values in this array are treated as no date. Adding an entry makes another placeholder
        ' value show as empty.
        Dim aDatas() As String = {"01-01-1900"}

        If valor.IsIn(aDatas) Then Return "''"

        Return valor
    End Function

    ''' <summary>
    ''' Builds the shared 'alterado de X para Y' suffix and quotes every value. Example:
    ''' TextoDePara("A", "B") gives alterado de 'A' para 'B', while an empty value produces four
    ''' apostrophes that SaveLog collapses.
    ''' </summary>
    Private Shared Function TextoDePara(valor1 As String, valor2 As String) As String
        Return String.Format("alterado de '{0}' para '{1}'", TrataVazio(valor1), TrataVazio(valor2))
    End Function

    ''' <summary>
    ''' Turns both booleans into labels through LogIdentificacaoCompare.TrataBool before formatting,
    ''' so every boolean change reads the same way.
    ''' </summary>
    Private Shared Function TrataBoolValues(val1 As Boolean, val2 As Boolean) As String
        Return TextoDePara(LogIdentificacaoCompare.TrataBool(val1), LogIdentificacaoCompare.TrataBool(val2))
    End Function

    ''' <summary>
    ''' Maps the three-state answer. Codes outside -1 to 1 fall back to the empty marker.
    ''' </summary>
    Private Shared Function TrataSimNaoPorSelecionar(val As Int32) As String
        Select Case val
            Case -1
                Return "<por selecionar>"
            Case 0
                Return "Não"
            Case 1
                Return "Sim"
            Case Else
                Return "''"
        End Select
    End Function

    ''' <summary>
    ''' Formats both three-state answers as labels and puts them into the usual change sentence.
    ''' </summary>
    Private Shared Function TrataSimNaoPorSelecionar(val1 As Int32, val2 As Int32) As String
        Return TextoDePara(TrataSimNaoPorSelecionar(val1), TrataSimNaoPorSelecionar(val2))
    End Function

    ''' <summary>
    ''' Formats a date as zero-padded day-month-year when the EData check of GLOBAL_.UtilService
    ''' accepts it, and otherwise returns the empty marker. A new UtilService is created on every
    ''' call.
    ''' </summary>
    Private Shared Function TrataData(val As Date) As String
        Return If(New GLOBAL_.UtilService().EData(val), val.To_ddmmyyyy_ZeroPadded, "''")
    End Function

    ''' <summary>
    ''' Date text is not parsed or reformatted. It is returned unchanged unless it is Nothing,
    ''' empty, or made only of dashes and spaces, as with an unfilled mask such as "  -  -    ",
    ''' which becomes ''.
    ''' </summary>
    Private Shared Function TrataTextoData(val As String) As String
        Return If(String.IsNullOrEmpty(val) OrElse String.IsNullOrEmpty(val.Replace("-", "").Trim), "''", val)
    End Function

    ''' <summary>
    ''' Builds the DAL object from the id and reads its text, and an empty result becomes ''. The
    ''' lookups below follow the same pattern, each building a new object on every call.
    ''' </summary>
    Private Shared Function TrataMotivosNaoSujeitosAv(id As Int32) As String
        Dim rtn As String = New DALENSINOBASICO.MotivoNaoSujeitoAvaliacao(id).Motivo
        Return If(String.IsNullOrEmpty(rtn), "''", rtn)
    End Function

    ''' <summary>
    ''' Contract description for regular enrolments, read from the MISI contract table.
    ''' </summary>
    Private Shared Function TrataTipoContratoME(id As Int32) As String
        Dim rtn As String = New DALMISI.TipoContratoME_Misi(id).Descricao
        Return If(String.IsNullOrEmpty(rtn), "''", rtn)
    End Function

    ''' <summary>
    ''' Contract description for professional enrolments, read from the professional DAL's own
    ''' table.
    ''' </summary>
    Private Shared Function TrataTipoContratoProfissionalMEMISI(id As Int32) As String
        Dim rtn As String = New DALProfissional.TipoContratoMEMISI(id).Descricao
        Return If(String.IsNullOrEmpty(rtn), "''", rtn)
    End Function

    ''' <summary>
    ''' Concelho name for an id, or '' when none is found.
    ''' </summary>
    Private Shared Function TrataConcelho(id As Int32) As String
        Dim rtn As String = New DALMISI.Concelhos_Misi(id).Concelho
        Return If(String.IsNullOrEmpty(rtn), "''", rtn)
    End Function

    ''' <summary>
    ''' Distrito name for an id, or '' when none is found.
    ''' </summary>
    Private Shared Function TrataDistrito(id As Int32) As String
        Dim rtn As String = New DALMISI.Distritos_Misi(id).Distrito
        Return If(String.IsNullOrEmpty(rtn), "''", rtn)
    End Function

    ''' <summary>
    ''' Relationship description for the guardian type id, or '' when none is found.
    ''' </summary>
    Private Shared Function TrataTipoParentesco(id As Int32) As String
        Dim rtn As String = New DALMISI.Parentesco_Misi(id).Parentesco
        Return If(String.IsNullOrEmpty(rtn), "''", rtn)
    End Function

    ''' <summary>
    ''' Short plan names used by the regular enrolment log. Any code other than 0 to 3 gives the
    ''' empty marker.
    ''' </summary>
    Private Shared Function TrataDespacho(id As Int32) As String
        Select Case id
            Case 0
                Return "Sem plano"
            Case 1
                Return "Recuperação"
            Case 2
                Return "Desenvolvimento"
            Case 3
                Return "Acompanhamento"
            Case Else
                Return "''"
        End Select
    End Function

    ''' <summary>
    ''' Longer plan names used by the professional statistics log. id is text, and VB converts it
    ''' for the numeric Case comparisons.
    ''' </summary>
    Private Shared Function TrataDespacho50_2005(id As String) As String
        Select Case id
            Case 0
                Return "Não tem Plano"
            Case 1
                Return "Plano de Recuperação"
            Case 2
                Return "Plano de Desenvolvimento"
            Case 3
                Return "Plano de Acompanhamento"
            Case Else
                Return "''"
        End Select
    End Function

    ''' <summary>
    ''' Three-value class-reduction labels for regular enrolments.
    ''' </summary>
    Private Shared Function TrataReduzTurma(id As Int32) As String
        Select Case id
            Case 0
                Return "Não"
            Case 1
                Return "Sim"
            Case 2
                Return "Não Aplicavel"
            Case Else
                Return "''"
        End Select
    End Function
    ''' <summary>
    ''' Two-value class-reduction labels for professional enrolments. Any code other than 0 or 1
    ''' gives the empty marker.
    ''' </summary>
    Private Shared Function TrataReduzTurmaProfissional(id As Int32) As String
        Select Case id
            Case 0
                Return "Não Reduz Turma"
            Case 1
                Return "Reduz Turma"
            Case Else
                Return "''"
        End Select
    End Function

    ''' <summary>
    ''' Regime labels for codes 0 to 3, compared numerically against the text id.
    ''' </summary>
    Private Shared Function TrataRegimePatrocinio(id As String) As String
        Select Case id
            Case 0
                Return "Não Aplicável"
            Case 1
                Return "Integrado"
            Case 2
                Return "Articulado"
            Case 3
                Return "Supletivo"
            Case Else
                Return "''"
        End Select
    End Function

    ''' <summary>
    ''' Decides whether a change in the cooperation referral should be logged, and words it. The
    ''' stored and new values are text. A value counts as true only when, trimmed and lowercased, it
    ''' equals "true", so anything else, including "1", counts as the guardian option.
    ''' </summary>
    Private Shared Function TrataTipoEncaminhamento(contratoME As Int32, atualEncaminhamento_Cooperacao As String, encaminhamento_Cooperacao As String) As String
        Dim logEncaminhadoPor As String

        ' Contract type 5 is the cooperation type; for any other new contract type the referral is
        ' not logged.
        Const codTipoContratoCooperacao As Int32 = 5

        If contratoME <> codTipoContratoCooperacao Then
            'Não é necessário registar o dropDown de Encaminhado em histórico se o tipo de contrato ME não for Cooperacao
            Return ""
        End If

        Dim atualEncaminhamento As Boolean = Not String.IsNullOrEmpty(atualEncaminhamento_Cooperacao)
        Dim parametroBooleano As Boolean = Not String.IsNullOrEmpty(encaminhamento_Cooperacao) AndAlso Trim(encaminhamento_Cooperacao).ToLower = "true"

        ' An empty stored value means no referral was set before, as when the contract has just
        ' become cooperation, so only the new choice is logged. Example: stored empty and new
        ' "True" give Encaminhado alterado para: organismo estatal.
        If Not atualEncaminhamento Then 'alterado tipoContrato ME para Cooperacao
            logEncaminhadoPor = String.Format("Encaminhado alterado para: {0}", If(parametroBooleano, "organismo estatal", "encarregado de educação"))
            Return logEncaminhadoPor
        End If

        Dim atual As Boolean = atualEncaminhamento AndAlso Trim(atualEncaminhamento_Cooperacao).ToLower = "true"

        ' Example: a stored " TRUE " and a new "true" are both true, so nothing is logged.
        If atual = parametroBooleano Then
            'Não é necessário registar no histórico se não dados do dropDown não tiverem sido alterados
            Return ""
        End If

        Dim strOrganismoEstatal As String = "organismo estatal"
        Dim strEncarregadoEducacao As String = "encarregado de educação"

        ' Because the two values differ here, the old label is simply the opposite of the new one.
        ' Example: stored "false" and new "true" give Encaminhado alterado de 'encarregado de
        ' educação' para 'organismo estatal'.
        logEncaminhadoPor = String.Format("Encaminhado {0}",
                                      TextoDePara(
                                         If(Not parametroBooleano, strOrganismoEstatal, strEncarregadoEducacao),
                                         If(parametroBooleano, strOrganismoEstatal, strEncarregadoEducacao)
                                      ))
        Return logEncaminhadoPor
    End Function

#End Region

End Class
