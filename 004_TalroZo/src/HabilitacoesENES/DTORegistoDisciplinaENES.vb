' Holds one record with nine Integer fields and three String fields: Situacao, CC and LinhaTxt.
' The constructor takes them in the same order as the properties are declared.
Namespace HabilitacoesENES
    Public Class DTORegistoDisciplinaENES

        ''' <summary>
        ''' As Integers, these fields start at 0 and can never be Nothing; only the String fields
        ''' can.
        ''' </summary>
        Property Nota10 As Integer
        Property Nota11 As Integer
        Property Nota12 As Integer
        Property AnoLectivo As Integer
        Property CIF As Integer
        Property Exame1 As Integer
        Property Exame2 As Integer
        Property Situacao As String
        Property Final As Integer
        Property FinalA As Integer
        Property CC As String
        Property LinhaTxt As String

        ''' <summary>
        ''' The arguments are positional and mostly Integer, so swapping Exame1 with Exame2, or
        ''' Final with FinalA, still compiles. Callers must keep this exact order.
        ''' </summary>
        Public Sub New(Nota10 As Integer, Nota11 As Integer, Nota12 As Integer, AnoLectivo As Integer, CIF As Integer, Exame1 As Integer, Exame2 As Integer, Situacao As String, Final As Integer, FinalA As Integer, CC As String, LinhaTxt As String)
            Me.Nota10 = Nota10
            Me.Nota11 = Nota11
            Me.Nota12 = Nota12
            Me.AnoLectivo = AnoLectivo
            Me.CIF = CIF
            Me.Exame1 = Exame1
            Me.Exame2 = Exame2
            Me.Situacao = Situacao
            Me.Final = Final
            Me.FinalA = FinalA
            Me.CC = CC
            Me.LinhaTxt = LinhaTxt
        End Sub
    End Class
End Namespace
