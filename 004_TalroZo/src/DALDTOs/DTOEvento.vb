' Describes one event: its date, text, type, extra text lines, importance and start and end times.
' It can flatten itself into a seven-cell string row for spreadsheet output. The times stay as
' strings throughout.
Imports System.Runtime.CompilerServices
Imports TalroZo.EnsinoBasico
Imports MilaLia.Core.Extensions

Namespace DALDTOs
    Public Class DTOEvento
        Property Data As Date
        Property Texto As String
        Property Tipo As TalroZo.EnsinoBasico.ClassesEventos
        Property TextoAdicional As List(Of String)
        Property Importancia As TalroZo.EnsinoBasico.ImportanciaEventos
        Property HoraInicio As String
        Property HoraTermo As String


        Public Sub New(data As Date, texto As String, tipo As TalroZo.EnsinoBasico.ClassesEventos, textoAdicional As List(Of String), importancia As TalroZo.EnsinoBasico.ImportanciaEventos, horaInicio As String, horaTermo As String)
            Me.Data = data
            Me.Texto = texto
            Me.Tipo = tipo
            Me.TextoAdicional = textoAdicional
            Me.Importancia = importancia
            Me.HoraInicio = horaInicio
            Me.HoraTermo = horaTermo
        End Sub

        ''' <summary>
        ''' Cells come out in the order date, text, type description, extra lines joined by ";",
        ''' importance description, start time and end time. An empty TextoAdicional gives an empty
        ''' cell and {"a", "b"} gives "a;b". A TextoAdicional of Nothing makes String.Join throw.
        ''' </summary>
        Public Function LinhaParaExcel() As String()

            Return {Me.Data.To_ddmmyyyy_ZeroPadded, Me.Texto, Me.Tipo.GetDescription, String.Join(";", Me.TextoAdicional), Me.Importancia.GetDescription, Me.HoraInicio, Me.HoraTermo}
        End Function
    End Class

End Namespace
