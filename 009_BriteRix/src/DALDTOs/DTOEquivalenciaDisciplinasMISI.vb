' Links a subject's key and name to its Cod_ME code and its MISI parameter string. All four values
' come in through the one constructor, which does no checking.
Imports SubSonic
Imports BriteRix.DALSubSonic

Namespace DALDTOs

    Public Class DTOEquivalenciaDisciplinasMISI
        Property PK_Disciplina As Integer
        Property Nome_Disciplina As String
        Property Cod_ME As String
        Property Parametro_DisciplinaMISI As String

        Sub New(ByVal PKDisciplina As Integer, ByVal NomeDisciplina As String, ByVal CodME As String, ByVal ParametroDisciplinaMISI As String)
            _PK_Disciplina = PKDisciplina
            _Nome_Disciplina = NomeDisciplina
            _Cod_ME = CodME
            _Parametro_DisciplinaMISI = ParametroDisciplinaMISI
        End Sub
    End Class
End Namespace
