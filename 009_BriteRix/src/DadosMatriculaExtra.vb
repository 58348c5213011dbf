' Wraps an enrolment's extra-data string: a serialized string-to-string dictionary whose
' lunch-exit entry holds a second serialized day-to-flag dictionary. The constructor deserializes
' the outer dictionary and then loads the lunch-exit days. It falls back to Monday through
' Saturday, all False, when the entry is missing or empty. Serialize rebuilds the string from the
' current SaidasParaAlmoco only.
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Namespace GLOBAL_
    Public Class DadosMatriculaExtra

        Public Enum Extras
            SaidaParaAlmoco
        End Enum

        Private Sub LoadSaidaParaAlmoco()
            ' The dictionary key is the enum value's description, the same key that Serialize
            ' writes.
            Dim strSaidaParaAlmoco = DicExtras.Try(Extras.SaidaParaAlmoco.GetDescription, "")
            If strSaidaParaAlmoco = "" Then
                CriaDicSaidasParaAlmocoDefault()
            Else
                SaidasParaAlmoco = strSaidaParaAlmoco.Deserialize(Of Dictionary(Of DayOfWeek, Boolean))()
                ' An entry that deserializes to Nothing becomes an empty dictionary, not the
                ' six-day default.
                If SaidasParaAlmoco Is Nothing Then
                    SaidasParaAlmoco = New Dictionary(Of DayOfWeek, Boolean)
                End If
            End If
        End Sub

        Public Property SaidasParaAlmoco As Dictionary(Of DayOfWeek, Boolean)

        Private DicExtras As New Dictionary(Of String, String)


        ''' <summary>
        ''' Sets every day already present in the parsed data to the given flag. Days missing from
        ''' that data stay missing, and Sunday is absent in the default.
        ''' </summary>
        Public Shared Function MarcaDesmarcaTodosDias(extra As String, marca As Boolean) As String
            Dim m As New DadosMatriculaExtra(extra)
            Dim dic As New Dictionary(Of DayOfWeek, Boolean)
            For Each i In m.SaidasParaAlmoco
                dic(i.Key) = marca
            Next
            m.SetSaidaAlmoco(dic)
            Return m.Serialize
        End Function


        Public Sub New(extra As String)
            ' When the string is Nothing, DicExtras keeps its initial empty dictionary, so the
            ' defaults apply.
            If extra IsNot Nothing Then
                DicExtras = extra.Deserialize(Of Dictionary(Of String, String))()
            End If
            LoadSaidaParaAlmoco()
        End Sub


        Public Sub SetSaidaAlmoco(dicSaidas As Dictionary(Of DayOfWeek, Boolean))
            SaidasParaAlmoco = dicSaidas
        End Sub

        ''' <summary>
        ''' Sunday is deliberately left out, so a fresh record has six days.
        ''' </summary>
        Private Sub CriaDicSaidasParaAlmocoDefault()
            SaidasParaAlmoco = New Dictionary(Of DayOfWeek, Boolean)
            SaidasParaAlmoco(DayOfWeek.Monday) = False
            SaidasParaAlmoco(DayOfWeek.Tuesday) = False
            SaidasParaAlmoco(DayOfWeek.Wednesday) = False
            SaidasParaAlmoco(DayOfWeek.Thursday) = False
            SaidasParaAlmoco(DayOfWeek.Friday) = False
            SaidasParaAlmoco(DayOfWeek.Saturday) = False
        End Sub

        Public Function GetNomeDia(dia As DayOfWeek) As String
            Select Case dia
                Case DayOfWeek.Sunday
                    Return "Domingo"
                Case DayOfWeek.Monday
                    Return "Segunda-Feira"
                Case DayOfWeek.Tuesday
                    Return "Terça-Feira"
                Case DayOfWeek.Wednesday
                    Return "Quarta-Feira"
                Case DayOfWeek.Thursday
                    Return "Quinta-Feira"
                Case DayOfWeek.Friday
                    Return "Sexta-Feira"
                Case DayOfWeek.Saturday
                    Return "Sábado"
            End Select
            ' Reached only for values outside the seven DayOfWeek members.
            Return ""
        End Function


        Public Function Serialize() As String
            ' The output holds only the lunch-exit entry, so other entries read into DicExtras are
            ' not carried over.
            Dim dic As New Dictionary(Of String, String)
            dic(Extras.SaidaParaAlmoco.GetDescription) = WcfSerialization.Serialize(SaidasParaAlmoco)
            Return dic.Serialize
        End Function


    End Class
End Namespace
