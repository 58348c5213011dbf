' Declares the school-bus transport type and a record tying an enrolment key to per-day bus and
' stop keys plus schedule and place text. AutocarroEscolar only forwards its constructor values to
' Transporte. MatriculaTransporte is a plain data holder whose constructor copies its arguments
' into properties, with no validation or logic.
Namespace Transportes

    ''' <summary>
    ''' Adds no members of its own, so any behaviour and storage for the three constructor values
    ''' comes from Transporte.
    ''' </summary>
    Public Class AutocarroEscolar
        Inherits Transporte

        Public Sub New(pk As Integer, codigo As String, designacao As String)
            MyBase.New(pk, codigo, designacao)
        End Sub
    End Class

    ''' <summary>
    ''' All properties are public and settable, so values can change after construction without any
    ''' check.
    ''' </summary>
    Public Class MatriculaTransporte
        Public Property PK_MatriculaTransporte As Integer
        Public Property FK_Matricula As Integer
        ''' <summary>
        ''' Bus and stop keys come in pairs, one pair per suffix Segunda through Sexta, so each
        ''' suffix can hold a different bus and stop.
        ''' </summary>
        Public Property FK_AutocarroEscolarSegunda As Integer
        Public Property FK_ParagemAutocarroSegunda As Integer
        Public Property FK_AutocarroEscolarTerca As Integer
        Public Property FK_ParagemAutocarroTerca As Integer
        Public Property FK_AutocarroEscolarQuarta As Integer
        Public Property FK_ParagemAutocarroQuarta As Integer
        Public Property FK_AutocarroEscolarQuinta As Integer
        Public Property FK_ParagemAutocarroQuinta As Integer
        Public Property FK_AutocarroEscolarSexta As Integer
        Public Property FK_ParagemAutocarroSexta As Integer
        ''' <summary>
        ''' The text fields are stored exactly as given, so Nothing or empty strings pass through
        ''' unchanged.
        ''' </summary>
        Public Property HorarioManha As String
        Public Property HorarioTarde_1 As String
        Public Property HorarioTarde_2 As String
        Public Property Paragem As String
        Public Property Localidade As String


        ''' <summary>
        ''' Arguments are positional and many share type Integer, so swapping two keys still
        ''' compiles yet stores wrong data; callers must keep this exact order.
        ''' </summary>
        Public Sub New(pK_MatriculaTransporte As Integer, fK_Matricula As Integer, fK_AutocarroEscolarSegunda As Integer, fK_ParagemAutocarroSegunda As Integer, fK_AutocarroEscolarTerca As Integer, fK_ParagemAutocarroTerca As Integer, fK_AutocarroEscolarQuarta As Integer, fK_ParagemAutocarroQuarta As Integer, fK_AutocarroEscolarQuinta As Integer, fK_ParagemAutocarroQuinta As Integer, fK_AutocarroEscolarSexta As Integer, fK_ParagemAutocarroSexta As Integer, horarioManha As String, horarioTarde_1 As String, horarioTarde_2 As String, paragem As String, localidade As String)
            Me.PK_MatriculaTransporte = pK_MatriculaTransporte
            Me.FK_Matricula = fK_Matricula
            Me.FK_AutocarroEscolarSegunda = fK_AutocarroEscolarSegunda
            Me.FK_ParagemAutocarroSegunda = fK_ParagemAutocarroSegunda
            Me.FK_AutocarroEscolarTerca = fK_AutocarroEscolarTerca
            Me.FK_ParagemAutocarroTerca = fK_ParagemAutocarroTerca
            Me.FK_AutocarroEscolarQuarta = fK_AutocarroEscolarQuarta
            Me.FK_ParagemAutocarroQuarta = fK_ParagemAutocarroQuarta
            Me.FK_AutocarroEscolarQuinta = fK_AutocarroEscolarQuinta
            Me.FK_ParagemAutocarroQuinta = fK_ParagemAutocarroQuinta
            Me.FK_AutocarroEscolarSexta = fK_AutocarroEscolarSexta
            Me.FK_ParagemAutocarroSexta = fK_ParagemAutocarroSexta
            Me.HorarioManha = horarioManha
            Me.HorarioTarde_1 = horarioTarde_1
            Me.HorarioTarde_2 = horarioTarde_2
            Me.Paragem = paragem
            Me.Localidade = localidade
        End Sub
    End Class

End Namespace
