' Stores lists of analogous subjects, each entry holding a subject name, a year id and a list of
' subject names, through NewModelPersistence, with one global list and one list per user.
' Utilizador reads its user's list and, when nothing is stored, falls back to the Canonica list,
' which itself falls back to an empty list. Both Save methods replace the in-memory list and write
' it under the same key the constructor reads. GetDisciplinas supplies the distinct full subject
' names from the Disciplina table.
Imports DW
Imports Newtonsoft.Json
Imports MilaLia.Core
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Data

Namespace AnalogiaDisciplinas
    Public Class DisciplinasAnalogas
        Public Sub New()
        End Sub

        Public Property Disciplina As String

        Public Property IDAno As Integer

        Public Property Disciplinas As List(Of String)
    End Class

    Public Class Service

        Public Shared Function GetDisciplinas() As List(Of String)

            ' Selects the whole Disciplina table and reduces the first result table to the
            ' distinct values of the NomeExtenso column.
            Return DataTables.Distinct(Of String)(GalmelioDal.DALENSINOBASICO.DB.Select.From(GalmelioDal.DALENSINOBASICO.Disciplina.Schema).ExecuteDataSet.Tables(0), GalmelioDal.DALENSINOBASICO.Disciplina.Columns.NomeExtenso)
        End Function

        Public Class Utilizador

            Private Const KEY_PERFIX As String = "AnalogiaDisciplinas.Service.Utilizador"

            Private IDUtilizador As Int32

            Public Property Preferencias As List(Of DisciplinasAnalogas)


            Public Sub New(ByVal IDUtilizador As Int32)
                Me.IDUtilizador = IDUtilizador

                Dim DeSerialize As List(Of DisciplinasAnalogas) = NewModelPersistence.DeSerializeModel(Of List(Of DisciplinasAnalogas))(GetKey)
                If Not IsNothing(DeSerialize) Then
                    Preferencias = DeSerialize
                Else

                    ' A user with nothing stored starts from the current global list, which is not
                    ' written under the user's key until Save is called.
                    Dim Canonica As New Canonica

                    Preferencias = Canonica.Preferencias
                End If

            End Sub


            Public Sub Save(ByVal l As List(Of DisciplinasAnalogas))
                Me.Preferencias = l

                ' After this write, later instances for the same user id read this list instead of
                ' the global one.
                NewModelPersistence.SerializeModel(Preferencias, GetKey())
            End Sub

            Private Function GetKey() As String
                ' The key joins the prefix and the user id, e.g. user 42 gives
                ' "AnalogiaDisciplinas.Service.Utilizador#42".
                Return "{0}#{1}".FormatWith(KEY_PERFIX, Me.IDUtilizador)
            End Function
        End Class

        Public Class Canonica

            Private Const KEY_PERFIX As String = "AnalogiaDisciplinas.Service.Global_"

            Public Property Preferencias As List(Of DisciplinasAnalogas)

            Public Sub New()

                Dim DeSerialize As List(Of DisciplinasAnalogas) = NewModelPersistence.DeSerializeModel(Of List(Of DisciplinasAnalogas))(GetKey)
                If Not IsNothing(DeSerialize) Then
                    Preferencias = DeSerialize
                Else

                    ' With no stored global list, Preferencias is an empty list rather than
                    ' Nothing, so the fallback in Utilizador always receives a list.
                    Preferencias = New List(Of DisciplinasAnalogas)
                End If
            End Sub


            Public Sub Save(ByVal l As List(Of DisciplinasAnalogas))
                Me.Preferencias = l

                NewModelPersistence.SerializeModel(Preferencias, GetKey())
            End Sub

            Private Function GetKey() As String
                ' A single fixed key, so every Canonica instance reads and writes the same stored
                ' list.
                Return KEY_PERFIX
            End Function

        End Class

    End Class

End Namespace
