' Holds one generic allowance line of a salary record: its key, the salary it belongs to, the
' allowance type, the fixed values, the absences, the absence discount and the final value. The
' constructor copies each argument into the matching property, whose name carries a leading
' underscore.
Namespace DALDTOs
Public Class DTOVencAbonoGenerico
    Public Property _PKVencimentoAbonoGenerico As Integer
    Public Property _FKVencimento As Integer
    Public Property _TipoAbono As String
    Public Property _ValorFixo As Double
    Public Property _ValorFixoR As Double
    Public Property _Faltas As Double
    Public Property _DescontoFaltas As Double
    Public Property _ValorFinal As Double

    Public Sub New(PKVencimentoAbonoGenerico As Integer, FKVencimento As Integer, TipoAbono As String, ValorFixo As Double, ValorFixoR As Double, Faltas As Double, DescontoFaltas As Double, ValorFinal As Double)
        _PKVencimentoAbonoGenerico = PKVencimentoAbonoGenerico
        _FKVencimento = FKVencimento
        _TipoAbono = TipoAbono
        _ValorFixo = ValorFixo
        _ValorFixoR = ValorFixoR
        _Faltas = Faltas
        _DescontoFaltas = DescontoFaltas
        _ValorFinal = ValorFinal

    End Sub
End Class
End Namespace
