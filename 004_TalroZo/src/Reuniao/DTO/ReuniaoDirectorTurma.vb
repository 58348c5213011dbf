' Plain data holder for an integer key, a date, a text time, attachment bytes with their file
' name, and another integer key.
Imports System
Namespace Reuniao.DTO
    Public Class ReuniaoDirectorTurma
        Public Property Pk_EquipaPedagogicaActas As Integer
        Public Property Data As Date
        ''' <summary>
        ''' Kept as text, apart from Data, so no time format is enforced here.
        ''' </summary>
        Public Property Hora As String
        Public Property Anexo As Byte()
        Public Property NomeFicheiroAnexo As String
        Public Property Fk_CalendarioReunioes As Integer

    End Class
End Namespace
