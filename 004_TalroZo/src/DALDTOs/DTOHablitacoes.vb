' Holds one habilitation line for an enrolment: module, subject and subject key, certification
' flag, date as text, descriptive evaluation and a module type.
Namespace DALDTOs
    Public Class DTOHablitacoes


        Public Property Pk_Matricula As Integer
        Public Property Modulo As String
        Public Property Disciplina As String
        Public Property Certificacao As Boolean
        Public Property Data As String
        Public Property AvaliacaoDescritivas As String
        Public Property TipoModulo As String

        Public Property Fk_Disciplina As Integer

        ''' <summary>
        ''' The constructor writes the auto-properties' backing fields directly. TipoModulo is not
        ''' among its arguments, so it stays Nothing until assigned.
        ''' </summary>
        Public Sub New(ByVal Pk_Matricula As Integer, ByVal Modulo As String, ByVal Disciplina As String, ByVal Certificacao As Boolean, ByVal Data As String, AvaliacaoDescritivas As String, FkDisciplina As Integer)
            _Pk_Matricula = Pk_Matricula
            _Modulo = Modulo
            _Disciplina = Disciplina
            _Certificacao = Certificacao
            _Data = Data
            _AvaliacaoDescritivas = AvaliacaoDescritivas
            _Fk_Disciplina = FkDisciplina
        End Sub



    End Class
End Namespace
