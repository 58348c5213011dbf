Imports SubSonic
Imports InovarDal.DALIDENT

Namespace IOStudentGalmelio
    ''' <summary>
    ''' Same read and save steps as Habilitation1Cycle, for the secondary-education tables.
    ''' </summary>
    Public Class HabilitationSec
        ''' <summary>
        ''' Holds the serialized secondary qualification record of the student. It stays "" when the
        ''' student has none, and SaveHabilitation then writes nothing.
        ''' </summary>
        Public Property HabilitationXML As String = ""
        ''' <summary>
        ''' Holds one XML string per grade row of that record, in the order the rows were loaded.
        ''' </summary>
        Public Property ListOfDisciplines As New List(Of String)
        Public Sub New(ByVal idStudent As Integer)
            FillXML(idStudent)
        End Sub

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Reads the record by the student's key. When it is found, it serializes the record and
        ''' every grade row whose foreign key holds the record's primary key.
        ''' </summary>
        Private Sub FillXML(ByVal idStudent As Integer)
            Dim tmpHab As New HabilitacoesSecundario(HabilitacoesSecundario.Columns.Fk_Aluno, idStudent)
            If (Not (tmpHab.IsNew)) Then
                HabilitationXML = tmpHab.ToXML
                Dim tmpCollL As List(Of HabilitacoesSecundarioNota) = (New HabilitacoesSecundarioNotaCollection).Where(HabilitacoesSecundarioNota.Columns.Fk_HabilitacoesSecundario, tmpHab.Pk_HabilitacoesSecundario).Load.ToList
                For Each tmpColl As HabilitacoesSecundarioNota In tmpCollL
                    ListOfDisciplines.Add(tmpColl.ToXML)
                Next
            End If
        End Sub

        Public Sub SaveHabilitation(ByVal idStudent As Integer, userAndIp As String)
            If (HabilitationXML = "") Then Exit Sub
            ' Rebuilds the record from its XML and attaches it to idStudent. The curriculum link
            ' is set to 0, so the target keeps no curriculum from the source.
            Dim tmpHab As HabilitacoesSecundario = FromXML(Of HabilitacoesSecundario)(New HabilitacoesSecundario(), HabilitationXML)
            tmpHab.Fk_Aluno = idStudent
            tmpHab.Fk_Curriculo = 0
            ' Saved before the grade rows so that its primary key exists when it is copied into
            ' their foreign key below.
            tmpHab.Save(userAndIp)
            Dim tmpCollL As New HabilitacoesSecundarioNotaCollection
            For Each disciplineXML As String In ListOfDisciplines
                Dim tmpColl As HabilitacoesSecundarioNota = FromXML(Of HabilitacoesSecundarioNota)(New HabilitacoesSecundarioNota(), disciplineXML)
                tmpColl.Fk_HabilitacoesSecundario = tmpHab.Pk_HabilitacoesSecundario
                tmpCollL.Add(tmpColl)
            Next
            ' Saves all grade rows in one batch. With an empty list, only the record itself is
            ' written.
            tmpCollL.BatchSave(userAndIp)
        End Sub

    End Class

    ''' <summary>
    ''' Same read and save steps as Habilitation1Cycle, for the CEF type 5 and 6 tables (no curriculum or course
    ''' link to reset).
    ''' </summary>
    Public Class HabilitationCEFType5n6
        ''' <summary>
        ''' As in HabilitationSec, "" means no record was read, and saving is skipped.
        ''' </summary>
        Public Property HabilitationXML As String = ""
        Public Property ListOfDisciplines As New List(Of String)
        Public Sub New(ByVal idStudent As Integer)
            FillXML(idStudent)
        End Sub

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Loads the same way as HabilitationSec.FillXML, through the CEF type 5 and 6 record and
        ''' its grade rows.
        ''' </summary>
        Private Sub FillXML(ByVal idStudent As Integer)
            Dim tmpHab As New HabilitacoesCEFTipo5e6(HabilitacoesCEFTipo5e6.Columns.Fk_Aluno, idStudent)
            If (Not (tmpHab.IsNew)) Then
                HabilitationXML = tmpHab.ToXML
                Dim tmpCollL As List(Of HabilitacoesCEFTipo5e6Nota) = (New HabilitacoesCEFTipo5e6NotaCollection).Where(HabilitacoesCEFTipo5e6Nota.Columns.Fk_HabilitacoesCEFTipo5e6, tmpHab.Pk_HabilitacoesCEFTipo5e6).Load.ToList
                For Each tmpColl As HabilitacoesCEFTipo5e6Nota In tmpCollL
                    ListOfDisciplines.Add(tmpColl.ToXML)
                Next
            End If
        End Sub

        Public Sub SaveHabilitation(ByVal idStudent As Integer, userAndIp As String)
            If (HabilitationXML = "") Then Exit Sub
            ' Only the student link changes; every other field keeps the value read from the XML.
            Dim tmpHab As HabilitacoesCEFTipo5e6 = FromXML(Of HabilitacoesCEFTipo5e6)(New HabilitacoesCEFTipo5e6(), HabilitationXML)
            tmpHab.Fk_Aluno = idStudent
            ' Must come before the loop, which reads the key this save gives the record.
            tmpHab.Save(userAndIp)
            Dim tmpCollL As New HabilitacoesCEFTipo5e6NotaCollection
            For Each disciplineXML As String In ListOfDisciplines
                Dim tmpColl As HabilitacoesCEFTipo5e6Nota = FromXML(Of HabilitacoesCEFTipo5e6Nota)(New HabilitacoesCEFTipo5e6Nota(), disciplineXML)
                tmpColl.Fk_HabilitacoesCEFTipo5e6 = tmpHab.Pk_HabilitacoesCEFTipo5e6
                tmpCollL.Add(tmpColl)
            Next
            tmpCollL.BatchSave(userAndIp)
        End Sub

    End Class

End Namespace
