' Carries an optional unit's module key, designation and workload, with the workload as a Double;
' the constructor sets all three.
Namespace DALDTOs
Public Class DTOUnidadesOpcionais

    Public Property Pk_Modulo As Integer

    Public Property Designacao As String

    Public Property Carga As Double

    Public Sub New(ByVal Pk_Modulo As Integer, ByVal Designacao As String, ByVal Carga As Double)
        Me.Pk_Modulo = Pk_Modulo
        Me.Designacao = Designacao
        Me.Carga = Carga
    End Sub
End Class
End Namespace
