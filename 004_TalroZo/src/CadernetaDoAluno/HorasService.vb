' Turns schedule DTOs into a de-duplicated list of Horas values, each keeping a row's start and
' end hour text and its start and end dates.
Imports TalroZo.DALDTOs

Namespace CadernetaDoAluno
    Public Class HorasService
        Public Shared Function DaListaDeHoras(ByVal l As List(Of DTOHorario)) As List(Of Horas)
            Dim lista = New List(Of Horas)
            For Each d In l
                lista.Add(New Horas(d.HoraInicio, d.HoraTermo, d.DataInicio(), d.DataTermo()))
            Next
            ' Distinct relies on the structure's default field-by-field equality, so rows that
            ' share all four values collapse to the first one, and input order is kept.
            Return lista.Distinct.ToList
        End Function

        Public Structure Horas
            Public Property HoraInicio As String
            Public Property HoraTermo As String
            Public Property DataInicio As DateTime
            Public Property DataTermo As DateTime
            Public Sub New(horaInicio As String, horaTermo As String, dataInicio As DateTime, dataTermo As DateTime)
                Me.HoraInicio = horaInicio
                Me.HoraTermo = horaTermo
                Me.DataInicio = dataInicio
                Me.DataTermo = dataTermo
            End Sub
        End Structure
    End Class
End Namespace
