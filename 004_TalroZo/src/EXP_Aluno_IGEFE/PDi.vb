Namespace EXP_Aluno_IGEFE
''' <summary>A subject of a student in the IGeFE student export (its subject code, as the class export's PDscpl names it).</summary>
Public Class PDi
    Public Sub New(ByVal coddscpl As String)
        Me.cod_dscpl = coddscpl
    End Sub
    Public Property cod_dscpl As String
End Class

''' <summary>A class group of a student in the IGeFE student export (its class code, as the teachers' export's PTrmSl names it).</summary>
Public Class TrmPAlu
    Public Sub New(ByVal ctrmsl As String)
        Me.c_trm_sl = ctrmsl
    End Sub
    Public Property c_trm_sl As String
End Class
End Namespace
