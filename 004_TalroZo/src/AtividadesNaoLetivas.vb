Imports InovarDal
Imports InovarDal.DALENSINOBASICO
Imports MilaLia.Core.Extensions.Data

''' <summary>
''' A student's non-teaching activities (ProfessorActividadesNaoLectiva) with the absences recorded in their summaries
''' (SumariosActividadesNaoLectivasFalta), counted by type.
''' </summary>
Partial Public Class AtividadesNaoLetivas

    ''' <summary>One absence in an activity (or a support summary), with its type's letter and description.</summary>
    Public Class Falta
        ''' <summary>
        ''' PK_Falta is the absence row's key in SumariosActividadesNaoLectivasFalta.
        ''' </summary>
        Public Property PK_Falta As Integer
        ''' <summary>
        ''' IdTipo is the key looked up in TiposFalta and the value that picks which counter to
        ''' increase.
        ''' </summary>
        Public Property IdTipo As Integer
        ''' <summary>
        ''' Tipo holds the type's letter and DescricaoFalta its name, and both stay empty for a type
        ''' outside 1 to 6.
        ''' </summary>
        Public Property Tipo As String = ""
        Public Property DescricaoFalta As String = ""
        Public Property Id_MotivoJustificacaoFalta As Integer
        Public Property Data As Date
        ''' <summary>
        ''' Hora joins the start and end hours as "start - end"; when both are missing it is " - ".
        ''' </summary>
        Public Property Hora As String = ""
        Public Property idAluno As Integer
        Public Property MarkAsNew As Boolean
        Public Property MarkToDelete As Boolean
    End Class

    ''' <summary>An activity of the student with its absences and their counts by type.</summary>
    Public Class AtividadeComFalta
        ''' <summary>
        ''' Absences are grouped by this key, one AtividadeComFalta per teacher's activity, so an
        ''' activity given by two teachers appears twice.
        ''' </summary>
        Public Property IdAtividadeProf As Integer
        Public Property IdAtividade As Integer
        ''' <summary>
        ''' nomeAtividade is the sort key of the returned list.
        ''' </summary>
        Public Property nomeAtividade As String = ""
        ''' <summary>
        ''' numFI through numTPC count absence types 1 to 6, in that order.
        ''' </summary>
        Public Property numFI As Integer
        Public Property numFM As Integer
        Public Property numFD As Integer
        Public Property numFJ As Integer
        Public Property numFP As Integer
        Public Property numTPC As Integer
        Public Property numRI As Integer
        Public Property numRJ As Integer
        Public Property numMX As Integer
        ''' <summary>
        ''' Every absence of the activity lands here, including types outside 1 to 6 that no counter
        ''' counts.
        ''' </summary>
        Public Property lFaltas As New List(Of Falta)
    End Class

    ' The absence types' letters and names as ApoiosService and ProfissionalApoiosService give them (1 I .. 6 TPC).
    Private Shared ReadOnly TiposFalta As New Dictionary(Of Integer, Tuple(Of String, String)) From {
        {1, Tuple.Create("I", "Injustificada")},
        {2, Tuple.Create("M", "Material")},
        {3, Tuple.Create("D", "Disciplinar")},
        {4, Tuple.Create("J", "Justificada")},
        {5, Tuple.Create("P", "Pontualidade")},
        {6, Tuple.Create("TPC", "TPC")}}

    ''' <summary>
    ''' The student's activities of the school year that have absences recorded (between the dates when given), one
    ''' per teacher's activity, with the absences counted by type. idTurma, when above 0, keeps the activities of that
    ''' class and those of no class. app and idMatricula name the caller's application and enrolment; the absences are
    ''' the student's whatever the enrolment.
    ''' </summary>
    Public Function GetAtividadesDoAlunoComFaltas(idAluno As Integer, anoLetivo As Integer, app As MilaLia.Core.Shared.AppItem, idTurma As Integer, idMatricula As Integer, Optional dataInicio As Date? = Nothing, Optional dataFim As Date? = Nothing) As List(Of AtividadeComFalta)
        ' The dictionary is keyed by IdAtividadeProf, and its values become the result.
        Dim resultado As New Dictionary(Of Integer, AtividadeComFalta)
        ' The query returns one row per absence, joined through its summary and teacher's activity
        ' to the activity's name. The school-year filter applies to the teacher's activity.
        Dim q = DB.Select(SumariosActividadesNaoLectivasFalta.Columns.Pk_SumariosActividadesNaoLectivasFaltas & " PK_Falta",
                          SumariosActividadesNaoLectivasFalta.Columns.Fk_TipoFalta & " IdTipo",
                          SumariosActividadesNaoLectivasFalta.Columns.Fk_MotivoJustificacaoFalta & " IdMotivo",
                          SumariosActividadesNaoLectivasFalta.DataColumn.QualifiedName & " Data",
                          SumariosActividadesNaoLectivasFalta.HoraInicioColumn.QualifiedName & " HoraInicio",
                          SumariosActividadesNaoLectivasFalta.HoraTermoColumn.QualifiedName & " HoraTermo",
                          ProfessorActividadesNaoLectiva.Columns.Pk_ProfessorActividadeNaoLectiva & " IdAtividadeProf",
                          ActividadesNaoLectiva.Columns.Pk_ActividadeNaoLectiva & " IdAtividade",
                          ActividadesNaoLectiva.Columns.Actividade & " Actividade").
                From(SumariosActividadesNaoLectivasFalta.Schema).
                InnerJoin(SumariosActividadesNaoLectiva.Pk_SumarioActividadeNaoLectivaColumn, SumariosActividadesNaoLectivasFalta.Fk_SumarioActividadeNaoLectivaColumn).
                InnerJoin(ProfessorActividadesNaoLectiva.Pk_ProfessorActividadeNaoLectivaColumn, SumariosActividadesNaoLectiva.Fk_ProfessorActividadeNaoLectiva_NewColumn).
                InnerJoin(ActividadesNaoLectiva.Pk_ActividadeNaoLectivaColumn, ProfessorActividadesNaoLectiva.Fk_ActividadeNaoLectivaColumn).
                Where(SumariosActividadesNaoLectivasFalta.Fk_AlunoColumn).IsEqualTo(idAluno).
                And(ProfessorActividadesNaoLectiva.AnoLectivoColumn).IsEqualTo(anoLetivo)
        ' The start is cut to midnight, so the whole of dataInicio's day is included.
        If dataInicio.HasValue Then q = q.And(SumariosActividadesNaoLectivasFalta.DataColumn).IsGreaterThanOrEqualTo(dataInicio.Value.Date)
        ' The end bound is the midnight after dataFim's day and is exclusive. Example: dataFim at
        ' 15:00 on day D keeps absences dated before 00:00 on D+1, so all of day D stays in.
        If dataFim.HasValue Then q = q.And(SumariosActividadesNaoLectivasFalta.DataColumn).IsLessThan(dataFim.Value.Date.AddDays(1))
        ' With idTurma 0 or below, no class filter applies. Otherwise the three conditions sit in
        ' one bracketed group, so the OR cannot loosen the student and year filters. Activities of
        ' no class, with a null or 0 Fk_Turma, also pass.
        If idTurma > 0 Then
            q = q.AndExpression(ProfessorActividadesNaoLectiva.Columns.Fk_Turma).IsEqualTo(idTurma).
                  Or(ProfessorActividadesNaoLectiva.Columns.Fk_Turma).IsNull().
                  Or(ProfessorActividadesNaoLectiva.Columns.Fk_Turma).IsEqualTo(0).CloseExpression()
        End If

        Using dt As DataTable = q.ExecuteDataSet().Tables(0)
            For Each r As DataRow In dt.Rows
                ' A row with no IdAtividadeProf falls back to 0 and groups under that key.
                Dim idProf As Integer = DataRows.Try(r, "IdAtividadeProf", 0)
                ' The first row of a teacher's activity fixes its IdAtividade and name, and later
                ' rows only add absences.
                If Not resultado.ContainsKey(idProf) Then
                    resultado(idProf) = New AtividadeComFalta With {
                        .IdAtividadeProf = idProf,
                        .IdAtividade = DataRows.Try(r, "IdAtividade", 0),
                        .nomeAtividade = DataRows.Try(r, "Actividade", "")}
                End If
                Dim atividade As AtividadeComFalta = resultado(idProf)
                Dim f As New Falta With {
                    .PK_Falta = DataRows.Try(r, "PK_Falta", 0),
                    .IdTipo = DataRows.Try(r, "IdTipo", 0),
                    .Id_MotivoJustificacaoFalta = DataRows.Try(r, "IdMotivo", 0),
                    .Data = DataRows.Try(Of Date)(r, "Data", Date.MinValue),
                    .Hora = DataRows.Try(r, "HoraInicio", "") & " - " & DataRows.Try(r, "HoraTermo", ""),
                    .idAluno = idAluno}
                If TiposFalta.ContainsKey(f.IdTipo) Then
                    f.Tipo = TiposFalta(f.IdTipo).Item1
                    f.DescricaoFalta = TiposFalta(f.IdTipo).Item2
                End If
                ' A type outside 1 to 6, such as 7, gets no counter but is still added to lFaltas
                ' below.
                Select Case f.IdTipo
                    Case 1 : atividade.numFI += 1
                    Case 2 : atividade.numFM += 1
                    Case 3 : atividade.numFD += 1
                    Case 4 : atividade.numFJ += 1
                    Case 5 : atividade.numFP += 1
                    Case 6 : atividade.numTPC += 1
                End Select
                atividade.lFaltas.Add(f)
            Next
        End Using

        ' The result is sorted by activity name, since the dictionary's order is not one to rely
        ' on.
        Return resultado.Values.OrderBy(Function(a) a.nomeAtividade).ToList()
    End Function

End Class
