' Groups a student's first-cycle qualification record: its key, the student and curriculum keys,
' and the curriculum name. It adds four school-year slots, each with a code and a display text,
' plus a list of grade entries. All values come from one constructor call.
Namespace DALDTOs
    Public Class DTOHabilitacoes1Ciclo

        Public Property PK_Habilitacoes1Ciclo As Integer
        Public Property FK_Aluno As Integer
        Public Property FK_Curriculo As Integer
        Public Property Nome_Curriculo As String

        ''' <summary>
        ''' Each school year is held as a string pair, the value and its text, numbered 1 to 4 to
        ''' match the constructor's argument pairs.
        ''' </summary>
        Public Property AnoLectivo_1 As String
        Public Property AnoLectivo1_Texto As String
        Public Property AnoLectivo_2 As String
        Public Property AnoLectivo2_Texto As String
        Public Property AnoLectivo_3 As String
        Public Property AnoLectivo3_Texto As String
        Public Property AnoLectivo_4 As String
        Public Property AnoLectivo4_Texto As String


        Public Property Lista_Notas As List(Of DTOHabilitacoes1CicloNotas)

        Public Sub New(PKHabilitacoes1Ciclo As integer, FKAluno As Integer, FKCurriculo As Integer, NomeCurriculo As string, _
                       AnoLectivo1 As String, AnoLectivo1Texto As string, AnoLectivo2 As String, AnoLectivo2Texto As string, _
                       AnoLectivo3 As String, AnoLectivo3Texto As String, AnoLectivo4 As String, AnoLectivo4Texto As String, _
                       listanotas As List(Of DTOHabilitacoes1CicloNotas))
            Me.PK_Habilitacoes1Ciclo = PKHabilitacoes1Ciclo
            Me.FK_Aluno = FKAluno
            Me.FK_Curriculo = FKCurriculo
            Me.Nome_Curriculo = NomeCurriculo
            Me.AnoLectivo_1 = AnoLectivo1
            Me.AnoLectivo1_Texto = AnoLectivo1Texto
            Me.AnoLectivo_2 = AnoLectivo2
            Me.AnoLectivo2_Texto = AnoLectivo2Texto
            Me.AnoLectivo_3 = AnoLectivo3
            Me.AnoLectivo3_Texto = AnoLectivo3Texto
            Me.AnoLectivo_4 = AnoLectivo4
            Me.AnoLectivo4_Texto = AnoLectivo4Texto
            ' The list reference is stored as passed, not copied, so later changes the caller
            ' makes to that list show up here, and Nothing stays Nothing.
            Me.Lista_Notas = listanotas
        End Sub
    End Class
End Namespace
