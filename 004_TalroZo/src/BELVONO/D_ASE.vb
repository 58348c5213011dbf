' Builds the default D_ASE rows. GetDefaults returns a new list that starts with a CreateEmpty
' entry, followed by three CreateInstance rows labelled A, B and C.
Imports SubSonic.Schema
Imports ServiceStack.OrmLite

Namespace BELVONO

    Public Class D_ASE
        Inherits DimensaoBase

#Region " Constructors "

        ''' <summary>
        ''' Default Constructor
        ''' </summary>
        Public Sub New()
        End Sub

#End Region

        Public Shared Function GetDefaults() As List(Of D_ASE)
            Dim lista = New List(Of D_ASE)()
            lista.Add(CreateEmpty(Of D_ASE)())
            ' For each of these rows, the first and third arguments are equal: 1, 2 and 3.
            lista.Add(CreateInstance(Of D_ASE)(1, "A", 1))
            lista.Add(CreateInstance(Of D_ASE)(2, "B", 2))
            lista.Add(CreateInstance(Of D_ASE)(3, "C", 3))
            Return lista
        End Function

    End Class

End Namespace
