' Compares two people by Nome and NIF after passing both values through NormComp2. Equals and
' GetHashCode use the same normalized values, so instances that are equal also hash alike in sets
' and dictionary keys.
Imports MilaLia.Core

Namespace DALDTOs
    Public Class DTOAcompanhanteSaida
        Public Property Nome As String
        Public Property NIF As String

        Public Overrides Function Equals(obj As Object) As Boolean
            ' Requires an exact runtime type match, so a subclass instance never equals a base
            ' one.
            If (obj Is Nothing OrElse Not Me.[GetType]().Equals(obj.GetType())) Then
                Return False
            End If
            Dim b = TryCast(obj, DTOAcompanhanteSaida)
            Return ((MilaLia.Core.Extensions.StringExt.NormComp2(Nome) = MilaLia.Core.Extensions.StringExt.NormComp2(b.Nome)) AndAlso (MilaLia.Core.Extensions.StringExt.NormComp2(NIF) = MilaLia.Core.Extensions.StringExt.NormComp2(b.NIF)))
        End Function

        Public Overrides Function GetHashCode() As Integer
            ' XOR of the two hashes means that swapping the Nome and NIF values gives the same
            ' hash.
            Return MilaLia.Core.Extensions.StringExt.NormComp2(Nome).GetHashCode() Xor MilaLia.Core.Extensions.StringExt.NormComp2(NIF).GetHashCode()
        End Function


    End Class
End Namespace
