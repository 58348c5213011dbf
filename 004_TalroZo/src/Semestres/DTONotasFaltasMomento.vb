Imports InovarDal.IdentOrmModel

Namespace Semestres
    ''' <summary>
    ''' One student's grade in one subject at one assessment moment (a period of the class's
    ''' organisation): the grade, its description and pass flag, the alinea given instead of a grade,
    ''' and the absences of the period (unjustified, justified, disciplinary) when they were asked for.
    ''' </summary>
    Public Class DTONotasFaltasMomento
        Public Property Periodo As OrganizacaoPeriodo
        Public Property Nota As String = ""
        Public Property NotaDescricao As String = ""
        Public Property NotaFantasia As String = ""
        Public Property NotaPositiva As Boolean
        Public Property IdAlinea As Integer
        Public Property AlineaValor As String = ""
        Public Property AlineaDescricao As String = ""
        Public Property FI As Integer
        Public Property FJ As Integer
        Public Property FD As Integer

        Public Sub New()
        End Sub

        Public Sub New(periodo As OrganizacaoPeriodo)
            Me.Periodo = periodo
        End Sub
    End Class
End Namespace
