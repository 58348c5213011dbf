' Loads, assembles and saves a student's enrolment renewal for the 12th year, together with the
' subjects chosen for it. Reads come first: GetValoresGeraisDTO returns the saved renewal row or a
' default DTO, GeTNomeEE fills the guardian fields on that DTO, and the subject methods build the
' lists the student already holds and the subjects on offer. Offered subjects are keyed by strings
' of the form "disciplina#grupo#tipo". The same format is parsed back by the string-based
' SaveDadosRenovacaoMatricula and reused as the key in DaCargaHorariaDisciplina12Ano. Both save
' overloads write the renewal row first, because its primary key is needed for the subject lines
' that follow. The only instance state is the ldisc field, which GetLIstaDisciplinas overwrites on
' each call.
Imports InovarDal
Imports MilaLia.Core
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Collections
Imports InovarDal.DALENSINOBASICO


Namespace Consulta
    Public Class RenovaMatricula12anoService
        ''' <summary>
        ''' Only GetLIstaDisciplinas assigns or reads this field; each call replaces it.
        ''' OrdenaDisciplinas and DaCargaHorariaDisciplina12Ano declare a parameter with the same
        ''' name, which hides this field inside them.
        ''' </summary>
        Dim ldisc As New List(Of DALDTOs.DTODisciplinasDisponiveisCursoSecundario)

#Region "INICIALIZACAO DA RENOVACAO MATRICULA"

        ''' <summary>
        ''' Returns the start and end of the enrolment window for one curricular year as strings. An
        ''' fkano of 15 looks up the "11º" window, and any other value looks up "12º". A DBNull
        ''' start or end becomes "". If several rows match, each one overwrites the pair, so the
        ''' last row wins. If no row matches, the default KeyValuePair comes back, with Nothing as
        ''' both key and value.
        ''' </summary>
        Public Function GetDataInicioFIm(ByVal fkano As Integer) As KeyValuePair(Of String, String)
            Dim retorno As New KeyValuePair(Of String, String)
            Dim anoT As String
            If fkano = 15 Then
                anoT = "11º"
            Else
                anoT = "12º"
            End If
            Dim dt As DataTable = DB.Select(EpocasMatriculaElectronica.Columns.DataInicio, EpocasMatriculaElectronica.Columns.DataFim).From(EpocasMatriculaElectronica.Schema).Where(EpocasMatriculaElectronica.Columns.AnoCurricular).IsEqualTo(anoT).ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dt.Rows
                Dim ini As String
                If dr(EpocasMatriculaElectronica.Columns.DataInicio) Is DBNull.Value Then
                    ini = ""
                Else
                    ini = CStr(dr(EpocasMatriculaElectronica.Columns.DataInicio))
                End If
                Dim fim As String
                If dr(EpocasMatriculaElectronica.Columns.DataFim) Is DBNull.Value Then
                    fim = ""
                Else
                    fim = CStr(dr(EpocasMatriculaElectronica.Columns.DataFim))
                End If
                retorno = New KeyValuePair(Of String, String)(ini, fim)
            Next
            Return retorno
        End Function


        ''' <summary>
        ''' Builds an id-to-name map of kinship types from the Parentesco_Misi table. Ids are read
        ''' with 0 as the fallback argument. Assigning through Item means a repeated id keeps the
        ''' name from the later row instead of throwing.
        ''' </summary>
        Public Function GetListaTiposEncEd() As Dictionary(Of Integer, String)
            Dim dicTipo As New Dictionary(Of Integer, String)
            Dim ds As DataSet = GalmelioDal.DALMISI.DB.Select(GalmelioDal.DALMISI.Parentesco_Misi.Columns.Id, GalmelioDal.DALMISI.Parentesco_Misi.Columns.Parentesco).From(GalmelioDal.DALMISI.Parentesco_Misi.Schema).ExecuteDataSet
            For Each dr As DataRow In ds.Tables(0).Rows
                Dim id As Integer = DataRows.Try(dr, GalmelioDal.DALMISI.Parentesco_Misi.Columns.Id, 0)
                Dim desig As String = DataRows.Try(dr, GalmelioDal.DALMISI.Parentesco_Misi.Columns.Parentesco)
                dicTipo.Item(id) = desig
            Next
            Return dicTipo
        End Function

        ''' <summary>
        ''' Fills the guardian fields of RM in place, and idtipo chooses the source. With 0, the
        ''' guardian linked to the enrolment is used. With 1, the father's name and mobile from the
        ''' student's identity record are used. With 2, the mother's are used. Any other value
        ''' blanks the fields. Only case 0 sets RM.FK_EncarregadoEducacao, and it does so even when
        ''' no guardian row is found. Cases 1 and 2 leave that foreign key as it was.
        ''' </summary>
        Public Sub GeTNomeEE(ByVal pkmatricula As Integer, ByVal pkAluno As Integer, ByVal idtipo As Integer, ByVal idescola As Integer, ByRef RM As DTOConsultas.DTORenovacaoMatricula12, ByVal anoLectivo As Integer)
            Select Case idtipo
                Case 0
                    ' Reads the guardian key stored on the enrolment row, then loads that
                    ' guardian's contact columns in a second query.
                    Dim idEE As Integer = DB.Select(Matricula.Columns.Fk_EncarregadoEducacao).From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkmatricula).ExecuteSingle(Of Matricula)().Fk_EncarregadoEducacao
                    Dim ee As DALIDENT.EncarregadoEducacao = DALIDENT.DB.Select(DALIDENT.EncarregadoEducacao.Columns.Nome, DALIDENT.EncarregadoEducacao.Columns.Residencia, DALIDENT.EncarregadoEducacao.Columns.Fk_CodigoPostal, DALIDENT.EncarregadoEducacao.Columns.Telefone, DALIDENT.EncarregadoEducacao.Columns.Telemovel, DALIDENT.EncarregadoEducacao.Columns.Tipo).From(DALIDENT.EncarregadoEducacao.Schema).Where(DALIDENT.EncarregadoEducacao.Columns.Pk_EncarregadoEducacao).IsEqualTo(idEE).ExecuteSingle(Of DALIDENT.EncarregadoEducacao)()
                    RM.FK_EncarregadoEducacao = idEE
                    ' When no guardian record exists, the fields are blanked the same way as in
                    ' the Case Else branch. The foreign key was already copied above, so it stays
                    ' set.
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
                    RM.TipoEE = ee.Tipo
                    ' Only a Nothing landline falls back to the mobile number. An empty-string
                    ' landline is kept as it is.
                    If ee.Telefone IsNot Nothing Then
                        RM.Telefone = ee.Telefone
                    Else
                        RM.Telefone = ee.Telemovel
                    End If
                Case 1
                    Dim aluno As DALIDENT.IdentAluno = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Pai, DALIDENT.IdentAluno.Columns.Residencia, DALIDENT.IdentAluno.Columns.Telemovel_Pai, DALIDENT.IdentAluno.Columns.Id_Codigo_Postal).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(pkAluno).ExecuteSingle(Of DALIDENT.IdentAluno)()
                    RM.NomeEE = aluno.Pai
                    RM.Morada = aluno.Residencia
                    RM.Telefone = aluno.Telemovel_Pai
                    ' A missing postal code id becomes 0, matching what the blank branches store.
                    RM.IDCodigoPostal = If(aluno.Id_Codigo_PostalHasValue = True, aluno.Id_Codigo_Postal, 0)
                    RM.TipoEE = idtipo
                Case 2
                    Dim aluno As DALIDENT.IdentAluno = DALIDENT.DB.Select(DALIDENT.IdentAluno.Columns.Mae, DALIDENT.IdentAluno.Columns.Residencia, DALIDENT.IdentAluno.Columns.Telemovel_Mae, DALIDENT.IdentAluno.Columns.Id_Codigo_Postal).From(DALIDENT.IdentAluno.Schema).Where(DALIDENT.IdentAluno.Columns.Pk_IdentAluno).IsEqualTo(pkAluno).ExecuteSingle(Of DALIDENT.IdentAluno)()
                    RM.NomeEE = aluno.Mae
                    RM.Morada = aluno.Residencia
                    RM.Telefone = aluno.Telemovel_Mae
                    RM.IDCodigoPostal = If(aluno.Id_Codigo_PostalHasValue = True, aluno.Id_Codigo_Postal, 0)
                    RM.TipoEE = idtipo
                Case Else
                    RM.TipoEE = idtipo
                    RM.Telefone = ""
                    RM.NomeEE = ""
                    RM.Morada = ""
                    RM.IDCodigoPostal = 0
            End Select
        End Sub


        ''' <summary>
        ''' Returns the renewal DTO for one enrolment, school and school year. When no renewal row
        ''' has been saved yet, the DTO is filled with defaults. When a row exists, the DTO mirrors
        ''' it column by column.
        ''' </summary>
        Public Function GetValoresGeraisDTO(ByVal pkMatricula As Integer, ByVal idEscola As Integer, ByVal anoLectivo As Integer, ByVal pkturma As Integer, ByVal idaluno As Integer) As DTOConsultas.DTORenovacaoMatricula12
            Dim tabela As RenovacaoMatricula12ano = DB.Select().From(RenovacaoMatricula12ano.Schema).
                                                Where(RenovacaoMatricula12ano.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                                                And(RenovacaoMatricula12ano.Columns.IDEscola).IsEqualTo(idEscola).
                                                And(RenovacaoMatricula12ano.Columns.AnoLectivo).IsEqualTo(anoLectivo).
                                                ExecuteSingle(Of RenovacaoMatricula12ano)()
            Dim matricula As New Matricula(pkMatricula)
            ' The enrolment's Fk_Nivel is resolved to a school-year name record. Its Designacao is
            ' converted with CInt, so it must hold a numeric text, or CInt throws
            ' InvalidCastException.
            Dim ano As New DALIDENT.NomeAnoEscolar(matricula.Fk_Nivel)
            Dim anoT As Integer = CInt(ano.Designacao)
            ' The date 1900-01-01 fills every date slot of the default DTO: birth date, created on
            ' and modified on.
            Dim d As New Date(1900, 01, 01)

            If tabela Is Nothing Then
                Dim idcurso As Integer = GetIdCursoHabilitacaoActiva(idaluno)
                ' The default DTO has primary key 0, status NaoEscolheu and MudarCurso False. Its
                ' course comes from the student's active qualification, and "0" goes in the LE and
                ' Disc1–Disc3 slots. Every other text is "".
                Return New DTOConsultas.DTORenovacaoMatricula12(0, pkMatricula, anoLectivo, anoT, False, 0, 0, "", "", 0, "", "", 0, "", d, "", EMRStatus.NaoEscolheu, "", False, idcurso, "0", "0", "0", "0", False, "", "", "", "", d, d, "", False, "", "", "", "", False, "", "", "")
            Else
                ' The column order here must match the DTO constructor exactly.
                ' GetDadosEncEduParaRenovacao passes the same sequence, so a change to the
                ' constructor has to be made in both places.
                Return New DTOConsultas.DTORenovacaoMatricula12(tabela.Pk_RenovacaoMatricula12, pkMatricula, anoLectivo, tabela.AnoTurma, tabela.Transita, tabela.Fk_EncarregadoEducacao, tabela.TipoEE, tabela.NomeEE, tabela.Morada, tabela.IDCodigoPostal, tabela.Telefone, tabela.Telemovel, tabela.IdTipoIdentificacao, tabela.NumIdentificacao, tabela.DataNascimento, tabela.Sexo, CType(tabela.EMRStatus, EMRStatus), tabela.EMRDesc, tabela.MudarCurso, tabela.Id_Curso, tabela.Le, tabela.Disc1, tabela.Disc2, tabela.Disc3, tabela.MudarEscola, tabela.MudarEscola1, tabela.MudarEscola2, tabela.MudarEscola3, tabela.MudarEscola4, tabela.CreatedOn, tabela.ModifiedOn, tabela.MudarEscola5, tabela.TemIrmaosNasEscolasPretendidas, tabela.NomeEscolaIrmaoFrequenta, tabela.NomeIrmao, tabela.AnoEscolaridadeIrmao, tabela.IdadeIrmao, tabela.MoralNaEscolaPretendida, tabela.NomeMoralNaEscolaPretendida, tabela.CursoPretendido, tabela.Observacoes)
            End If
        End Function

        ''' <summary>
        ''' Works in two steps. First it takes the internal course code from the student's active
        ''' secondary qualification, meaning Activo is non-zero. Then it finds a Pk_Curso with that
        ''' Codigo_Interno. The inner join means only courses that appear in
        ''' DisciplinasSecundarioOfertaEscola can be returned.
        ''' </summary>
        Private Function GetIdCursoHabilitacaoActiva(ByVal idaluno As Integer) As Integer
            Dim codigoInter As Integer = DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundario.Columns.CodigoInternoCurso).From(DALIDENT.HabilitacoesSecundario.Schema).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(idaluno).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteScalar(Of Integer)()
            Return DB.Select(Curso.Columns.Pk_Curso).From(Curso.Schema).InnerJoin(DisciplinasSecundarioOfertaEscola.Fk_CursoColumn, Curso.Pk_CursoColumn).Where(Curso.Columns.Codigo_Interno).IsEqualTo(codigoInter).ExecuteScalar(Of Integer)()
        End Function


        ''' <summary>
        ''' Reads back the subject lines already saved for a renewal, with each subject's full name.
        ''' The curriculum matrix key is always 0 and the three grade strings are always empty. In
        ''' OrdenaDisciplinas these entries match no matrix row, so they end up in the unsorted
        ''' tail.
        ''' </summary>
        Public Function GetDisciplinasRenovacaoMatricula(ByVal pkrenovacao As Integer) As List(Of DALDTOs.DTODisciplinaAlunoPossui)
            Dim dt As DataTable = DB.Select(PreMatriculasDisciplinas12ano.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso, PreMatriculasDisciplinas12ano.Columns.Fk_GrupoOpcaoDisciplinar, PreMatriculasDisciplinas12ano.Columns.Fk_TipoDisciplina, PreMatriculasDisciplinas12ano.Columns.AnoEscolarMatriculaDisciplina).From(PreMatriculasDisciplinas12ano.Schema).InnerJoin(Disciplina.Pk_DisciplinaColumn, PreMatriculasDisciplinas12ano.Fk_DisciplinaColumn).Where(PreMatriculasDisciplinas12ano.Columns.Fk_RenovacaoMatricula).IsEqualTo(pkrenovacao).ExecuteDataSet.Tables(0)
            Dim llista As New List(Of DALDTOs.DTODisciplinaAlunoPossui)
            For Each dr As DataRow In dt.Rows
                Dim pkDisc As Integer = DataRows.Try(dr, PreMatriculasDisciplinas12ano.Columns.Fk_Disciplina, 0)
                Dim name As String = DataRows.Try(dr, Disciplina.Columns.NomeExtenso)
                Dim pkMac As Integer = 0
                Dim gl As Integer = DataRows.Try(dr, PreMatriculasDisciplinas12ano.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim ftipo As Integer = DataRows.Try(dr, PreMatriculasDisciplinas12ano.Columns.Fk_TipoDisciplina, 0)
                Dim anoMa As Integer = DataRows.Try(dr, PreMatriculasDisciplinas12ano.Columns.AnoEscolarMatriculaDisciplina, 0)
                ' AnoEscolarMatriculaDisciplina comes straight from the saved line, so it is the
                ' 11 or 12 chosen by the save methods.
                llista.Add(New DALDTOs.DTODisciplinaAlunoPossui(pkDisc, name, pkMac, gl, ftipo, anoMa, "", "", ""))
            Next
            Return llista
        End Function

        ''' <summary>
        ''' Returns the disciplina, group and type of every subject grade in the student's active
        ''' secondary qualifications, with the 10th-, 11th- and 12th-year grades.
        ''' GetDisciplinasQueAlunoPossui uses it for its first pass.
        ''' </summary>
        Private Function DaHabilitacoesAluno(ByVal fkaluno As Integer) As DataTable
            Return DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar, DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota10Ano, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota11Ano, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota12Ano).From(DALIDENT.HabilitacoesSecundario.Schema).InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn).Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(fkaluno).And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0).ExecuteDataSet.Tables(0)
        End Function

        ''' <summary>
        ''' Maps a subject, option group and course to the matching curriculum matrix key. The
        ''' lookup needs all three values to match.
        ''' </summary>
        Private Function DaPkMatrizCurricular(ByVal pkdisc As Integer, ByVal pkgrupood As Integer, ByVal pkcurso As Integer) As Integer
            Return DB.Select(DALENSINOBASICO.MatrizCurricular.Columns.Pk_MatrizCurricular).From(DALENSINOBASICO.MatrizCurricular.Schema).Where(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkdisc).And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(pkgrupood).And(DALENSINOBASICO.MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkcurso).ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' Combines two sources into one list of the subjects the student holds. First come the
        ''' grades brought in through active qualifications, with their matrix key looked up under
        ''' fkcurso. Then come the subjects on the current enrolment lines that are not already in
        ''' the list. Every entry is labelled "Name (Type)". For example, name "X" with type
        ''' designation "Y" gives "X (Y)", and a type id missing from the map gives "X ()". Every
        ''' entry is created with 10 as its year value.
        ''' </summary>
        Public Function GetDisciplinasQueAlunoPossui(ByVal pkMatricula As Integer, ByVal fkaluno As Integer, ByVal fkcurso As Integer) As List(Of DALDTOs.DTODisciplinaAlunoPossui)
            Dim llist As New List(Of DALDTOs.DTODisciplinaAlunoPossui)
            'tem de ir as notas que o aluno trouxe para a renovacao
            Dim dt As DataTable = DaHabilitacoesAluno(fkaluno)
            ' The type designations are loaded once here and shared by both passes, so the table
            ' is not queried for every row.
            Dim dictTipos As Dictionary(Of Integer, String) = GetInfoTodosTipos()

            For Each dr As DataRow In dt.Rows
                Dim pkMac As Integer
                Dim pkdisc As Integer = DataRows.Try(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, 0)
                Dim fkGrupoOpcaoDisciplinar As Integer = DataRows.Try(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim fkTipoDisciplina As Integer = DataRows.Try(dr, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)
                Dim pkDisc12 As Integer = DataRows.Try(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina, 0)
                Dim tiposdesig As String = If(dictTipos.ContainsKey(fkTipoDisciplina), dictTipos(fkTipoDisciplina), "")
                ' The subject name comes from loading a Disciplina entity for each row, because
                ' DaHabilitacoesAluno does not return the name.
                Dim disdesig As String = CStr(New Disciplina(pkDisc12).NomeExtenso) + " (" + tiposdesig + ")"

                ' The matrix key is resolved against the course passed in, not against the course
                ' the qualification came from. If fkcurso has no row for this subject and group,
                ' the entry keeps whatever DaPkMatrizCurricular returns for no match.
                pkMac = DaPkMatrizCurricular(pkdisc, fkGrupoOpcaoDisciplinar, fkcurso)
                Dim nota10 As String = DataRows.Try(Of String)(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota10Ano, "")
                Dim nota11 As String = DataRows.Try(Of String)(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota11Ano, "")
                Dim nota12 As String = DataRows.Try(Of String)(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota12Ano, "")
                ' Entries from qualifications carry the three grades as strings, with "" when a
                ' grade is absent. The second pass adds entries with empty grades.
                llist.Add(New DALDTOs.DTODisciplinaAlunoPossui(pkDisc12, disdesig, pkMac, fkGrupoOpcaoDisciplinar, fkTipoDisciplina, 10, nota10, nota11, nota12))
            Next

            'disciplinas do aluno obtidas no 12ª 
            Dim dt2 As DataTable = DB.Select("DISTINCT " & Disciplina.Columns.Pk_Disciplina, Disciplina.Columns.NomeExtenso, MatrizCurricular.Columns.Pk_MatrizCurricular, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).
                From(Disciplina.Schema).
                InnerJoin(MatrizCurricular.Fk_DisciplinaColumn, Disciplina.Pk_DisciplinaColumn).
                 InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).
                InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).
                InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).
                Where(LinhaMatricula.Columns.Fk_Matricula).IsEqualTo(pkMatricula).
                And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotEqualTo(5).
                And(LinhaMatricula.Columns.Fk_SituacaoMatricula).IsNotNull.
                ExecuteDataSet.Tables(0)

            ' UnNullify is applied to the second query's table before reading, so the rows below
            ' are read after that normalisation.
            DataTables.UnNullify(dt2)

            ' The second pass covers subjects on enrolment lines whose Fk_SituacaoMatricula is set
            ' and is not 5. The enrolment lines are joined through the offer and the matrix to the
            ' type correspondence, and DISTINCT limits the duplicates produced by those joins.
            For Each dr As DataRow In dt2.Rows
                Dim pkDisc As Integer = DataRows.Try(dr, Disciplina.Columns.Pk_Disciplina, 0)
                Dim fkGrupoOpcaoDisciplinar As Integer = DataRows.Try(dr, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim fkTipoDisciplina As Integer = DataRows.Try(dr, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

                ' A subject already listed from qualifications with the same subject, group and
                ' type is skipped, so its grades are kept. This check only guards the second pass;
                ' duplicates within the first pass are all kept.
                Dim DTODA As DALDTOs.DTODisciplinaAlunoPossui = llist.Find(Function(x) x.Pk_Disciplina = pkDisc And x.fkGrupoOpcaoDisciplinar = fkGrupoOpcaoDisciplinar And x.fkTipoDisciplina = fkTipoDisciplina)
                If DTODA IsNot Nothing Then
                    Continue For
                End If
                Dim tiposdesig As String = If(dictTipos.ContainsKey(fkTipoDisciplina), dictTipos(fkTipoDisciplina), "")
                Dim disdesig As String = DataRows.Try(Of String)(dr, Disciplina.Columns.NomeExtenso, "") + " (" + tiposdesig + ")"
                ' Here the matrix key comes directly from the enrolment's own matrix row, not from
                ' a lookup against fkcurso.
                llist.Add(New DALDTOs.DTODisciplinaAlunoPossui(pkDisc, disdesig, DataRows.Try(dr, MatrizCurricular.Columns.Pk_MatrizCurricular, 0), fkGrupoOpcaoDisciplinar, fkTipoDisciplina, 10, "", "", ""))
            Next
            Return llist
        End Function


        ''' <summary>
        ''' Returns the NotaCF grade for one subject on one enrolment. It joins the secondary grade
        ''' row through the grade line, enrolment line, shift offer and curriculum offer to the
        ''' matrix, so it can filter by the matrix's subject.
        ''' </summary>
        Public Function GetNotaFinalDisciplina(ByVal pkdisciplina As Integer, pkmatricula As Integer) As String
            Dim ret As String = DB.Select(LinhaMatriculaNotasSecundario.Columns.NotaCF).From(LinhaMatriculaNotasSecundario.Schema).
                InnerJoin(LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn, LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn).
                InnerJoin(LinhaMatricula.Pk_LinhaMatriculaColumn, LinhaMatriculaNota.Fk_LinhaMatriculaColumn).
                InnerJoin(Matricula.Pk_MatriculaColumn, LinhaMatricula.Fk_MatriculaColumn).
                InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn).
                InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn).
                InnerJoin(MatrizCurricular.Pk_MatrizCurricularColumn, OfertaCurricular.Fk_MatrizCurricularColumn).
                Where(Matricula.Columns.Pk_Matricula).IsEqualTo(pkmatricula).
                And(MatrizCurricular.Columns.Fk_Disciplina).IsEqualTo(pkdisciplina).
                 ExecuteScalar(Of String)
            Return ret
        End Function

#End Region

#Region "INICIALIZACAO RENOVACAO DE PRE MATRICULAS DE ALUNOS QUE TRANSITARAM NO ANO ANTERIOR "


        ''' <summary>
        ''' Finds the course from a class by going back from Turma through Matricula,
        ''' LinhaMatricula, OfertaTurno and OfertaCurricular to MatrizCurricular. It returns the
        ''' single scalar the query yields.
        ''' </summary>
        Public Function GetCursoAnoPassado(ByVal pkturma As Integer) As Integer
            Return DB.Select(DALENSINOBASICO.Curso.Columns.Pk_Curso) _
                                                                .From(DALENSINOBASICO.Curso.Schema) _
                                                                 .InnerJoin(DALENSINOBASICO.MatrizCurricular.Fk_CursoColumn, DALENSINOBASICO.Curso.Pk_CursoColumn) _
                                                                .InnerJoin(DALENSINOBASICO.OfertaCurricular.Fk_MatrizCurricularColumn, DALENSINOBASICO.MatrizCurricular.Pk_MatrizCurricularColumn) _
                                                                .InnerJoin(DALENSINOBASICO.OfertaTurno.Fk_OfertaCurricularColumn, DALENSINOBASICO.OfertaCurricular.Pk_OfertaCurricularColumn) _
                                                                .InnerJoin(DALENSINOBASICO.LinhaMatricula.Fk_OfertaTurnoColumn, DALENSINOBASICO.OfertaTurno.Pk_OfertaTurnoColumn) _
                                                                .InnerJoin(DALENSINOBASICO.Matricula.Pk_MatriculaColumn, DALENSINOBASICO.LinhaMatricula.Fk_MatriculaColumn) _
                                                                .InnerJoin(DALENSINOBASICO.Turma.Pk_TurmaColumn, DALENSINOBASICO.Matricula.Fk_TurmaColumn) _
                                                                .Where(DALENSINOBASICO.Turma.Columns.Pk_Turma) _
                                                                .IsEqualTo(pkturma) _
                                                                .ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' Loads the whole DisciplinasSecundarioOfertaEscola collection into memory. It then
        ''' returns each distinct Fk_Curso found there, across all school years.
        ''' </summary>
        Public Function GetCursosConfigurados() As List(Of Integer)
            Return New DisciplinasSecundarioOfertaEscolaCollection().Load.Distinct(Of Integer)(DisciplinasSecundarioOfertaEscola.Columns.Fk_Curso).ToList
        End Function

        'obtem as notas finais dum aluno para uma disciplina e grupo
        Public Function GetNotasFinais(ByVal pkaluno As Integer, ByVal fk_dis As Integer, ByVal fk_god As Integer, ByVal fk_tipo As Integer) As List(Of Integer)
            Dim util As New GLOBAL_.UtilService
            Dim dtNotas As DataTable = DALIDENT.DB.Select(DALIDENT.HabilitacoesSecundarioNota.Columns.Nota10Ano, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota11Ano, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota12Ano) _
                                                        .From(DALIDENT.HabilitacoesSecundario.Schema) _
                                                        .InnerJoin(DALIDENT.HabilitacoesSecundarioNota.Fk_HabilitacoesSecundarioColumn, DALIDENT.HabilitacoesSecundario.Pk_HabilitacoesSecundarioColumn) _
                                                        .Where(DALIDENT.HabilitacoesSecundario.Columns.Fk_Aluno).IsEqualTo(pkaluno) _
                                                        .And(DALIDENT.HabilitacoesSecundario.Columns.Activo).IsNotEqualTo(0) _
                                                        .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_Disciplina).IsEqualTo(fk_dis) _
                                                        .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(fk_god) _
                                                        .And(DALIDENT.HabilitacoesSecundarioNota.Columns.Fk_TipoDisciplina).IsEqualTo(fk_tipo) _
                                                        .ExecuteDataSet.Tables(0)
            Dim llista As New List(Of Integer)
            For Each dr As DataRow In dtNotas.Rows
                Dim nota10 As Integer = DataRows.Try(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota10Ano, 0)
                Dim nota11 As Integer = DataRows.Try(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota11Ano, 0)
                Dim nota12 As Integer = DataRows.Try(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota12Ano, 0)
                llista.AddRange({DataRows.Try(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota10Ano, 0), DataRows.Try(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota11Ano, 0), DataRows.Try(dr, DALIDENT.HabilitacoesSecundarioNota.Columns.Nota12Ano, 0)})
            Next
            Return llista
        End Function

#End Region

#Region "RENOVACAO MATRICULA SECUNDARIO"

        ''' <summary>
        ''' Reorders a subject list by the Ordem column of the course's curriculum matrix. Entries
        ''' with no matching matrix row follow at the end, in their original order. The list passed
        ''' in is changed: every placed entry is removed from it. For example, with the course order
        ''' B then A, the input {A, X, B} returns {B, A, X}, and the caller's list is left holding
        ''' only X.
        ''' </summary>
        Public Function OrdenaDisciplinas(ByVal pkcurso As Integer, ByVal ldisc As List(Of DALDTOs.DTODisciplinaAlunoPossui)) As List(Of DALDTOs.DTODisciplinaAlunoPossui)
            Dim llista As New List(Of DALDTOs.DTODisciplinaAlunoPossui)
            Dim mat As MatrizCurricularCollection = DB.Select.From(MatrizCurricular.Schema).Where(MatrizCurricular.Columns.Fk_Curso).IsEqualTo(pkcurso).OrderAsc(MatrizCurricular.Columns.Ordem).ExecuteAsCollection(Of MatrizCurricularCollection)()
            For Each ltm As MatrizCurricular In mat
                ' Find takes only the first entry per matrix row. A second entry with the same
                ' pkMatrizCurricular is not placed here and ends up in the tail.
                Dim ldest As DALDTOs.DTODisciplinaAlunoPossui = ldisc.Find(Function(x) x.pkMatrizCurricular = ltm.Pk_MatrizCurricular)
                If ldest Is Nothing Then Continue For
                llista.Add(ldest)
                ldisc.Remove(ldest)
            Next
            If ldisc.Count > 0 Then
                Dim disc As DALDTOs.DTODisciplinaAlunoPossui
                For Each disc In ldisc
                    llista.Add(disc)
                Next

            End If
            Return llista
        End Function

        ''' <summary>
        ''' Builds the selectable-subject map for a course and year. The course-change flag chooses
        ''' the 10th-year offer instead of the 12th-year offer, and the result also replaces the
        ''' ldisc field. Only types 2, 4, 5, 6, 9 and 12 are listed. Each key is
        ''' "disciplina#grupo#tipo". For example, subject 7 in group 25 with type 2 gives key
        ''' "7#25#2" and the label "Name - L.E. I". Dictionary.Add throws if the offer has two rows
        ''' with the same triple.
        ''' </summary>
        Public Function GetLIstaDisciplinas(ByVal pk_curso As Integer, ByVal anolectivo As Integer, ByVal mudarcurso As Boolean) As Dictionary(Of String, String)
            Dim dictdisc As New Dictionary(Of String, String)

            If mudarcurso = True Then
                ldisc = DaListaDisciplinasDisponiveis10ano(pk_curso, anolectivo)
            Else
                ldisc = DaListaDisciplinasDisponiveis(pk_curso, anolectivo)
            End If
            For Each nt As DALDTOs.DTODisciplinasDisponiveisCursoSecundario In ldisc
                Dim txtvalue As String = ""
                If {2, 4, 5, 6, 9, 12}.Contains(nt.Tipo) Then
                    Dim txtdesig As String = nt.NomeExtenso
                    ' Groups 25, 26 and 43 get the suffixes L.E. I, L.E. II and L.E. III on the
                    ' label. The key does not change.
                    Select Case nt.Fk_GrupoOpcaoDisciplinar
                        Case 25
                            txtdesig += " - L.E. I"
                        Case 26
                            txtdesig += " - L.E. II"
                        Case 43
                            txtdesig += " - L.E. III"
                    End Select
                    ' SaveDadosRenovacaoMatricula splits this key on "#" in exactly this order, so
                    ' the two must change together.
                    txtvalue = nt.Fk_Disciplina & "#" & nt.Fk_GrupoOpcaoDisciplinar & "#" & nt.Tipo
                    dictdisc.Add(txtvalue, txtdesig)
                End If
            Next
            Return dictdisc
        End Function

        ''' <summary>
        ''' Lists a course's subjects for one school year where the offer row has Uso12Ano set. Null
        ''' ids and types are read with 0 as the fallback argument.
        ''' </summary>
        Public Function DaListaDisciplinasDisponiveis(ByVal pkcurso As Integer, ByVal anolectivo As Integer) As List(Of DALDTOs.DTODisciplinasDisponiveisCursoSecundario)
            Dim dt As DataTable = DB.Select(DisciplinasSecundarioOfertaEscola.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso, DisciplinasSecundarioOfertaEscola.Columns.Fk_GrupoOpcaoDisciplinar, DisciplinasSecundarioOfertaEscola.Columns.Fk_TipoDisciplina) _
                .From(DisciplinasSecundarioOfertaEscola.Schema) _
                 .InnerJoin(Disciplina.Pk_DisciplinaColumn, DisciplinasSecundarioOfertaEscola.Fk_DisciplinaColumn) _
                 .Where(DisciplinasSecundarioOfertaEscola.Columns.Fk_Curso).IsEqualTo(pkcurso) _
                 .And(DisciplinasSecundarioOfertaEscola.Columns.AnoLectivo).IsEqualTo(anolectivo) _
                .And(DisciplinasSecundarioOfertaEscola.Columns.Uso12Ano).IsEqualTo(True) _
                          .ExecuteDataSet.Tables(0)
            Dim llist As New List(Of DALDTOs.DTODisciplinasDisponiveisCursoSecundario)
            For Each dr As DataRow In dt.Rows
                Dim pkdis As Integer = DataRows.Try(dr, DisciplinasSecundarioOfertaEscola.Columns.Fk_Disciplina, 0)
                Dim name As String = DataRows.Try(dr, Disciplina.Columns.NomeExtenso)
                Dim gl As Integer = DataRows.Try(dr, DisciplinasSecundarioOfertaEscola.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim ftipo As Integer = DataRows.Try(dr, DisciplinasSecundarioOfertaEscola.Columns.Fk_TipoDisciplina, 0)
                llist.Add(New DALDTOs.DTODisciplinasDisponiveisCursoSecundario(pkcurso, pkdis, name, gl, ftipo))
            Next
            Return llist
        End Function

        ''' <summary>
        ''' Same query and mapping as DaListaDisciplinasDisponiveis, except that it filters on
        ''' Uso10Ano instead of Uso12Ano.
        ''' </summary>
        Public Function DaListaDisciplinasDisponiveis10ano(ByVal pkcurso As Integer, ByVal anolectivo As Integer) As List(Of DALDTOs.DTODisciplinasDisponiveisCursoSecundario)
            Dim dt As DataTable = DB.Select(DisciplinasSecundarioOfertaEscola.Columns.Fk_Disciplina, Disciplina.Columns.NomeExtenso, DisciplinasSecundarioOfertaEscola.Columns.Fk_GrupoOpcaoDisciplinar, DisciplinasSecundarioOfertaEscola.Columns.Fk_TipoDisciplina) _
                .From(DisciplinasSecundarioOfertaEscola.Schema) _
                 .InnerJoin(Disciplina.Pk_DisciplinaColumn, DisciplinasSecundarioOfertaEscola.Fk_DisciplinaColumn) _
                 .Where(DisciplinasSecundarioOfertaEscola.Columns.Fk_Curso).IsEqualTo(pkcurso) _
                 .And(DisciplinasSecundarioOfertaEscola.Columns.AnoLectivo).IsEqualTo(anolectivo) _
                .And(DisciplinasSecundarioOfertaEscola.Columns.Uso10Ano).IsEqualTo(True) _
                          .ExecuteDataSet.Tables(0)
            Dim llist As New List(Of DALDTOs.DTODisciplinasDisponiveisCursoSecundario)
            For Each dr As DataRow In dt.Rows
                Dim pkdis As Integer = DataRows.Try(dr, DisciplinasSecundarioOfertaEscola.Columns.Fk_Disciplina, 0)
                Dim name As String = DataRows.Try(dr, Disciplina.Columns.NomeExtenso)
                Dim gl As Integer = DataRows.Try(dr, DisciplinasSecundarioOfertaEscola.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim ftipo As Integer = DataRows.Try(dr, DisciplinasSecundarioOfertaEscola.Columns.Fk_TipoDisciplina, 0)
                llist.Add(New DALDTOs.DTODisciplinasDisponiveisCursoSecundario(pkcurso, pkdis, name, gl, ftipo))
            Next
            Return llist
        End Function

        ''' <summary>
        ''' For each subject in the list, marks whether its matrix row has a positive CargaHoraria
        ''' in the DistribuicaoCurricular rows with Fk_Ano 16. All matrix keys are fetched in one IN
        ''' query and then filtered in memory. Keys use the same "disciplina#grupo#tipo" form as
        ''' GetLIstaDisciplinas, so the result can be indexed with those keys.
        ''' </summary>
        Public Function DaCargaHorariaDisciplina12Ano(ByVal ldisc As List(Of DALDTOs.DTODisciplinaAlunoPossui)) As Dictionary(Of String, Boolean)
            Dim result As New Dictionary(Of String, Boolean)
            Dim ddd = (From x In ldisc Select x.pkMatrizCurricular).Distinct
            Dim dt As DataTable = DB.Select(DistribuicaoCurricular.Columns.CargaHoraria, DistribuicaoCurricular.Columns.Fk_MatrizCurricular) _
                .From(DistribuicaoCurricular.Schema) _
                .Where(DistribuicaoCurricular.Columns.Fk_MatrizCurricular).In(ddd) _
                .And(DistribuicaoCurricular.Columns.Fk_Ano).IsEqualTo(16) _
               .ExecuteDataSet.Tables(0)
            For Each nt As DALDTOs.DTODisciplinaAlunoPossui In ldisc
                Dim ch As Integer
                Dim ch_ As Boolean
                Dim key As String = nt.Pk_Disciplina & "#" & nt.fkGrupoOpcaoDisciplinar & "#" & nt.fkTipoDisciplina
                ' When two entries share a key, the first one decides the value, and the later
                ' ones are skipped so that Add does not throw.
                If result.ContainsKey(key) Then
                    Continue For
                End If
                ' The in-memory filter is built as text such as "Fk_MatrizCurricular = 42". A key
                ' with no row returns an empty array, FirstOrDefault then gives 0, and the subject
                ' is marked False. A DBNull CargaHoraria makes CInt throw.
                Dim arow() As DataRow = dt.Select(DistribuicaoCurricular.Columns.Fk_MatrizCurricular & " = " & nt.pkMatrizCurricular)
                ch = Linq.Enumerable.Select(arow, Function(r) CInt(r(DistribuicaoCurricular.Columns.CargaHoraria))).FirstOrDefault
                ch_ = If(ch > 0, True, False)
                result.Add(key, ch_)
            Next

            Return result
        End Function

        ''' <summary>
        ''' Maps every secondary subject type id to its designation. Add throws if the table returns
        ''' the same id twice.
        ''' </summary>
        Private Function GetInfoTodosTipos() As Dictionary(Of Integer, String)
            Dim retorno As New Dictionary(Of Integer, String)
            Dim dt As DataTable = DB.Select(TipoDisciplinaSecundario.Columns.Pk_TipoDisciplina, TipoDisciplinaSecundario.Columns.Designacao) _
                                                   .From(TipoDisciplinaSecundario.Schema) _
                                                   .ExecuteDataSet.Tables(0)
            For Each dr As DataRow In dt.Rows
                retorno.Add(DataRows.Try(dr, TipoDisciplinaSecundario.Columns.Pk_TipoDisciplina, 0), DataRows.Try(dr, TipoDisciplinaSecundario.Columns.Designacao))
            Next
            Return retorno
        End Function

        ''' <summary>
        ''' Writes the renewal row from the DTO and then, when the course is not changing, replaces
        ''' its subject lines with lDisciplinas. Unlike the string-based overload, it does not
        ''' assign TipoEE, NomeEE, Morada, IDCodigoPostal, Telefone, the identification fields,
        ''' DataNascimento or Sexo. Those columns keep whatever the entity loaded for
        ''' RM.PK_Renovacao holds. It returns the renewal's primary key.
        ''' </summary>
        Public Function SaveDadosRenovacaoMatricula(ByVal RM As DTOConsultas.DTORenovacaoMatricula12, ByVal idescola As Integer, ByVal pkmatricula As Integer, ByVal lDisciplinas As List(Of RenovaMatricula10anoService.DisciplinaSecundario), ByVal userAndIP As String) As Integer
            Dim tabRenovarMatricula As New DALENSINOBASICO.RenovacaoMatricula12ano(RM.PK_Renovacao)
            tabRenovarMatricula.Transita = RM.Transita
            tabRenovarMatricula.Fk_Matricula = pkmatricula
            tabRenovarMatricula.IDEscola = idescola
            tabRenovarMatricula.AnoLectivo = RM.AnoLectivo
            tabRenovarMatricula.AnoTurma = RM.AnoTurma
            tabRenovarMatricula.Fk_EncarregadoEducacao = RM.FK_EncarregadoEducacao
            tabRenovarMatricula.EMRStatus = RM.EMR
            tabRenovarMatricula.EMRDesc = RM.EMRDesc
            tabRenovarMatricula.MudarCurso = RM.MudarCurso
            tabRenovarMatricula.Id_Curso = RM.FK_Curso
            tabRenovarMatricula.Le = RM.LE
            tabRenovarMatricula.Disc1 = RM.Disc1
            tabRenovarMatricula.Disc2 = RM.Disc2
            tabRenovarMatricula.Disc3 = RM.Disc3
            tabRenovarMatricula.MudarEscola = RM.MudarEscola
            tabRenovarMatricula.MudarEscola1 = RM.MudarEscola1
            tabRenovarMatricula.MudarEscola2 = RM.MudarEscola2
            tabRenovarMatricula.MudarEscola3 = RM.MudarEscola3
            tabRenovarMatricula.MudarEscola4 = RM.MudarEscola4
            tabRenovarMatricula.MudarEscola5 = RM.MudarEscola5
            tabRenovarMatricula.TemIrmaosNasEscolasPretendidas = RM.TemIrmaosNaEscola
            tabRenovarMatricula.NomeEscolaIrmaoFrequenta = RM.EscolaIrmao
            tabRenovarMatricula.NomeIrmao = RM.NomeIrmao
            tabRenovarMatricula.AnoEscolaridadeIrmao = RM.AnoEscolaridadeIrmao
            tabRenovarMatricula.IdadeIrmao = RM.IdadeIrmao

            tabRenovarMatricula.CursoPretendido = RM.MudarEscola_CursoPretendido
            tabRenovarMatricula.MoralNaEscolaPretendida = RM.MudarEscola_Moral
            tabRenovarMatricula.NomeMoralNaEscolaPretendida = RM.MudarEscola_MoralNome
            tabRenovarMatricula.Observacoes = RM.Obs

            ' Saving happens before the subject lines, because each line needs
            ' Pk_RenovacaoMatricula12. Left caps the audit text at 50 characters and returns
            ' shorter strings unchanged.
            tabRenovarMatricula.Save(Left(userAndIP, 50))
            ' When MudarCurso is True, the subject lines already stored are neither deleted nor
            ' replaced.
            If RM.MudarCurso = False Then
                ' All existing lines for this renewal are deleted, then the list is inserted
                ' again. The list passed in becomes the full set, and an empty list leaves none.
                DALENSINOBASICO.PreMatriculasDisciplinas12ano.Delete(DALENSINOBASICO.PreMatriculasDisciplinas12ano.Columns.Fk_RenovacaoMatricula, tabRenovarMatricula.Pk_RenovacaoMatricula12)

                For Each disciplina As RenovaMatricula10anoService.DisciplinaSecundario In lDisciplinas

                    Dim Tabdisc As New DALENSINOBASICO.PreMatriculasDisciplinas12ano


                    Tabdisc.Fk_RenovacaoMatricula = tabRenovarMatricula.Pk_RenovacaoMatricula12
                    Tabdisc.Fk_Disciplina = disciplina.idDisciplina
                    Tabdisc.Fk_GrupoOpcaoDisciplinar = disciplina.idGrupo
                    Tabdisc.Fk_TipoDisciplina = disciplina.idTipo
                    ' A failed (reprovado) subject is enrolled in year 12. Otherwise types 5, 6
                    ' and 12 go to year 12 and every other type goes to year 11. For example, a
                    ' passed type 4 gives 11 and a passed type 6 gives 12.
                    Tabdisc.AnoEscolarMatriculaDisciplina = If(disciplina.reprovado = True, 12, If({5, 6, 12}.Contains(disciplina.idTipo), 12, 11))
                    Tabdisc.Save(Left(userAndIP, 50))
                Next
            End If
            Return tabRenovarMatricula.Pk_RenovacaoMatricula12
        End Function

        ''' <summary>
        ''' Like the other overload, but it also writes the guardian, identification, birth date and
        ''' sex fields. The subjects arrive as "disciplina#grupo#tipo" strings, the same keys
        ''' GetLIstaDisciplinas produces. For example, "7#25#2" gives disciplina 7, group 25 and
        ''' type 2.
        ''' </summary>
        Public Function SaveDadosRenovacaoMatricula(ByVal RM As DTOConsultas.DTORenovacaoMatricula12, ByVal idescola As Integer, ByVal pkmatricula As Integer, ByVal newlist As List(Of String), ByVal ddretidas As Dictionary(Of String, Boolean), ByVal userAndIP As String) As Integer
            Dim tabRenovarMatricula As New DALENSINOBASICO.RenovacaoMatricula12ano(RM.PK_Renovacao)
            tabRenovarMatricula.Transita = RM.Transita
            tabRenovarMatricula.Fk_Matricula = pkmatricula
            tabRenovarMatricula.IDEscola = idescola
            tabRenovarMatricula.AnoLectivo = RM.AnoLectivo
            tabRenovarMatricula.AnoTurma = RM.AnoTurma
            tabRenovarMatricula.Fk_EncarregadoEducacao = RM.FK_EncarregadoEducacao
            tabRenovarMatricula.TipoEE = RM.TipoEE
            tabRenovarMatricula.NomeEE = RM.NomeEE
            tabRenovarMatricula.Morada = RM.Morada
            tabRenovarMatricula.IDCodigoPostal = RM.IDCodigoPostal
            tabRenovarMatricula.Telefone = RM.Telefone
            tabRenovarMatricula.IdTipoIdentificacao = RM.IdTipoDoc
            tabRenovarMatricula.NumIdentificacao = RM.NumDoc
            tabRenovarMatricula.DataNascimento = RM.DataNascimento
            tabRenovarMatricula.Sexo = RM.Sexo
            tabRenovarMatricula.EMRStatus = RM.EMR
            tabRenovarMatricula.EMRDesc = RM.EMRDesc
            tabRenovarMatricula.MudarCurso = RM.MudarCurso
            tabRenovarMatricula.Id_Curso = RM.FK_Curso
            tabRenovarMatricula.Le = RM.LE
            tabRenovarMatricula.Disc1 = RM.Disc1
            tabRenovarMatricula.Disc2 = RM.Disc2
            tabRenovarMatricula.Disc3 = RM.Disc3
            tabRenovarMatricula.MudarEscola = RM.MudarEscola
            tabRenovarMatricula.MudarEscola1 = RM.MudarEscola1
            tabRenovarMatricula.MudarEscola2 = RM.MudarEscola2
            tabRenovarMatricula.MudarEscola3 = RM.MudarEscola3
            tabRenovarMatricula.MudarEscola4 = RM.MudarEscola4
            tabRenovarMatricula.MudarEscola5 = RM.MudarEscola5
            tabRenovarMatricula.TemIrmaosNasEscolasPretendidas = RM.TemIrmaosNaEscola
            tabRenovarMatricula.NomeEscolaIrmaoFrequenta = RM.EscolaIrmao
            tabRenovarMatricula.NomeIrmao = RM.NomeIrmao
            tabRenovarMatricula.AnoEscolaridadeIrmao = RM.AnoEscolaridadeIrmao
            tabRenovarMatricula.IdadeIrmao = RM.IdadeIrmao

            tabRenovarMatricula.CursoPretendido = RM.MudarEscola_CursoPretendido
            tabRenovarMatricula.MoralNaEscolaPretendida = RM.MudarEscola_Moral
            tabRenovarMatricula.NomeMoralNaEscolaPretendida = RM.MudarEscola_MoralNome
            tabRenovarMatricula.Observacoes = RM.Obs

            tabRenovarMatricula.Save(Left(userAndIP, 50))
            If RM.MudarCurso = False Then
                DALENSINOBASICO.PreMatriculasDisciplinas12ano.Delete(DALENSINOBASICO.PreMatriculasDisciplinas12ano.Columns.Fk_RenovacaoMatricula, tabRenovarMatricula.Pk_RenovacaoMatricula12)

                For Each newstring As String In newlist
                    ' Each part is converted implicitly from string to Integer. A key with fewer
                    ' than three parts, or a part that is not numeric, throws.
                    Dim pkdisciplina As Integer = Split(newstring, "#")(0)
                    Dim pkgrupood As Integer = Split(newstring, "#")(1)
                    Dim pktipo As Integer = Split(newstring, "#")(2)
                    Dim Tabdisc As New DALENSINOBASICO.PreMatriculasDisciplinas12ano
                    Tabdisc.Fk_RenovacaoMatricula = tabRenovarMatricula.Pk_RenovacaoMatricula12
                    Tabdisc.Fk_Disciplina = pkdisciplina
                    Tabdisc.Fk_GrupoOpcaoDisciplinar = pkgrupood
                    Tabdisc.Fk_TipoDisciplina = pktipo
                    ' ddretidas must contain every string in newlist, because Item throws
                    ' KeyNotFoundException on a missing key. For example, "7#25#2" mapped to False
                    ' gives type 2, which is outside {5, 6, 12}, so the year is 11.
                    Tabdisc.AnoEscolarMatriculaDisciplina = If(ddretidas.Item(newstring) = True, 12, If({5, 6, 12}.Contains(pktipo), 12, 11))
                    Tabdisc.Save(Left(userAndIP, 50))
                Next
            End If
            Return tabRenovarMatricula.Pk_RenovacaoMatricula12
        End Function




        ''' <summary>
        ''' Loads a course by its primary key and returns its internal code, the same code
        ''' GetIdCursoHabilitacaoActiva matches on.
        ''' </summary>
        Public Function GetCodigoInternoCurso(ByVal idcurso As Integer) As Integer
            Dim curso As New DALENSINOBASICO.Curso(DALENSINOBASICO.Curso.Columns.Pk_Curso, idcurso)
            Return curso.Codigo_Interno
        End Function

        ''' <summary>
        ''' Looks up the 10th-year pre-enrolment line, not the 12th-year one, that matches a
        ''' renewal, subject, group and type. It returns the single scalar the query yields.
        ''' </summary>
        Private Function GetLinhaPreMatriculaDisciplina(ByVal idRenovacao As Integer, ByVal fkdisciplina As Integer, ByVal fkgrupoopcaodisciplinar As Integer, ByVal fktipodisciplina As Integer) As Integer
            Return DB.Select(DALENSINOBASICO.PreMatriculasDisciplinas10ano.Columns.Pk_PreMatriculasDisciplinas10ano).From(DALENSINOBASICO.PreMatriculasDisciplinas10ano.Schema).Where(DALENSINOBASICO.PreMatriculasDisciplinas10ano.Columns.Fk_Disciplina).IsEqualTo(fkdisciplina).And(DALENSINOBASICO.PreMatriculasDisciplinas10ano.Columns.Fk_GrupoOpcaoDisciplinar).IsEqualTo(fkgrupoopcaodisciplinar).And(DALENSINOBASICO.PreMatriculasDisciplinas10ano.Columns.Fk_TipoDisciplina).IsEqualTo(fktipodisciplina).And(DALENSINOBASICO.PreMatriculasDisciplinas10ano.Columns.Fk_RenovacaoMatricula).IsEqualTo(idRenovacao).ExecuteScalar(Of Integer)()
        End Function

        ''' <summary>
        ''' Returns a two-item list with the renewal's creation date first and its modification date
        ''' second.
        ''' </summary>
        Public Function GetNovaDataAlteracao(ByVal pkrenovacao As Integer) As List(Of Date)
            Dim renov As New DALENSINOBASICO.RenovacaoMatricula12ano(pkrenovacao)
            Return {renov.CreatedOn, renov.ModifiedOn}.ToList
        End Function



        ''' <summary>
        ''' Loads the renewal by Fk_Matricula alone, with no school or year filter, unlike
        ''' GetValoresGeraisDTO. It returns the renewal's values with one change: a stored TipoEE of
        ''' 0 is replaced by the parentesco passed in. Any other stored TipoEE is kept.
        ''' </summary>
        Public Function GetDadosEncEduParaRenovacao(ByVal matriculaId As Integer, ByVal parentesco As Integer) As DTOConsultas.DTORenovacaoMatricula12
            Dim tabela As New RenovacaoMatricula12ano(RenovacaoMatricula12ano.Columns.Fk_Matricula, matriculaId)
            Return New DTOConsultas.DTORenovacaoMatricula12(tabela.Pk_RenovacaoMatricula12, matriculaId, tabela.AnoLectivo, tabela.AnoTurma, tabela.Transita, tabela.Fk_EncarregadoEducacao, If(tabela.TipoEE = 0, parentesco, tabela.TipoEE), tabela.NomeEE, tabela.Morada, tabela.IDCodigoPostal, tabela.Telefone, tabela.Telemovel, tabela.IdTipoIdentificacao, tabela.NumIdentificacao, tabela.DataNascimento, tabela.Sexo, CType(tabela.EMRStatus, EMRStatus), tabela.EMRDesc, tabela.MudarCurso, tabela.Id_Curso, tabela.Le, tabela.Disc1, tabela.Disc2, tabela.Disc3, tabela.MudarEscola, tabela.MudarEscola1, tabela.MudarEscola2, tabela.MudarEscola3, tabela.MudarEscola4, tabela.CreatedOn, tabela.ModifiedOn, tabela.MudarEscola5, tabela.TemIrmaosNasEscolasPretendidas, tabela.NomeEscolaIrmaoFrequenta, tabela.NomeIrmao, tabela.AnoEscolaridadeIrmao, tabela.IdadeIrmao, tabela.MoralNaEscolaPretendida, tabela.NomeMoralNaEscolaPretendida, tabela.CursoPretendido, tabela.Observacoes)
        End Function

#End Region

    End Class
End Namespace
