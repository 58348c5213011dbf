' Translates an enrollment's internal situation into the situation code and date sent in the MISI
' export. Each builder returns one string of four #-separated fields: MISI situation, date, school
' name and school-typology code, as in "8#date#school#code". Each builder reads the enrollment's
' aggregated situation rows through one of several data layers, then maps the internal situation
' code in a Select Case. Any situation dated after DataMaxima is reported as 1 with the
' enrollment's creation date. Exclusions also depend on the student's age and on
' VerificaAlunoExcluidoFaltasTodasDisciplinas, which decides whether the loop stops at that row.
Imports System.Data.SqlClient
Imports SubSonic
Imports InovarDal
Imports InovarDal.DALENSINOBASICO



Imports i9.Services

Imports MilaLia.Core.Extensions.DateTime
Imports MilaLia.Core.Extensions.Data

Namespace GLOBAL_
    Partial Public Class ExportacaoMISIService


#Region "Verificação das Situações de Matricula no MISI"

        ''' <summary>
        ''' Builds the MISI situation string for a basic-education enrollment from the Matricula
        ''' table alone. DataMaxima is a date string parsed by UtilService.CDateMinha and acts as
        ''' the export's cut-off date.
        ''' </summary>
        Public Function DaValoresSituacaoMatriculaAluno(ByVal IDMatricula As Integer, ByVal DataMaxima As String) As String

            ' Default result when no row matches a handled case: situation 0 with empty date,
            ' school and code fields.
            Dim RowSituacoes As String = "0###"

            Dim dt As DataTable
            ' Groups by student and takes the maximum situation, situation date, creation date and
            ' key, filtered to the one enrollment key. The aggregated values come from the same
            ' grouped rows, so the date belongs to the maximum situation only when both maxima
            ' come from one row.
            dt = DB.Select( _
            SubsonicExtensions.Group(Matricula.Fk_AlunoColumn, "FK_Aluno"), _
            New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Max), _
            New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max), _
            New Aggregate(Matricula.DataMatriculaColumn, "DataCriacao", AggregateFunction.Max), _
            New Aggregate(Matricula.Pk_MatriculaColumn, AggregateFunction.Max)).From(Matricula.Schema).Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula).ExecuteDataSet.Tables(0)


            ' Needed only by the exclusion branch, which calls CalculaIdade.
            Dim UtilMinhas As New UtilService

            ' Each handled case except 4 leaves the loop at once, so the first handled row decides
            ' the result.
            For Each r As DataRow In dt.Rows

                Dim Data As String = ""

                ' Internal situation codes are mapped to MISI codes: 2 to 7, 3 to 8, 1, 6 and 7 to
                ' 1, 4 to 11 or 9, 10 to 6 and 11 to 15. Any other code leaves the default in
                ' place.
                Select Case CInt(r.Item("IDSituacao"))

                    ' Internal situation 2 becomes MISI situation 7 unless the cut-off rule below
                    ' replaces it.
                    Case 2

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 7

                        ' A null situation date keeps Data empty, so the cut-off check is skipped
                        ' and the date field is sent empty. If the situation date is one day after
                        ' DataMaxima, the enrollment is reported as still active, code 1 with the
                        ' creation date, because the change falls outside the exported period.
                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        ' The school and typology fields stay empty for every situation other than
                        ' transfer.
                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"
                        Exit For

                    Case 3

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 8

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        ' Loads the transfer record by its enrollment foreign key and then the
                        ' MISI typology it points to. This fills the last two fields of the
                        ' string.
                        Dim MatriculaTransf As New MatriculaTransferida(MatriculaTransferida.Columns.Fk_Matricula, IDMatricula)
                        Dim TipMISI As New GalmelioDal.DALMISI.TipologiaEscolaMISI(MatriculaTransf.Fk_TipologiaEscolaMISI)

                        ' This is the only branch that fills all four fields, for example
                        ' "8#date#school name#typology code".
                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "#" + MatriculaTransf.NomeEscola + "#" + CStr(TipMISI.CodigoMISI)
                        Exit For


                    ' Situations 1, 6 and 7 count as active. They report the creation date and
                    ' never look at the situation date or the cut-off.
                    Case 1, 6, 7

                        If Not r.Item("DataCriacao") Is DBNull.Value Then
                            Data = r.Item("DataCriacao")
                        End If

                        RowSituacoes = "1#" + Data + "##"
                        Exit For

                    ' An exclusion starts as MISI code 11 and becomes 9 depending on the student's
                    ' age on the exclusion date.
                    Case 4 'Excluida

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 11

                        If Not Data = "" Then

                            ' Reads the student key from the grouped row, falling back to 0 when
                            ' the column cannot be read.
                            Dim IDAluno As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(r, "FK_Aluno", 0)
                            ' Age is measured on the situation date, not on the export date, so
                            ' the same student can map differently for exclusions on different
                            ' dates.
                            Dim IdadeAluno As Integer = UtilMinhas.CalculaIdade(IDAluno, UtilService.CDateMinha(Data))
                            If IdadeAluno >= 18 Then
                                IDSituacao = 9
                            Else
                                ' Under 18, the student's enrollment history decides. Enrolled
                                ' before the 8th year keeps 11. Enrolled after the 7th year and
                                ' aged at least 15 gives 9, so a 16-year-old maps to 9 and a
                                ' 14-year-old stays at 11. If both flags are set, the second test
                                ' wins.
                                Dim matri2009 As Matricula20092010 = VerificarAnoDaMatriculaEm2009(IDAluno)
                                If matri2009.MatriculadoAntesDo8Ano Then
                                    IDSituacao = 11
                                End If
                                If matri2009.MatriculadoDepoisDo7Ano Then
                                    If Not IdadeAluno < 15 Then
                                        IDSituacao = 9
                                    End If
                                End If
                            End If

                            ' The cut-off check runs after the age rule, so a date past DataMaxima
                            ' replaces any age-based code with 1 and the creation date.
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"

                        ' Unlike the other cases, the loop ends only when this check returns True.
                        ' Otherwise the next row is examined and may overwrite the result.
                        If VerificaAlunoExcluidoFaltasTodasDisciplinas(IDMatricula, False, False) = True Then
                            Exit For
                        End If

                    ' Internal situation 10 becomes MISI code 6, subject to the same cut-off rule.
                    Case 10

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 6

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"
                        Exit For

                    ' Internal situation 11 becomes MISI code 15, subject to the same cut-off
                    ' rule.
                    Case 11

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 15

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"
                        Exit For

                End Select
            Next

            ' Returns "0###" when the table is empty or no row carries a handled situation.
            Return RowSituacoes

        End Function

        ''' <summary>
        ''' Variant for secondary enrollments. It only considers enrollments that have lines in
        ''' curricular offers belonging to the enrollment's own class (Turma).
        ''' </summary>
        Public Function DaValoresSituacaoMatriculaSecundario(ByVal IDMatricula As Integer, ByVal DataMaxima As String) As String

            Dim RowSituacoes As String = "0###"

            Dim dt As DataTable
            ' The inner joins through LinhaMatricula, OfertaTurno and OfertaCurricular drop the
            ' enrollment when it has no matching line. In that case the table is empty and the
            ' default "0###" is returned. The subquery limits offers to the class recorded on the
            ' enrollment itself.
            dt = DB.Select( _
            SubsonicExtensions.Group(Matricula.Fk_AlunoColumn, "FK_Aluno"), _
            New Aggregate(Matricula.Fk_SituacaoDaMatriculaColumn, "IDSituacao", AggregateFunction.Max), _
            New Aggregate(Matricula.DataSituacaoDaMatriculaColumn, "DataSituacao", AggregateFunction.Max), _
            New Aggregate(Matricula.DataMatriculaColumn, "DataCriacao", AggregateFunction.Max), _
            New Aggregate(Matricula.Pk_MatriculaColumn, AggregateFunction.Max)) _
            .From(Matricula.Schema) _
            .InnerJoin(LinhaMatricula.Fk_MatriculaColumn, Matricula.Pk_MatriculaColumn) _
            .InnerJoin(OfertaTurno.Pk_OfertaTurnoColumn, LinhaMatricula.Fk_OfertaTurnoColumn) _
            .InnerJoin(OfertaCurricular.Pk_OfertaCurricularColumn, OfertaTurno.Fk_OfertaCurricularColumn) _
            .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula) _
            .And(OfertaCurricular.Columns.Fk_Turma).In(DB.Select(Matricula.Columns.Fk_Turma) _
            .From(Matricula.Schema) _
            .Where(Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula)) _
            .OrderAsc(Matricula.Columns.Fk_SituacaoDaMatricula) _
            .ExecuteDataSet.Tables(0)


            ' Used only by the exclusion branch for the age calculation.
            Dim UtilMinhas As New UtilService

            For Each r As DataRow In dt.Rows

                Dim Data As String = ""

                ' Rows come sorted by ascending situation code, so when several rows exist, the
                ' lowest-coded handled situation is met first.
                Select Case CInt(r.Item("IDSituacao"))

                    Case 2

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 7

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"
                        Exit For

                    Case 3

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 8

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        Dim MatriculaTransf As New MatriculaTransferida(MatriculaTransferida.Columns.Fk_Matricula, IDMatricula)
                        Dim TipMISI As New GalmelioDal.DALMISI.TipologiaEscolaMISI(MatriculaTransf.Fk_TipologiaEscolaMISI)

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "#" + MatriculaTransf.NomeEscola + "#" + CStr(TipMISI.CodigoMISI)
                        Exit For

                    ' Same exclusion mapping as the basic-education version, including the 2009
                    ' enrollment check, with the same age thresholds.
                    Case 4 'Excluida

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 11

                        If Not Data = "" Then

                            Dim IDAluno As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(r, "FK_Aluno", 0)
                            Dim IdadeAluno As Integer = UtilMinhas.CalculaIdade(IDAluno, UtilService.CDateMinha(Data))
                            If IdadeAluno >= 18 Then
                                IDSituacao = 9
                            Else
                                Dim matri2009 As Matricula20092010 = VerificarAnoDaMatriculaEm2009(IDAluno)
                                If matri2009.MatriculadoAntesDo8Ano Then
                                    IDSituacao = 11
                                End If
                                If matri2009.MatriculadoDepoisDo7Ano Then
                                    If Not IdadeAluno < 15 Then
                                        IDSituacao = 9
                                    End If
                                End If
                            End If

                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"

                        ' If this check returns False, the loop moves on, and a later row reaches
                        ' Case Else or another branch and replaces this result.
                        If VerificaAlunoExcluidoFaltasTodasDisciplinas(IDMatricula, False, False) = True Then
                            Exit For
                        End If

                    Case 10

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 6

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"
                        Exit For

                    Case 11

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 15

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"
                        Exit For

                    ' Replaces the explicit 1, 6 and 7 case of the basic version. Any code not
                    ' listed above, known or not, is reported as active with the creation date
                    ' instead of keeping "0###".
                    Case Else

                        If Not r.Item("DataCriacao") Is DBNull.Value Then
                            Data = r.Item("DataCriacao")
                        End If

                        RowSituacoes = "1#" + Data + "##"
                        Exit For

                End Select
            Next

            Return RowSituacoes

        End Function

#Region "Profissional"

        ''' <summary>
        ''' Variant for vocational enrollments, read through the BriteRix data layer. The situation
        ''' and its date come from the enrollment lines rather than from the enrollment header.
        ''' </summary>
        Public Function DaValoresSituacaoMatriculaAlunoProfissional(ByVal IDMatricula As Integer, ByVal DataMaxima As String) As String

            Dim RowSituacoes As String = "0###"

            Dim dtT As DataTable
            ' Starts from LinhaMatricula and joins its enrollment, so the maximum situation is
            ' taken over the enrollment's lines. The result is ordered by ascending line
            ' situation.
            dtT = BriteRix.DAL.DB.Select( _
            SubsonicExtensions.Group(BriteRix.DAL.Matricula.Fk_AlunoColumn, "FK_Aluno"), _
            New Aggregate(BriteRix.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao", AggregateFunction.Max), _
            New Aggregate(BriteRix.DAL.LinhaMatricula.DataSituacaoColumn, "DataSituacao", AggregateFunction.Max), _
            New Aggregate(BriteRix.DAL.Matricula.DataMatriculaColumn, "DataCriacao", AggregateFunction.Max), _
            New Aggregate(BriteRix.DAL.Matricula.Pk_MatriculaColumn, AggregateFunction.Max)) _
            .From(BriteRix.DAL.LinhaMatricula.Schema) _
            .InnerJoin(BriteRix.DAL.Matricula.Pk_MatriculaColumn, BriteRix.DAL.LinhaMatricula.Fk_MatriculaColumn) _
            .Where(BriteRix.DAL.Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula) _
            .OrderAsc(BriteRix.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula) _
            .ExecuteDataSet.Tables(0)


            Dim UtilMinhas As New UtilService

            ' The abandonment situation id is looked up at run time from a type argument of 2 and
            ' the code "AB", and used as a Case value further down.
            Dim IDSituacaoAbandono As Integer = (New BriteRix.DAL.MatriculaService).DaIDSituacaoMatricula(2, "AB")

            For Each r As DataRow In dtT.Rows

                Dim Data As String = ""

                ' Select Case uses the first matching Case. If the looked-up abandonment id equals
                ' 7, 2, 3, 1, 6 or 4, the earlier branch handles it and the abandonment branch is
                ' never reached for that value.
                Select Case CInt(r.Item("IDSituacao"))

                    ' Internal situation 7 maps to MISI code 15 here, while in the other variants
                    ' 7 is treated as active.
                    Case 7

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 15

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"
                        ' Exit Select leaves only the Select, not the loop, so later rows still
                        ' run and can replace this value. In this method the last handled row
                        ' decides, apart from an exclusion that ends the loop.
                        Exit Select


                    ' This branch has no exit at all, so it also falls through to the next row.
                    Case 2

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 7

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"

                    Case 3

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 8

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        Dim MatriculaTransf As New BriteRix.DAL.MatriculaTransferida(BriteRix.DAL.MatriculaTransferida.Columns.Fk_Matricula, IDMatricula)
                        Dim TipMISI As New BriteRix.DAL.TipologiaEscolaMISI(MatriculaTransf.Fk_TipologiaEscolaMISI)

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "#" + MatriculaTransf.NomeEscola + "#" + CStr(TipMISI.CodigoMISI)
                        Exit Select

                    ' Only 1 and 6 are active here, because 7 has its own branch above.
                    Case 1, 6

                        If Not r.Item("DataCriacao") Is DBNull.Value Then
                            Data = r.Item("DataCriacao")
                        End If

                        RowSituacoes = "1#" + Data + "##"
                        Exit Select

                    ' Same age-based exclusion rule as the basic-education variants.
                    Case 4 'Excluido

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 11

                        If Not Data = "" Then
                            Dim IDAluno As Integer = MilaLia.Core.Extensions.Data.DataRows.Try(r, "FK_Aluno", 0)

                            Dim IdadeAluno As Integer = UtilMinhas.CalculaIdade(IDAluno, UtilService.CDateMinha(Data))
                            If IdadeAluno >= 18 Then
                                IDSituacao = 9
                            Else
                                Dim matri2009 As Matricula20092010 = VerificarAnoDaMatriculaEm2009(IDAluno)
                                If matri2009.MatriculadoAntesDo8Ano Then
                                    IDSituacao = 11
                                End If
                                If matri2009.MatriculadoDepoisDo7Ano Then
                                    If Not IdadeAluno < 15 Then
                                        IDSituacao = 9
                                    End If
                                End If
                            End If

                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"

                        ' The first flag is True in this vocational variant, while the basic and
                        ' secondary variants pass False. Only a True result stops the loop, so a
                        ' later row can still override an exclusion.
                        If VerificaAlunoExcluidoFaltasTodasDisciplinas(IDMatricula, True, False) = True Then
                            Exit For
                        End If

                    ' Abandonment is reported as MISI code 6, with the same cut-off replacement as
                    ' the other dated situations.
                    Case IDSituacaoAbandono

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 6

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"

                End Select
            Next

            ' The value returned is whatever the last handled row wrote, or "0###" if no row
            ' matched.
            Return RowSituacoes

        End Function

#End Region
#Region "Recorrente"

        ''' <summary>
        ''' Variant for recurrent-education enrollments, read through the recurrent data layer.
        ''' Active situations take priority over every other situation found on the enrollment's
        ''' lines.
        ''' </summary>
        Public Function DaValoresSituacaoMatriculaAlunoRecorrente(ByVal IDMatricula As Integer, ByVal DataMaxima As String) As String

            Dim RowSituacoes As String = "0###"

            Dim dt As DataTable
            ' Situation is part of the grouping, not an aggregate, so the table holds one row per
            ' distinct line situation, sorted in ascending order.
            dt = GalmelioRecorrenteDAL.DAL.DB.Select( _
            SubsonicExtensions.Group(GalmelioRecorrenteDAL.DAL.Matricula.Fk_AlunoColumn, "FK_Aluno"), _
           SubsonicExtensions.Group(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Fk_SituacaoMatriculaColumn, "IDSituacao"), _
           New Aggregate(GalmelioRecorrenteDAL.DAL.LinhaMatricula.DataSituacaoColumn, "DataSituacao", AggregateFunction.Max), _
           New Aggregate(GalmelioRecorrenteDAL.DAL.Matricula.DataMatriculaColumn, "DataCriacao", AggregateFunction.Max), _
           New Aggregate(GalmelioRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, AggregateFunction.Max)) _
            .From(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Schema) _
            .InnerJoin(GalmelioRecorrenteDAL.DAL.Matricula.Pk_MatriculaColumn, GalmelioRecorrenteDAL.DAL.LinhaMatricula.Fk_MatriculaColumn) _
            .Where(GalmelioRecorrenteDAL.DAL.Matricula.Columns.Pk_Matricula).IsEqualTo(IDMatricula) _
            .OrderAsc(GalmelioRecorrenteDAL.DAL.LinhaMatricula.Columns.Fk_SituacaoMatricula) _
            .ExecuteDataSet.Tables(0)


            ' If any line is in situation 1, 6 or 7, the enrollment is reported as active at once,
            ' whatever other situations it has. The creation date comes from the first such row.
            Dim dic As List(Of Integer) = DataTables.Distinct(dt, "IDSituacao")
            If dic.Contains(1) Or dic.Contains(6) Or dic.Contains(7) Then
                Dim Data As String = ""
                ' A matching row is guaranteed here, because the Contains checks above found at
                ' least one such situation.
                Dim r As DataRow = dt.Select("IDSituacao IN (1, 6, 7)").FirstOrDefault
                If Not r.Item("DataCriacao") Is DBNull.Value Then
                    Data = r.Item("DataCriacao")
                End If
                Return "1#" + Data + "##"
            End If

            Dim UtilMinhas As New UtilService

            ' Ascending order means lower codes win. For an enrollment with lines in situations 2
            ' and 4, the row for 2 is met first and the result is "7#date##".
            For Each r As DataRow In dt.Rows

                Dim Data As String = ""

                Select Case CInt(r.Item("IDSituacao"))

                    Case 2

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 7

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"
                        Exit For

                    Case 3

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 8

                        If Not Data = "" Then
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        Dim MatriculaTransf As New GalmelioRecorrenteDAL.DAL.MatriculaTransferida(GalmelioRecorrenteDAL.DAL.MatriculaTransferida.Columns.Fk_Matricula, IDMatricula)
                        Dim TipMISI As New GalmelioRecorrenteDAL.DAL.TipologiaEscolaMISI(MatriculaTransf.Fk_TipologiaEscolaMISI)

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "#" + MatriculaTransf.NomeEscola + "#" + CStr(TipMISI.CodigoMISI)
                        Exit For

                    Case 1, 6, 7

                        If Not r.Item("DataCriacao") Is DBNull.Value Then
                            Data = r.Item("DataCriacao")
                        End If

                        RowSituacoes = "1#" + Data + "##"
                        Exit For

                    ' Here the age rule is simpler. Age 18 or more gives 9 and anything younger
                    ' stays 11, with no check of the 2009 enrollment history.
                    Case 4 'Excluida

                        If Not r.Item("DataSituacao") Is DBNull.Value Then
                            Data = r.Item("DataSituacao")
                        End If

                        Dim IDSituacao As Integer = 11

                        If Not Data = "" Then
                            Dim Idade As Integer = UtilMinhas.CalculaIdade(MilaLia.Core.Extensions.Data.DataRows.Try(r, "FK_Aluno", 0), UtilService.CDateMinha(Data))
                            If Idade >= 18 Then
                                IDSituacao = 9
                            End If
                            If UtilService.CDateMinha(Data) > UtilService.CDateMinha(DataMaxima) Then
                                IDSituacao = 1
                                Data = r.Item("DataCriacao")
                            End If
                        End If

                        RowSituacoes = CStr(IDSituacao) + "#" + Data + "##"


                        ' The third flag is True only in this recurrent variant. When the check
                        ' fails, the loop continues to rows with higher codes. None of these
                        ' matches a Case here, so the exclusion result is kept.
                        If VerificaAlunoExcluidoFaltasTodasDisciplinas(IDMatricula, False, True) = True Then
                            Exit For
                        End If

                End Select
            Next

            ' Returns the exclusion, transfer or situation-2 string, or "0###" when no handled
            ' situation was found.
            Return RowSituacoes

        End Function

#End Region

#End Region

#Region "EFA MISI"

#Region "Verificação das Situações de Matricula no EFA MISI"

        Public Function DaValoresSituacaoMatriculaAlunoEFA(ByVal IDMatricula As Integer, ByVal DataMaxima As String, DataLimiteMomentoZero As String) As String

            ' The default here has no leading situation code: it is four empty fields separated by
            ' "#". It is returned without reading IDMatricula, DataMaxima or
            ' DataLimiteMomentoZero.
            Dim RowSituacoes As String = "###"

            Dim dadosPeriodos As String = ""


            Return RowSituacoes

        End Function

#End Region

#End Region

    End Class
End Namespace
