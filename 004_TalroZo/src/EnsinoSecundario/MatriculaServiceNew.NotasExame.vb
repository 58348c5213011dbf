' Reads and updates enrolment and grade records for secondary education through fluent select
' queries and record objects loaded by key or by column value. DaInfoExamesParaEdicaoGalmelio and
' GuardaNotasExame work as a pair: the DTO filled by the first is edited and passed to the second,
' which finds the same grade record by the key the DTO carries. DaListaDisciplinasLE produces
' offer ids and labels, and an id from that list can be passed to AlteraFKOferta to move an
' enrolment line to another offer. The remaining methods check enrolment situations, mark a class
' change, copy enrolment lines into LinhaCompCurricular records, or look for enrolments in later
' year levels.
Imports InovarDal.DALENSINOBASICO
Imports TalroZo.DALDTOs
Imports TalroZo.EnsinoBasico
Imports TalroZo.NovasAvaliacoes
Imports TalroZo.EnsinoBasico.Enums.EnumSituacaoMatricula
Imports TalroZo.EnsinoBasico.Enums.ModuloTipoDocumento
Imports TalroZo.EnsinoBasico.Enums.TurmaGestor
Imports TalroZo.EnsinoBasico.UtilService
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data
Imports TalroZo.Auxilio

Namespace EnsinoSecundario
    Partial Public Class MatriculaServiceNew

        ''' <summary>
        ''' Returns the flags in the order NEE, MISI export, CEI, articulated teaching. All four are
        ''' False when the enrolment is not found, and a null column gives False for its flag only.
        ''' </summary>
        Public Function AlunoComNEEExpMisiCEI(ByVal idMatricula As Integer) As Tuple(Of Boolean, Boolean, Boolean, Boolean)

            ' The query selects the four flags in a fixed order, so the positional checks below
            ' depend on this column order.
            Dim dt As DataTable = DB.Select(Matricula.Columns.AlunoComNEE, Matricula.Columns.ExportaAlunoMISI, Matricula.Columns.Cei, Matricula.Columns.AlunoComEnsinoArticulado).From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(idMatricula).ExecuteDataSet.Tables(0)
            If dt.Rows.Count = 0 Then
                Return New Tuple(Of Boolean, Boolean, Boolean, Boolean)(False, False, False, False)
            Else
                ' When all four columns are null, all four values are False.
                If dt.Rows(0)(0) Is DBNull.Value AndAlso dt.Rows(0)(1) Is DBNull.Value AndAlso dt.Rows(0)(2) Is DBNull.Value AndAlso dt.Rows(0)(3) Is DBNull.Value Then
                    Return New Tuple(Of Boolean, Boolean, Boolean, Boolean)(False, False, False, False)
                Else
                    ' The first flag is read from the first cell of the result, while the other
                    ' three are read by column name with False as the fallback.
                    Return New Tuple(Of Boolean, Boolean, Boolean, Boolean)(dt.FirstCell(Of Boolean)(False), dt(0).Try(Of Boolean)(Matricula.Columns.ExportaAlunoMISI, False), dt(0).Try(Of Boolean)(Matricula.Columns.Cei, False), dt(0).Try(Of Boolean)(Matricula.Columns.AlunoComEnsinoArticulado, False))
                End If
            End If
        End Function
        ''' <summary>
        ''' Joins each secondary grade record to its parent LinhaMatriculaNota and filters by the
        ''' enrolment line, giving at most the data for one DTO.
        ''' </summary>
        Public Function DaInfoExamesParaEdicaoGalmelio(ByVal idLinhaMatricula As Integer) As DTOExamesParaEdicaoGalmelio

            Dim dta = DB.Select(
                LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2, LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo,
                LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo, LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos, LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos, LinhaMatriculaNotasSecundario.Columns.Nota_CE1_PontosExterno,
                LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno, LinhaMatriculaNotasSecundario.Columns.NotaCF, LinhaMatriculaNotasSecundario.Columns.Nota_Cif, LinhaMatriculaNotasSecundario.Columns.Nota_Cfd).From(LinhaMatriculaNotasSecundario.Schema).InnerJoin(LinhaMatriculaNota.Pk_LinhaMatriculaNotaColumn, LinhaMatriculaNotasSecundario.Fk_LinhaMatriculaNotasColumn).Where(LinhaMatriculaNota.Columns.Fk_LinhaMatricula).IsEqualTo(idLinhaMatricula).ExecuteDataSet.Tables(0)

            ' With no grade record there is nothing to edit, so callers must handle Nothing; when
            ' several rows match, only the first is used.
            If dta.Rows.Count = 0 Then Return Nothing
            ' Integer grades default to 0 when missing, but NotaCF and Nota_Cfd are read as
            ' strings with no default. The constructor takes CIF before CFD, the opposite of the
            ' column order, so keep the argument order when editing.
            Return New DTOExamesParaEdicaoGalmelio(dta.Rows(0).Try(Of Integer)(LinhaMatriculaNota.Columns.Pk_LinhaMatriculaNota, 0), dta.Rows(0).Try(Of Integer)(LinhaMatriculaNotasSecundario.Columns.Nota_Ce_1_1, 0), dta.Rows(0).Try(Of Integer)(LinhaMatriculaNotasSecundario.Columns.Nota_Ce_2, 0), dta.Rows(0).Try(Of Integer)(LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Externo, 0), dta.Rows(0).Try(Of Integer)(LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Externo, 0), dta.Rows(0).Try(Of Integer)(LinhaMatriculaNotasSecundario.Columns.Nota_CE1_Pontos, 0), dta.Rows(0).Try(Of Integer)(LinhaMatriculaNotasSecundario.Columns.Nota_CE2_Pontos, 0), dta.Rows(0).Try(Of Integer)(LinhaMatriculaNotasSecundario.Columns.Nota_CE1_PontosExterno, 0), dta.Rows(0).Try(Of Integer)(LinhaMatriculaNotasSecundario.Columns.Nota_CE2_PontosExterno, 0), dta.Rows(0).Try(Of String)(LinhaMatriculaNotasSecundario.Columns.NotaCF), dta.Rows(0).Try(Of Integer)(LinhaMatriculaNotasSecundario.Columns.Nota_Cif, 0), dta.Rows(0).Try(Of String)(LinhaMatriculaNotasSecundario.Columns.Nota_Cfd))

        End Function

        Public Sub GuardaNotasExame(ByVal dto As DTOExamesParaEdicaoGalmelio, ByVal user As String, ByVal ip As String)

            ' Loads the secondary grade record by its Fk_LinhaMatriculaNotas column, using the
            ' Pk_LinhaMatriculaNota stored in the DTO by DaInfoExamesParaEdicaoGalmelio.
            Dim dal = New LinhaMatriculaNotasSecundario(LinhaMatriculaNotasSecundario.Columns.Fk_LinhaMatriculaNotas, dto.Pk_LinhaMatriculaNota)

            ' The comparison must run before NotaCF is overwritten below, otherwise the old value
            ' would be lost.
            If dto.NotaCF <> dal.NotaCF Then
                Dim logService = New EnsinoBasico.LogService("Galmelio", "")
                ' The log text records the old and new values, for example a CF changed from 14 to
                ' 15 is logged as '14' para '15'.
                logService.SetLog("Altera CF", "'" & dal.NotaCF & "' para '" & dto.NotaCF & "'", Nothing, "")
            End If

            dal.Nota_Ce_1_1 = dto.NotaInterno1Fase
            dal.Nota_Ce_2 = dto.NotaInterno2Fase
            dal.Nota_CE1_Externo = dto.NotaExterno1Fase
            dal.Nota_CE2_Externo = dto.NotaExterno2Fase
            dal.Nota_CE1_Pontos = dto.NotaInterno1FasePontos
            dal.Nota_CE2_Pontos = dto.NotaInterno2FasePontos
            dal.Nota_CE1_PontosExterno = dto.NotaExterno1FasePontos
            dal.Nota_CE2_PontosExterno = dto.NotaExterno2FasePontos
            dal.NotaCF = dto.NotaCF
            dal.Nota_Cfd = dto.NotaCFD
            dal.Nota_Cif = dto.NotaCIF
            ' The record is saved together with the user and IP that the caller supplied.
            dal.Save(BuildBySubSonic(user, ip, 50))

        End Sub

        Public Function DaListaDisciplinasLE(ByVal idLMParaExcluir As Integer, ByVal idTurma As Integer) As DataTable

            ' Finds the curricular offer behind the given enrolment line through its OfertaTurno.
            ' The line must exist, because the code reads the first cell of the first row
            ' directly.
            Dim idOferta As Integer = DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular).From(OfertaCurricular.Schema).InnerJoin(OfertaTurno.Fk_OfertaCurricularColumn, OfertaCurricular.Pk_OfertaCurricularColumn).InnerJoin(LinhaMatricula.Fk_OfertaTurnoColumn, OfertaTurno.Pk_OfertaTurnoColumn).Where(LinhaMatricula.Columns.Pk_LinhaMatricula).IsEqualTo(idLMParaExcluir).ExecuteDataSet.Tables(0)(0)(0)
            ' Lists the class's other offers whose matrix has a nonzero option group. The inner
            ' join gives one row for each type correspondence of the matrix, and a matrix with no
            ' correspondence is left out.
            Dim dt As DataTable = DB.Select(OfertaCurricular.Columns.Pk_OfertaCurricular, Disciplina.Columns.NomeExtenso, MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina).From(MatrizCurricular.Schema).InnerJoin(OfertaCurricular.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(CorrespondenciaTipoDisciplinasSecundario.Fk_MatrizCurricularColumn, MatrizCurricular.Pk_MatrizCurricularColumn).InnerJoin(Disciplina.Pk_DisciplinaColumn, MatrizCurricular.Fk_DisciplinaColumn).Where(OfertaCurricular.Columns.Fk_Turma).IsEqualTo(idTurma).And(OfertaCurricular.Columns.Pk_OfertaCurricular).IsNotEqualTo(idOferta).And(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar).IsNotEqualTo(0).ExecuteDataSet.Tables(0)
            Dim dtdisciplinas As New DataTable()
            dtdisciplinas.Columns.Add("ID", GetType(Integer))
            dtdisciplinas.Columns.Add("Value", GetType(String))

            dtdisciplinas.AcceptChanges()

            For Each r As DataRow In dt.Rows
                Dim idOfertaDisciplina As Integer = r(OfertaCurricular.Columns.Pk_OfertaCurricular)
                Dim nomeDisciplina As String = r(Disciplina.Columns.NomeExtenso)
                ' Missing group or type values become 0, which matches no case below, so the name
                ' stays unchanged.
                Dim fkGrupoOpcaoDisciplinar As Integer = r.Try(Of Integer)(MatrizCurricular.Columns.Fk_GrupoOpcaoDisciplinar, 0)
                Dim tipoDisciplinaSec As Integer = r.Try(Of Integer)(CorrespondenciaTipoDisciplinasSecundario.Columns.Fk_TipoDisciplina, 0)

                'adiciona info ao nome
                Select Case fkGrupoOpcaoDisciplinar
                    ' The group and type suffixes are added separately, so the group opens the
                    ' parenthesis and the type closes it.
                    Case 25
                        nomeDisciplina &= "(LI"
                    Case 26
                        nomeDisciplina &= "(LII"
                    Case 43 ' LIII
                        nomeDisciplina &= "(LIII"
                End Select

                Select Case tipoDisciplinaSec
                    Case 2
                        nomeDisciplina &= " Geral)"
                    ' For example, a subject named X with group 26 and type 5 becomes "X(LII
                    ' Esp.)". With type 2 and a group not listed above, only " Geral)" is
                    ' appended.
                    Case 4, 5, 6
                        nomeDisciplina &= " Esp.)"
                End Select

                ' ID holds an OfertaCurricular key, the same kind of value AlteraFKOferta takes as
                ' idNovo.
                dtdisciplinas.Rows.Add(idOfertaDisciplina, nomeDisciplina)
            Next

            Return dtdisciplinas

        End Function
        Public Sub AlteraFKOferta(ByVal idNovo As Integer, ByVal idLM As Integer)
            ' Loads the OfertaTurno record found through the new offer's key. Its key becomes the
            ' line's new Fk_OfertaTurno, so the enrolment line follows that offer.
            Dim dalOT As New OfertaTurno(OfertaTurno.Columns.Fk_OfertaCurricular, idNovo)
            Dim dal As New LinhaMatricula(idLM)
            dal.Fk_OfertaTurno = dalOT.Pk_OfertaTurno
            dal.Save()
        End Sub

        Public Function VerificaMatriculaTR(ByVal idAluno As Integer, ByVal anoLectivo As Integer) As String
            ' Joins the student's enrolments to classes in the given academic year.
            Dim dt As DataTable = DB.Select(Matricula.Columns.Fk_SituacaoDaMatricula, Matricula.Columns.DataSituacaoDaMatricula).From(Turma.Schema).InnerJoin(Matricula.Fk_TurmaColumn, Turma.Pk_TurmaColumn).Where(Turma.Columns.AnoLectivo).IsEqualTo(anoLectivo).And(Matricula.Columns.Fk_Aluno).IsEqualTo(idAluno).ExecuteDataSet.Tables(0)
            ' Reads the situation of the first matching enrolment, and gives 0 when there is none,
            ' which leads to an empty string.
            Dim idFK As Integer = dt.FirstCell(Of Integer)(0)
            If idFK = 3 Then
                ' Situation 3 gives "Transferido (" followed by the situation date as zero-padded
                ' day, month and year, then ")". A value that is not a date leaves the parentheses
                ' empty.
                Return "Transferido (" + If(IsDate(dt(0)(Matricula.Columns.DataSituacaoDaMatricula)), CDate(dt(0)(Matricula.Columns.DataSituacaoDaMatricula)).To_ddmmyyyy_ZeroPadded(), "") + ")"
            Else
                Return ""
            End If
        End Function

        ' mudar turma Ensino Secundário 
        '  Quando 'grava/transfere' o aluno para a outra turma, tem de alterar o estado da matrícula para "7-Aluno que mudou de turma" e colocar a Data da situação diferente de nula.
        Public Sub AlteraParaMudancaTurma(ByVal idMatricula As Integer, ByVal data As Date)
            ' The enrolment is updated first, then each of its lines gets the same situation and
            ' date, so the enrolment and its lines agree.
            Dim dal As New Matricula(idMatricula) With {.Fk_SituacaoDaMatricula = SituacaoMatricula.MudouTurma, .DataSituacaoDaMatricula = data}
            dal.Save()

            ' Each line is saved on its own, so an error partway through leaves the earlier saves
            ' in place.
            Dim dc As LinhaMatriculaCollection = New LinhaMatriculaCollection().Where(LinhaMatricula.Columns.Fk_Matricula, idMatricula).Load

            For Each lm In dc
                lm.Fk_SituacaoMatricula = SituacaoMatricula.MudouTurma
                lm.DataSituacao = data
                lm.Save()
            Next
        End Sub
        Public Sub PassaLinhasMatriculaParaCC(ByVal d As DTODisciplinasTurma)
            ' An offer can have several OfertaTurno records, so the lines of all of them are
            ' gathered, using their distinct keys.
            Dim dcOfertaTurno = New OfertaTurnoCollection().Where(OfertaTurno.Columns.Fk_OfertaCurricular, d.FK_OfertaCurricular).Load
            Dim lstOfTurno = (From x In dcOfertaTurno Select x.Pk_OfertaTurno).Distinct
            Dim odal As New OfertaCurricular(d.FK_OfertaCurricular)
            ' The class comes from the offer, so every copied line points to the offer's class.
            Dim tdal As New Turma(odal.Fk_Turma)
            Dim dcLinhasMa = New LinhaMatriculaCollection().Where(LinhaMatricula.Columns.Fk_OfertaTurno, SubSonic.Comparison.In, lstOfTurno).Load
            Dim dcLinhaCC As New LinhaCompCurricularCollection
            For Each lm In dcLinhasMa
                ' Looks up an existing LinhaCompCurricular by enrolment line. The link and class
                ' are then set explicitly, so the record carries both whatever the lookup loaded.
                Dim dalLinhaCC = New LinhaCompCurricular(LinhaCompCurricular.Columns.Fk_LinhaMatricula, lm.Pk_LinhaMatricula)
                dalLinhaCC.Fk_LinhaMatricula = lm.Pk_LinhaMatricula
                dalLinhaCC.Fk_Turma = tdal.Pk_Turma
                dcLinhaCC.Add(dalLinhaCC)
            Next
            ' All records are saved in one batch call after the loop.
            dcLinhaCC.BatchSave()
        End Sub

        Public Function VerificaAlunoMatriculaEmAnosSeguintes(ByVal idMatricula As Integer) As Boolean
            Dim d As New Matricula(idMatricula)
            ' Checks for the same student enrolled in a class with a higher Fk_Ano within 14, 15
            ' and 16. For example, a current Fk_Ano of 14 matches 15 or 16, while 16 never finds a
            ' match. The academic year is not part of the check.
            Dim dt As DataTable = DB.Select().From(Matricula.Schema).InnerJoin(Turma.Pk_TurmaColumn, Matricula.Fk_TurmaColumn).Where(Turma.Columns.Fk_Ano).IsGreaterThan(New Turma(d.Fk_Turma).Fk_Ano).And(Matricula.Columns.Fk_Aluno).IsEqualTo(d.Fk_Aluno).And(Turma.Columns.Fk_Ano).In(14, 15, 16).ExecuteDataSet.Tables(0)
            Return dt.Rows.Count > 0
        End Function

    End Class

End Namespace
