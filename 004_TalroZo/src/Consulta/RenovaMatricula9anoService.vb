' Loads, builds and saves 9th-year enrolment renewal records using the InovarDal query builder and
' its record classes. GetValoresGeraisDTO reads the stored row for a matricula, school and year,
' or builds a blank DTO when there is none. GeTNomeEE fills the guardian fields of that DTO in
' place, by reference. GetLIstaDisciplinas builds the subject choices for a course and year.
' SaveDadosRenovacaoMatricula writes the DTO back and returns its key, and GetNovaDataAlteracao
' then reads the timestamps of the saved row.
Imports InovarDal
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections

Namespace Consulta
Public Class RenovaMatricula9anoService
    Dim ldisc As New List(Of DALDTOs.DTODisciplinasSecundario)

    ''' <summary>
    ''' Reads the enrolment period rows for curricular year "9º" and returns start and end as
    ''' strings. Each row overwrites the result, so when several rows exist the last one returned by
    ''' the query wins. With no rows, the default pair comes back, with Nothing as both key and
    ''' value rather than empty strings.
    ''' </summary>
    Function GetDataInicioFIm() As KeyValuePair(Of String, String)
        Dim res As New KeyValuePair(Of String, String)
        Dim dt As DataTable = DALENSINOBASICO.DB.Select(DALENSINOBASICO.EpocasMatriculaElectronica.Columns.DataInicio, DALENSINOBASICO.EpocasMatriculaElectronica.Columns.DataFim).From(DALENSINOBASICO.EpocasMatriculaElectronica.Schema).Where(DALENSINOBASICO.EpocasMatriculaElectronica.Columns.AnoCurricular).IsEqualTo("9º").ExecuteDataSet.Tables(0)
        For Each r As DataRow In dt.Rows
            Dim datainicio As String
            Dim datafim As String
            ' A database null becomes an empty string so callers get text. Other values go through
            ' CStr, so their format follows the current culture.
            If r(DALENSINOBASICO.EpocasMatriculaElectronica.Columns.DataInicio) Is DBNull.Value Then datainicio = "" Else datainicio = CStr(r(DALENSINOBASICO.EpocasMatriculaElectronica.Columns.DataInicio))
            If r(DALENSINOBASICO.EpocasMatriculaElectronica.Columns.DataFim) Is DBNull.Value Then datafim = "" Else datafim = CStr(r(DALENSINOBASICO.EpocasMatriculaElectronica.Columns.DataFim))

            res = New KeyValuePair(Of String, String)(datainicio, datafim)
        Next

        Return res
    End Function

    ''' <summary>
    ''' Maps relationship id to relationship name. It assigns through Item instead of Add, so a
    ''' repeated id keeps the last name read instead of throwing. A null id is stored under key 0.
    ''' </summary>
    Function GetListaTiposEncEd() As Dictionary(Of Integer, String)
        Dim lres As New Dictionary(Of Integer, String)
        Dim ds As DataSet
        ds = DALMISI.DB.Select(INOVARDAL.DALMISI.Parentesco_Misi.Columns.Id, INOVARDAL.DALMISI.Parentesco_Misi.Columns.Parentesco).From(INOVARDAL.DALMISI.Parentesco_Misi.Schema).ExecuteDataSet()
        For Each dr As DataRow In ds.Tables(0).Rows
            lres.Item(DataRows.Try(Of Integer)(dr, INOVARDAL.DALMISI.Parentesco_Misi.Columns.Id, 0)) = DataRows.Try(Of String)(dr, INOVARDAL.DALMISI.Parentesco_Misi.Columns.Parentesco)
        Next
        Return lres
    End Function

    ''' <summary>
    ''' Fills the guardian fields of RM from a source picked by idtipo. Type 0 reads the guardian
    ''' record linked to the matricula, type 1 the father's fields and type 2 the mother's on the
    ''' student identity row. Any other value blanks the fields. RM is ByRef, so the caller's DTO is
    ''' changed directly.
    ''' </summary>
    Sub GeTNomeEE(ByVal pkmatricula As Integer, pkAluno As Integer, idtipo As Integer, idescola As Integer, ByRef RM As DTOConsultas.DTORenovacaoMatricula9, anoLectivo As Integer)
        Select Case idtipo
            Case 0
                ' Only the guardian foreign key column is selected. The matricula is then used
                ' just to reach the guardian row.
                Dim objmatricula As DALENSINOBASICO.Matricula = INOVARDAL.DALENSINOBASICO.DB.Select(INOVARDAL.DALENSINOBASICO.Matricula.Columns.Fk_EncarregadoEducacao).From(INOVARDAL.DALENSINOBASICO.Matricula.Schema).Where(INOVARDAL.DALENSINOBASICO.Matricula.Columns.Pk_Matricula).IsEqualTo(pkmatricula).ExecuteSingle(Of INOVARDAL.DALENSINOBASICO.Matricula)
                Dim fk_EE As Integer = objmatricula.Fk_EncarregadoEducacao
                Dim ee As INOVARDAL.DALIDENT.EncarregadoEducacao = INOVARDAL.DALIDENT.DB.Select(INOVARDAL.DALIDENT.EncarregadoEducacao.Columns.Nome, INOVARDAL.DALIDENT.EncarregadoEducacao.Columns.Residencia, INOVARDAL.DALIDENT.EncarregadoEducacao.Columns.Fk_CodigoPostal, INOVARDAL.DALIDENT.EncarregadoEducacao.Columns.Telefone, INOVARDAL.DALIDENT.EncarregadoEducacao.Columns.Telemovel, INOVARDAL.DALIDENT.EncarregadoEducacao.Columns.Tipo).From(INOVARDAL.DALIDENT.EncarregadoEducacao.Schema).Where(INOVARDAL.DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).IsEqualTo(fk_EE).ExecuteSingle(Of INOVARDAL.DALIDENT.EncarregadoEducacao)

                ' The key is set before the lookup result is checked, so it stays on RM even when
                ' no guardian row is found.
                RM.FK_EncarregadoEducacao = fk_EE
                If ee Is Nothing Then
                    RM.TipoEE = idtipo
                    RM.Telefone = ""
                    RM.NomeEE = ""
                    RM.Morada = ""
                    RM.IDCodigoPostal = 0
                    Exit Sub
                End If
                RM.NomeEE = ee.Nome
                RM.Morada = ee.Residencia
                RM.IDCodigoPostal = ee.Fk_CodigoPostal
                ' Here TipoEE takes the type stored on the guardian record, not idtipo, unlike the
                ' other cases.
                RM.TipoEE = ee.Tipo

                ' The mobile number is used only when the landline is Nothing. An empty landline
                ' string is still kept.
                If ee.Telefone IsNot Nothing Then
                    RM.Telefone = ee.Telefone
                Else
                    RM.Telefone = ee.Telemovel
                End If

            Case 1
                Dim idenAluno As INOVARDAL.DALIDENT.IdentAluno = INOVARDAL.DALIDENT.DB.Select(INOVARDAL.DALIDENT.IdentAluno.Columns.Pai, INOVARDAL.DALIDENT.IdentAluno.Columns.Residencia, INOVARDAL.DALIDENT.IdentAluno.Columns.Telemovel_Pai, INOVARDAL.DALIDENT.IdentAluno.Columns.Id_Codigo_Postal).From(INOVARDAL.DALIDENT.IdentAluno.Schema).Where(INOVARDAL.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(pkAluno).ExecuteSingle(Of INOVARDAL.DALIDENT.IdentAluno)

                RM.NomeEE = idenAluno.Pai
                RM.Morada = idenAluno.Residencia
                RM.Telefone = idenAluno.Telemovel_Pai
                ' A missing postal code id is stored as 0, the same empty value the other branches
                ' use.
                If idenAluno.Id_Codigo_PostalHasValue Then
                    RM.IDCodigoPostal = idenAluno.Id_Codigo_Postal
                Else
                    RM.IDCodigoPostal = 0
                End If
                RM.TipoEE = idtipo
            Case 2

                Dim idenAluno As INOVARDAL.DALIDENT.IdentAluno = INOVARDAL.DALIDENT.DB.Select(INOVARDAL.DALIDENT.IdentAluno.Columns.Mae, INOVARDAL.DALIDENT.IdentAluno.Columns.Residencia, INOVARDAL.DALIDENT.IdentAluno.Columns.Telemovel_Mae, INOVARDAL.DALIDENT.IdentAluno.Columns.Id_Codigo_Postal).From(INOVARDAL.DALIDENT.IdentAluno.Schema).Where(INOVARDAL.DALIDENT.IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(pkAluno).ExecuteSingle(Of INOVARDAL.DALIDENT.IdentAluno)

                RM.NomeEE = idenAluno.Mae
                RM.Morada = idenAluno.Residencia
                RM.Telefone = idenAluno.Telemovel_Mae
                If idenAluno.Id_Codigo_PostalHasValue Then
                    RM.IDCodigoPostal = idenAluno.Id_Codigo_Postal
                Else
                    RM.IDCodigoPostal = 0
                End If
                RM.TipoEE = idtipo
            Case 3

                RM.TipoEE = idtipo
                RM.Telefone = ""
                RM.NomeEE = ""
                RM.Morada = ""
                RM.IDCodigoPostal = 0

            Case Else

                RM.TipoEE = idtipo
                RM.Telefone = ""
                RM.NomeEE = ""
                RM.Morada = ""
                RM.IDCodigoPostal = 0
        End Select

    End Sub

    ''' <summary>
    ''' Returns the key of the general renewal row for this matricula, school and year. This queries
    ''' RenovacaoMatricula, not the 9th-year table used elsewhere in this class.
    ''' </summary>
    Function ActualizarPKRenovacao(pkMatricula As Integer, idEscola As Integer, anoLectivo As Integer) As Integer
        Dim PK As Integer
        PK = INOVARDAL.DALENSINOBASICO.DB.Select(INOVARDAL.DALENSINOBASICO.RenovacaoMatricula.Columns.Pk_RenovacaoMatricula).From(INOVARDAL.DALENSINOBASICO.RenovacaoMatricula.Schema).Where(INOVARDAL.DALENSINOBASICO.RenovacaoMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(INOVARDAL.DALENSINOBASICO.RenovacaoMatricula.Columns.IDEscola).IsEqualTo(idEscola).And(INOVARDAL.DALENSINOBASICO.RenovacaoMatricula.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteScalar(Of Integer)
        Return PK
    End Function

    ''' <summary>
    ''' Builds the DTO for the renewal form from the row matching all three keys, or a default DTO
    ''' when none is stored.
    ''' </summary>
    Function GetValoresGeraisDTO(ByVal pkMatricula As Integer, ByVal idEscola As Integer, ByVal anoLectivo As Integer) As DTOConsultas.DTORenovacaoMatricula9
        Dim RM As DALENSINOBASICO.RenovacaoMatricula9ano

        RM = INOVARDAL.DALENSINOBASICO.DB.Select().From(INOVARDAL.DALENSINOBASICO.RenovacaoMatricula9ano.Schema).Where(INOVARDAL.DALENSINOBASICO.RenovacaoMatricula9ano.Columns.Fk_Matricula).IsEqualTo(pkMatricula).And(INOVARDAL.DALENSINOBASICO.RenovacaoMatricula9ano.Columns.IDEscola).IsEqualTo(idEscola).And(INOVARDAL.DALENSINOBASICO.RenovacaoMatricula9ano.Columns.AnoLectivo).IsEqualTo(anoLectivo).ExecuteSingle(Of INOVARDAL.DALENSINOBASICO.RenovacaoMatricula9ano)

        Dim objMatricula As New INOVARDAL.DALENSINOBASICO.Matricula(pkMatricula)

        ' The class year is read from the designation of the matricula's level. CInt requires it
        ' to be numeric text: a designation of "9" gives 9, while text that is not a number
        ' throws.
        Dim objanoesc As New INOVARDAL.DALIDENT.NomeAnoEscolar(objMatricula.Fk_Nivel)
        Dim anotruma As Integer = CInt(objanoesc.Designacao)

        ' 1 Jan 1900 serves as the empty date for the created and modified fields of a new DTO.
        Dim datanula As New Date(1900, 1, 1)
        If RM Is Nothing Then
            ' The default DTO has key 0, the current class year, status NaoEscolheu and the "0"
            ' placeholders for the language and subject fields. Saving it later builds the record
            ' from key 0.
            Return New DTOConsultas.DTORenovacaoMatricula9(0, pkMatricula, anoLectivo, anotruma, False, 0, 0, "", "", 0, "", "", 0, "", New Date(1900, 1, 1), "", EMRStatus.NaoEscolheu, "", 0, "0", "0", "0", "0", False, "", "", "", "", datanula, datanula, "", False, "", "", "", "", False, "", "", "")
        Else
            ' For a stored row, AnoTurma comes from that row, so the value computed above is used
            ' only for a new DTO.
            Return New DTOConsultas.DTORenovacaoMatricula9(RM.Pk_RenovacaoMatricula9, pkMatricula, anoLectivo, RM.AnoTurma, RM.Transita, RM.Fk_EncarregadoEducacao, RM.TipoEE, RM.NomeEE, RM.Morada, RM.IDCodigoPostal, RM.Telefone, RM.Telemovel, RM.IdTipoIdentificacao, RM.NumIdentificacao, RM.DataNascimento, RM.Sexo, RM.EMRStatus, RM.EMRDesc, RM.Id_Curso, RM.Le, RM.Disc1, RM.Disc2, RM.Disc3, RM.MudarEscola, RM.MudarEscola1, RM.MudarEscola2, RM.MudarEscola3, RM.MudarEscola4, RM.CreatedOn, RM.ModifiedOn, RM.MudarEscola5, RM.TemIrmaosNasEscolasPretendidas, RM.NomeEscolaIrmaoFrequenta, RM.NomeIrmao, RM.AnoEscolaridadeIrmao, RM.IdadeIrmao, RM.MoralNaEscolaPretendida, RM.NomeMoralNaEscolaPretendida, RM.CursoPretendido, RM.Observacoes)
        End If
    End Function

    ''' <summary>
    ''' Loads every configured offering row and keeps the distinct course ids, with no filter by
    ''' school or year.
    ''' </summary>
    Function GetCursosConfigurados() As List(Of Integer)
        Dim lres As New List(Of Integer)
        Return New INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscolaCollection().Load.Distinct(Of Integer)(INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Fk_Curso).ToList()
    End Function

    ''' <summary>
    ''' Returns two dictionaries for one course and year. Index 0 holds subjects of types 2 and 9,
    ''' and index 1 holds types 4 and 13. Rows of other types are dropped. Keys are "subject#group",
    ''' so subject 12 in group 25 gives "12#25", with the name plus " - L.E. I" as the value. Add
    ''' throws if the same subject and group pair appears twice in one list.
    ''' </summary>
    Function GetLIstaDisciplinas(pk_curso As Integer, anolectivo As Integer) As List(Of Dictionary(Of String, String))
        Dim LRES As New List(Of Dictionary(Of String, String))
        Dim lost As List(Of DALDTOs.DTODisciplinasDisponiveisCursoSecundario) = DaListaDisciplinasDisponiveis(pk_curso, anolectivo)
        Dim LOD As New Dictionary(Of String, String)
        Dim LOE As New Dictionary(Of String, String)
        Dim infoTipos = GetInfoTodosTipos()
        For Each item In lost

            Dim key As String = ""
            Dim value As String = ""
            If {2, 9}.Contains(item.Tipo) Then ' disciplina oblg|facultativo
                value = AdicionaNivelLinguaEstrangeiraSeTiver(item.Fk_GrupoOpcaoDisciplinar, item.NomeExtenso)
                key = item.Fk_Disciplina & "#" & item.Fk_GrupoOpcaoDisciplinar
                LOD.Add(key, value)

            ElseIf item.Tipo = 4 Or item.Tipo = 13 Then 'Disciplinas de opção|Escolhida 12º ano ad 12
                value = AdicionaNivelLinguaEstrangeiraSeTiver(item.Fk_GrupoOpcaoDisciplinar, item.NomeExtenso)
                key = item.Fk_Disciplina & "#" & item.Fk_GrupoOpcaoDisciplinar
                LOE.Add(key, value)

            End If
        Next
        LRES.Add(LOD)
        LRES.Add(LOE)
        Return LRES
    End Function

    ''' <summary>
    ''' Appends a suffix chosen by the option group: 25 gives " - L.E. I", 26 gives " - L.E. II" and
    ''' 43 gives " - L.E. III". Any other group returns the name unchanged.
    ''' </summary>
    Private Function AdicionaNivelLinguaEstrangeiraSeTiver(fkgrupoOD As Integer, nomeextenso As String) As String
        Select Case fkgrupoOD
            Case 25
                Return nomeextenso & " - L.E. I"
            Case 26
                Return nomeextenso & " - L.E. II"
            Case 43
                Return nomeextenso & " - L.E. III"
            Case Else
                Return nomeextenso
        End Select

    End Function

    ''' <summary>
    ''' Joins the offerings to Disciplina for the extended name, keeping rows for the course and
    ''' year that have Uso10Ano set. Null ids become 0 in the DTOs.
    ''' </summary>
    Private Function DaListaDisciplinasDisponiveis(pkcurso As Integer, anolectivo As Integer) As List(Of DALDTOs.DTODisciplinasDisponiveisCursoSecundario)
        Dim res As List(Of DALDTOs.DTODisciplinasDisponiveisCursoSecundario)
        Dim disp As DataTable
        disp = INOVARDAL.DALENSINOBASICO.DB.Select(INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Fk_Disciplina, INOVARDAL.DALENSINOBASICO.Disciplina.Columns.NomeExtenso, INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Fk_GrupoOpcaoDisciplinar, INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Fk_TipoDisciplina).From(INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Schema).InnerJoin(INOVARDAL.DALENSINOBASICO.Disciplina.Pk_DisciplinaColumn, INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Fk_DisciplinaColumn).Where(INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Fk_Curso).IsEqualTo(pkcurso).And(INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.AnoLectivo).IsEqualTo(anolectivo).And(INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Uso10Ano).IsEqualTo(True).ExecuteDataSet().Tables(0)
        res = New List(Of DALDTOs.DTODisciplinasDisponiveisCursoSecundario)
        For Each dr As DataRow In disp.Rows
            res.Add(New DALDTOs.DTODisciplinasDisponiveisCursoSecundario(pkcurso, DataRows.Try(Of Integer)(dr, INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Fk_Disciplina, 0), DataRows.Try(Of String)(dr, INOVARDAL.DALENSINOBASICO.Disciplina.Columns.NomeExtenso), DataRows.Try(Of Integer)(dr, INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Fk_GrupoOpcaoDisciplinar, 0), DataRows.Try(Of Integer)(dr, INOVARDAL.DALENSINOBASICO.DisciplinasSecundarioOfertaEscola.Columns.Fk_TipoDisciplina, 0)))
        Next
        Return res
    End Function

    ''' <summary>
    ''' Builds a map from subject type id to designation. Add throws if the table returns a
    ''' duplicate id.
    ''' </summary>
    Private Function GetInfoTodosTipos() As Dictionary(Of Integer, String)
        Dim lres As Dictionary(Of Integer, String) = New Dictionary(Of Integer, String)

        Dim dt As DataTable = INOVARDAL.DALENSINOBASICO.DB.Select(INOVARDAL.DALENSINOBASICO.TipoDisciplinaSecundario.Columns.Pk_TipoDisciplina, INOVARDAL.DALENSINOBASICO.TipoDisciplinaSecundario.Columns.Designacao).From(INOVARDAL.DALENSINOBASICO.TipoDisciplinaSecundario.Schema).ExecuteDataSet.Tables(0)
        For Each dr As DataRow In dt.Rows
            lres.Add(DataRows.Try(Of Integer)(dr, INOVARDAL.DALENSINOBASICO.TipoDisciplinaSecundario.Columns.Pk_TipoDisciplina, 0), DataRows.Try(Of String)(dr, INOVARDAL.DALENSINOBASICO.TipoDisciplinaSecundario.Columns.Designacao))
        Next
        Return lres
    End Function

    ''' <summary>
    ''' Copies the DTO onto a record built from RM.PK_Renovacao, so the key held in the DTO decides
    ''' which row is saved. For the guardian, only the foreign key is copied; name, address and
    ''' contact fields of the DTO are not written here.
    ''' </summary>
    Function SaveDadosRenovacaoMatricula(RM As DTOConsultas.DTORenovacaoMatricula9, idescola As Integer, pkmatricula As Integer, userAndIP As String) As Integer
        Dim rm9 As New INOVARDAL.DALENSINOBASICO.RenovacaoMatricula9ano(RM.PK_Renovacao)

        rm9.Transita = RM.Transita
        ' The matricula and school come from the parameters, not from the DTO, while the school
        ' year is taken from the DTO.
        rm9.Fk_Matricula = pkmatricula
        rm9.IDEscola = idescola
        rm9.AnoLectivo = RM.AnoLectivo
        rm9.AnoTurma = RM.AnoTurma
        rm9.Fk_EncarregadoEducacao = RM.FK_EncarregadoEducacao
        rm9.EMRStatus = RM.EMR
        rm9.EMRDesc = RM.EMRDesc
        rm9.Id_Curso = RM.FK_Curso
        rm9.Le = RM.LE

        rm9.Disc1 = RM.Disc1
        rm9.Disc2 = RM.Disc2
        rm9.Disc3 = RM.Disc3

        rm9.MudarEscola = RM.MudarEscola
        rm9.MudarEscola1 = RM.MudarEscola1
        rm9.MudarEscola2 = RM.MudarEscola2
        rm9.MudarEscola3 = RM.MudarEscola3
        rm9.MudarEscola4 = RM.MudarEscola4
        rm9.MudarEscola5 = RM.MudarEscola5
        rm9.Observacoes = RM.Obs
        rm9.TemIrmaosNasEscolasPretendidas = RM.TemIrmaosNaEscola
        rm9.NomeEscolaIrmaoFrequenta = RM.EscolaIrmao
        rm9.NomeIrmao = RM.NomeIrmao
        rm9.AnoEscolaridadeIrmao = RM.AnoEscolaridadeIrmao
        rm9.IdadeIrmao = RM.IdadeIrmao
        rm9.CursoPretendido = RM.MudarEscola_CursoPretendido
        rm9.MoralNaEscolaPretendida = RM.MudarEscola_Moral
        rm9.NomeMoralNaEscolaPretendida = RM.MudarEscola_MoralNome
        ' The user and IP string is passed to Save. The key is read afterwards, so a newly
        ' inserted row returns its new key.
        rm9.Save(userAndIP)

        Return rm9.Pk_RenovacaoMatricula9
    End Function

    ''' <summary>
    ''' Reloads the renewal by key and returns its dates in a fixed order: index 0 is CreatedOn and
    ''' index 1 is ModifiedOn.
    ''' </summary>
    Function GetNovaDataAlteracao(pkrenovacao As Integer) As List(Of DateTime)
        Dim rm9 As New InovarDal.DALENSINOBASICO.RenovacaoMatricula9ano(pkrenovacao)

        Return New DateTime() {rm9.CreatedOn, rm9.ModifiedOn}.ToList
    End Function

    ''' <summary>
    ''' Loads the renewal by matricula alone, with no school or year filter. It rebuilds the full
    ''' DTO from it. A stored TipoEE of 0 is replaced by parentesco, so a stored 0 with parentesco 2
    ''' gives 2, while a stored 1 stays 1.
    ''' </summary>
    Function GetDadosEncEduParaRenovacao(ByVal matriculaId As Integer, ByVal parentesco As Integer) As DTOConsultas.DTORenovacaoMatricula9
        Dim objrm1Ano As New InovarDal.DALENSINOBASICO.RenovacaoMatricula9ano(InovarDal.DALENSINOBASICO.RenovacaoMatricula9ano.Columns.Fk_Matricula, matriculaId)

        Return New DTOConsultas.DTORenovacaoMatricula9(objrm1Ano.Pk_RenovacaoMatricula9, matriculaId, objrm1Ano.AnoLectivo, objrm1Ano.AnoTurma, objrm1Ano.Transita, objrm1Ano.Fk_EncarregadoEducacao, If(objrm1Ano.TipoEE = 0, parentesco, objrm1Ano.TipoEE), objrm1Ano.NomeEE, objrm1Ano.Morada, objrm1Ano.IDCodigoPostal, objrm1Ano.Telefone, objrm1Ano.Telemovel, objrm1Ano.IdTipoIdentificacao, objrm1Ano.NumIdentificacao, objrm1Ano.DataNascimento, objrm1Ano.Sexo, objrm1Ano.EMRStatus, objrm1Ano.EMRDesc, objrm1Ano.Id_Curso, objrm1Ano.Le, objrm1Ano.Disc1, objrm1Ano.Disc2, objrm1Ano.Disc3, objrm1Ano.MudarEscola, objrm1Ano.MudarEscola1, objrm1Ano.MudarEscola2, objrm1Ano.MudarEscola3, objrm1Ano.MudarEscola4, objrm1Ano.CreatedOn, objrm1Ano.ModifiedOn, objrm1Ano.MudarEscola5, objrm1Ano.TemIrmaosNasEscolasPretendidas, objrm1Ano.NomeEscolaIrmaoFrequenta, objrm1Ano.NomeIrmao, objrm1Ano.AnoEscolaridadeIrmao, objrm1Ano.IdadeIrmao, objrm1Ano.MoralNaEscolaPretendida, objrm1Ano.NomeMoralNaEscolaPretendida, objrm1Ano.CursoPretendido, objrm1Ano.Observacoes)
    End Function
End Class
End Namespace
