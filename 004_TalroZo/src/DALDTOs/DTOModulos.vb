' Describes a module as used in a class: the class-module key, the base module key, the unit name,
' hours and teacher as text, the type and the unit code.
Namespace DALDTOs
    Public Class DTOModulos
        Public Property Fk_Modulo As Integer
        Public Property Pk_ModuloTurma As Integer
        Public Property Unidade As String
        Public Property Horas As String
        Public Property Professor As String
        Public Property TipoModulo As String
        Public Property CodUnidade As String
        ''' <summary>
        ''' Pk_Modulo fills Pk_ModuloTurma and Fk_ModuloBase fills Fk_Modulo. The first argument is
        ''' therefore the class-level key, not the base module key.
        ''' </summary>
        Public Sub New(ByVal Pk_Modulo As Integer, Fk_ModuloBase As Integer, ByVal Unidade As String, ByVal Horas As String, ByVal Professor As String, Tipo As String, codUnidade As String)
            Me.Pk_ModuloTurma = Pk_Modulo
            Me.Fk_Modulo = Fk_ModuloBase
            Me.Unidade = Unidade
            Me.Horas = Horas
            Me.Professor = Professor
            Me.TipoModulo = Tipo
            Me.CodUnidade = codUnidade
        End Sub
    End Class
End Namespace
