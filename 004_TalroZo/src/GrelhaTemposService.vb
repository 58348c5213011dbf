' Loads and saves a timetable grid per school year, stored under "GrelhaTempos" followed by the
' year. When nothing is stored, it is built from the default teaching periods and padded with
' blank slots up to 20.
Imports TalroZo.EnsinoBasico
Imports BriteRix.NewModelPersistence
Imports InovarDal

Public Class GrelhaTemposService

    Public Shared Function Load(anoLetivo As Integer) As List(Of GrelhaTempos)
        Dim l As List(Of GrelhaTempos) = DeSerializeModel(Of List(Of GrelhaTempos))("GrelhaTempos" & anoLetivo)

        If l Is Nothing Then
            l = New List(Of GrelhaTempos)
            Dim anoLectivoService As New AnoLectivoService
            Dim lTempos As List(Of BriteRix.DALDTOs.DTOTemposLectivos) = anoLectivoService.DaListaTemposLectivosDefault
            For Each t In lTempos
                l.Add(New GrelhaTempos() With {.Inicio = t.HoraInicio, .Fim = t.HoraTermo})
            Next

            ' With 12 default periods, 8 blank slots are added. With more than 20, the count is
            ' negative, the loop does not run and nothing is cut.
            Dim numFaltam As Integer = 20 - lTempos.Count

            For i = 1 To numFaltam
                l.Add(New GrelhaTempos() With {.Inicio = "", .Fim = ""})
            Next
        End If

        Return l
    End Function

    Public Shared Sub Save(l As List(Of GrelhaTempos), anoLetivo As Integer)
        ' Writes under the same key Load reads, so later loads return this list instead of the
        ' defaults.
        SerializeModel(Of List(Of GrelhaTempos))(l, "GrelhaTempos" & anoLetivo)
    End Sub

End Class
