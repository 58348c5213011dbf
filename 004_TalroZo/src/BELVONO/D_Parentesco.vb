' Supplies the default D_Parentesco rows. GetDefaults returns a new list with a CreateEmpty entry
' first and eleven CreateInstance rows after it, twelve in all.
Imports SubSonic.Schema
Imports ServiceStack.OrmLite

Namespace BELVONO

    Public Class D_Parentesco
        Inherits DimensaoBase

        Public Shared Function GetDefaults() As List(Of D_Parentesco)
            Dim lista = New List(Of D_Parentesco)()
            lista.Add(CreateEmpty(Of D_Parentesco)())
            lista.Add(CreateInstance(Of D_Parentesco)(1, "Pai", 1))
            lista.Add(CreateInstance(Of D_Parentesco)(2, "Mãe", 2))
            lista.Add(CreateInstance(Of D_Parentesco)(3, "Avô", 3))
            lista.Add(CreateInstance(Of D_Parentesco)(4, "Avó", 4))
            lista.Add(CreateInstance(Of D_Parentesco)(5, "Irmão", 5))
            lista.Add(CreateInstance(Of D_Parentesco)(6, "Irmã", 6))
            lista.Add(CreateInstance(Of D_Parentesco)(7, "Tio", 7))
            lista.Add(CreateInstance(Of D_Parentesco)(8, "Tia", 8))
            lista.Add(CreateInstance(Of D_Parentesco)(9, "Próprio", 9))
            lista.Add(CreateInstance(Of D_Parentesco)(10, "Tutor", 10))
            ' Up to this row the first and third arguments match. This last row breaks that
            ' pattern with 99 as its first argument, while its third argument, 11, stays
            ' consecutive.
            lista.Add(CreateInstance(Of D_Parentesco)(99, "Outro", 11))
            Return lista
        End Function

    End Class

End Namespace
