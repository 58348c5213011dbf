' Copies one student's header record and its child rows between SubSonic records and XML strings,
' in five parallel classes that differ only in record types, key columns and which foreign key is
' cleared on save. Constructing with a student id finds the header by Fk_Aluno and serializes it
' into HabilitationXML, then serializes each child row linked to that header's key into
' ListOfDisciplines. SaveHabilitation runs the path in reverse: it rebuilds the header from
' HabilitationXML, ties it to the given student and saves it, and only then rebuilds the child
' rows, links them to the saved header and batch-saves them. The parameterless constructor leaves
' both properties empty so a caller can fill them before saving.
Imports System.Data.Common
Imports SubSonic
Imports System.Data.SqlClient
Imports InovarDal.DALIDENT

Namespace IOStudentGalmelio
    ''' <summary>
    ''' Loads and saves through the Habilitacoes1Ciclo header and its Habilitacoes1CicloNota child
    ''' rows.
    ''' </summary>
    Public Class Habilitation1Cycle
        ''' <summary>
        ''' An empty string means no header was found or supplied, and SaveHabilitation then treats
        ''' the object as having nothing to save.
        ''' </summary>
        Public Property HabilitationXML As String = ""
        ''' <summary>
        ''' Holds one XML string per child row, in the order the collection query returned them.
        ''' </summary>
        Public Property ListOfDisciplines As New List(Of String)
        ''' <summary>
        ''' Reads from the database at once; if the student has no header, both properties keep
        ''' their empty defaults.
        ''' </summary>
        Public Sub New(ByVal idStudent As Integer)
            FillXML(idStudent)
        End Sub

        ''' <summary>
        ''' Leaves both properties empty so they can be assigned from XML before SaveHabilitation is
        ''' called.
        ''' </summary>
        Public Sub New()
        End Sub

        Private Sub FillXML(ByVal idStudent As Integer)
            ' SubSonic loads the first row whose Fk_Aluno matches; if none matches, the object
            ' stays new and holds no real key.
            Dim tmpHab As New Habilitacoes1Ciclo(Habilitacoes1Ciclo.Columns.Fk_Aluno, idStudent)

            ' Child rows are only queried once a header exists, since a new object's key would not
            ' identify any saved header.
            If (Not (tmpHab.IsNew)) Then
                HabilitationXML = tmpHab.ToXML

                ' Selects only the child rows whose foreign key equals the loaded header's primary
                ' key.
                Dim tmpCollL As List(Of Habilitacoes1CicloNota) = (New Habilitacoes1CicloNotaCollection).Where(Habilitacoes1CicloNota.Columns.Fk_Habilitacoes1Ciclo, tmpHab.Pk_Habilitacoes1Ciclo).Load.ToList
                For Each tmpColl As Habilitacoes1CicloNota In tmpCollL
                    ListOfDisciplines.Add(tmpColl.ToXML)
                Next
            End If
        End Sub

        Public Sub SaveHabilitation(ByVal idStudent As Integer, userAndIp As String)
            ' An empty header aborts the whole save, child rows included, because every child
            ' needs the saved header's key.
            If (HabilitationXML = "") Then Exit Sub
            Dim tmpHab As Habilitacoes1Ciclo = FromXML(Of Habilitacoes1Ciclo)(New Habilitacoes1Ciclo(), HabilitationXML)
            ' The student id passed in replaces whatever Fk_Aluno the XML carried, so the same XML
            ' can be saved under another student.
            tmpHab.Fk_Aluno = idStudent
            ' Fk_Curriculo is set to 0 on every save, whatever value the XML held.
            tmpHab.Fk_Curriculo = 0
            ' The header must be saved before the loop below, because each child copies
            ' Pk_Habilitacoes1Ciclo from it after this call.
            tmpHab.Save(userAndIp)

            Dim tmpCollL As New Habilitacoes1CicloNotaCollection
            For Each disciplineXML As String In ListOfDisciplines
                Dim tmpColl As Habilitacoes1CicloNota = FromXML(Of Habilitacoes1CicloNota)(New Habilitacoes1CicloNota(), disciplineXML)
                ' Each child is relinked to the header just saved, overriding any header key
                ' stored in its XML.
                tmpColl.Fk_Habilitacoes1Ciclo = tmpHab.Pk_Habilitacoes1Ciclo
                tmpCollL.Add(tmpColl)
            Next
            ' All child rows go out in one batch; an empty ListOfDisciplines gives an empty batch
            ' after the header is still saved.
            tmpCollL.BatchSave(userAndIp)
        End Sub

    End Class
    ''' <summary>
    ''' Same flow as Habilitation1Cycle, against Habilitacoes2Ciclo and Habilitacoes2CicloNota.
    ''' </summary>
    Public Class Habilitation2Cycle
        Public Property HabilitationXML As String = ""
        Public Property ListOfDisciplines As New List(Of String)
        Public Sub New(ByVal idStudent As Integer)
            FillXML(idStudent)
        End Sub

        Public Sub New()
        End Sub

        Private Sub FillXML(ByVal idStudent As Integer)
            Dim tmpHab As New Habilitacoes2Ciclo(Habilitacoes2Ciclo.Columns.Fk_Aluno, idStudent)

            If (Not (tmpHab.IsNew)) Then
                HabilitationXML = tmpHab.ToXML

                Dim tmpCollL As List(Of Habilitacoes2CicloNota) = (New Habilitacoes2CicloNotaCollection).Where(Habilitacoes2CicloNota.Columns.Fk_Habilitacoes2Ciclo, tmpHab.Pk_Habilitacoes2Ciclo).Load.ToList
                For Each tmpColl As Habilitacoes2CicloNota In tmpCollL
                    ListOfDisciplines.Add(tmpColl.ToXML)
                Next
            End If
        End Sub

        Public Sub SaveHabilitation(ByVal idStudent As Integer, userAndIp As String)

            ' As in the first class, no header XML means neither the header nor any child row is
            ' written.
            If (HabilitationXML = "") Then Exit Sub

            Dim tmpHab As Habilitacoes2Ciclo = FromXML(Of Habilitacoes2Ciclo)(New Habilitacoes2Ciclo(), HabilitationXML)
            tmpHab.Fk_Aluno = idStudent
            tmpHab.Fk_Curriculo = 0
            ' Saved first so the key copied into each child below comes from this saved header.
            tmpHab.Save(userAndIp)

            Dim tmpCollL As New Habilitacoes2CicloNotaCollection
            For Each disciplineXML As String In ListOfDisciplines
                Dim tmpColl As Habilitacoes2CicloNota = FromXML(Of Habilitacoes2CicloNota)(New Habilitacoes2CicloNota(), disciplineXML)
                tmpColl.Fk_Habilitacoes2Ciclo = tmpHab.Pk_Habilitacoes2Ciclo
                tmpCollL.Add(tmpColl)
            Next
            tmpCollL.BatchSave(userAndIp)
        End Sub

    End Class

    ''' <summary>
    ''' Same flow against Habilitacoes2CicloCEF and Habilitacoes2CicloNotasCEF, except that Fk_Curso
    ''' is cleared on save in place of Fk_Curriculo.
    ''' </summary>
    Public Class Habilitation2CycleCEF
        Public Property HabilitationXML As String = ""
        Public Property ListOfDisciplines As New List(Of String)
        Public Sub New(ByVal idStudent As Integer)
            FillXML(idStudent)
        End Sub
        Public Sub New()
        End Sub
        Private Sub FillXML(ByVal idStudent As Integer)
            Dim tmpHab As New Habilitacoes2CicloCEF(Habilitacoes2CicloCEF.Columns.Fk_Aluno, idStudent)
            ' With no header found for the student, ListOfDisciplines stays empty.
            If (Not (tmpHab.IsNew)) Then
                HabilitationXML = tmpHab.ToXML
                Dim tmpCollL As List(Of Habilitacoes2CicloNotasCEF) = (New Habilitacoes2CicloNotasCEFCollection).Where(Habilitacoes2CicloNotasCEF.Columns.Fk_Habilitacoes2CicloCEF, tmpHab.Pk_Habilitacoes2CicloCEF).Load.ToList
                For Each tmpColl As Habilitacoes2CicloNotasCEF In tmpCollL
                    ListOfDisciplines.Add(tmpColl.ToXML)
                Next
            End If
        End Sub
        Public Sub SaveHabilitation(ByVal idStudent As Integer, userAndIp As String)
            If (HabilitationXML = "") Then Exit Sub
            Dim tmpHab As Habilitacoes2CicloCEF = FromXML(Of Habilitacoes2CicloCEF)(New Habilitacoes2CicloCEF(), HabilitationXML)
            tmpHab.Fk_Aluno = idStudent
            ' This type clears Fk_Curso to 0 instead of Fk_Curriculo.
            tmpHab.Fk_Curso = 0
            tmpHab.Save(userAndIp)
            Dim tmpCollL As New Habilitacoes2CicloNotasCEFCollection
            For Each disciplineXML As String In ListOfDisciplines
                Dim tmpColl As Habilitacoes2CicloNotasCEF = FromXML(Of Habilitacoes2CicloNotasCEF)(New Habilitacoes2CicloNotasCEF(), disciplineXML)
                ' Links each child through Fk_Habilitacoes2CicloCEF to the header saved above.
                tmpColl.Fk_Habilitacoes2CicloCEF = tmpHab.Pk_Habilitacoes2CicloCEF
                tmpCollL.Add(tmpColl)
            Next
            tmpCollL.BatchSave(userAndIp)
        End Sub
    End Class

    ''' <summary>
    ''' Same flow as Habilitation1Cycle, against Habilitacoes3Ciclo and Habilitacoes3CicloNota.
    ''' </summary>
    Public Class Habilitation3Cycle
        Public Property HabilitationXML As String = ""
        Public Property ListOfDisciplines As New List(Of String)
        Public Sub New(ByVal idStudent As Integer)
            FillXML(idStudent)
        End Sub

        Public Sub New()
        End Sub

        Private Sub FillXML(ByVal idStudent As Integer)
            Dim tmpHab As New Habilitacoes3Ciclo(Habilitacoes3Ciclo.Columns.Fk_Aluno, idStudent)

            If (Not (tmpHab.IsNew)) Then
                HabilitationXML = tmpHab.ToXML

                Dim tmpCollL As List(Of Habilitacoes3CicloNota) = (New Habilitacoes3CicloNotaCollection).Where(Habilitacoes3CicloNota.Columns.Fk_Habilitacoes3Ciclo, tmpHab.Pk_Habilitacoes3Ciclo).Load.ToList
                For Each tmpColl As Habilitacoes3CicloNota In tmpCollL
                    ListOfDisciplines.Add(tmpColl.ToXML)
                Next
            End If
        End Sub

        Public Sub SaveHabilitation(ByVal idStudent As Integer, userAndIp As String)
            If (HabilitationXML = "") Then Exit Sub
            Dim tmpHab As Habilitacoes3Ciclo = FromXML(Of Habilitacoes3Ciclo)(New Habilitacoes3Ciclo(), HabilitationXML)
            tmpHab.Fk_Aluno = idStudent
            tmpHab.Fk_Curriculo = 0
            ' Saved before the child loop so Pk_Habilitacoes3Ciclo is taken from the saved header.
            tmpHab.Save(userAndIp)
            Dim tmpCollL As New Habilitacoes3CicloNotaCollection
            For Each disciplineXML As String In ListOfDisciplines
                Dim tmpColl As Habilitacoes3CicloNota = FromXML(Of Habilitacoes3CicloNota)(New Habilitacoes3CicloNota(), disciplineXML)
                tmpColl.Fk_Habilitacoes3Ciclo = tmpHab.Pk_Habilitacoes3Ciclo
                tmpCollL.Add(tmpColl)
            Next
            tmpCollL.BatchSave(userAndIp)
        End Sub

    End Class

    ''' <summary>
    ''' Same flow against Habilitacoes3CicloCEF and Habilitacoes3CicloNotasCEF, clearing Fk_Curso
    ''' like the second-cycle CEF class.
    ''' </summary>
    Public Class Habilitation3CycleCEF
        Public Property HabilitationXML As String = ""
        Public Property ListOfDisciplines As New List(Of String)
        Public Sub New(ByVal idStudent As Integer)
            FillXML(idStudent)
        End Sub
        Public Sub New()
        End Sub
        Private Sub FillXML(ByVal idStudent As Integer)
            Dim tmpHab As New Habilitacoes3CicloCEF(Habilitacoes3CicloCEF.Columns.Fk_Aluno, idStudent)
            If (Not (tmpHab.IsNew)) Then
                HabilitationXML = tmpHab.ToXML
                Dim tmpCollL As List(Of Habilitacoes3CicloNotasCEF) = (New Habilitacoes3CicloNotasCEFCollection).Where(Habilitacoes3CicloNotasCEF.Columns.Fk_Habilitacoes3CicloCEF, tmpHab.Pk_Habilitacoes3CicloCEF).Load.ToList
                For Each tmpColl As Habilitacoes3CicloNotasCEF In tmpCollL
                    ListOfDisciplines.Add(tmpColl.ToXML)
                Next
            End If
        End Sub
        Public Sub SaveHabilitation(ByVal idStudent As Integer, userAndIp As String)
            If (HabilitationXML = "") Then Exit Sub
            Dim tmpHab As Habilitacoes3CicloCEF = FromXML(Of Habilitacoes3CicloCEF)(New Habilitacoes3CicloCEF(), HabilitationXML)
            tmpHab.Fk_Aluno = idStudent
            ' Fk_Curso is forced to 0 here, matching Habilitation2CycleCEF.
            tmpHab.Fk_Curso = 0
            tmpHab.Save(userAndIp)
            Dim tmpCollL As New Habilitacoes3CicloNotasCEFCollection
            For Each disciplineXML As String In ListOfDisciplines
                Dim tmpColl As Habilitacoes3CicloNotasCEF = FromXML(Of Habilitacoes3CicloNotasCEF)(New Habilitacoes3CicloNotasCEF(), disciplineXML)
                ' Each child row is tied to the header saved just above, whatever key its XML
                ' held.
                tmpColl.Fk_Habilitacoes3CicloCEF = tmpHab.Pk_Habilitacoes3CicloCEF
                tmpCollL.Add(tmpColl)
            Next
            tmpCollL.BatchSave(userAndIp)
        End Sub
    End Class

End Namespace
