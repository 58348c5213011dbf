Imports BriteRix.DALDTOs

Namespace DAL
Partial Public Class FaltasService

    ' The three trailing filters rest on the DTO's columns (PK_Modulo, FK_TipoFalta, FK_MotivoJustificacaoFalta);
    ' 0 / False (what the only caller, GalmelioApp's FaltasProfissional, passes) filters nothing.
    Public Function DaListaFaltasAlunoDisciplinaDiscriminado(ByVal IDEscola As Integer, ByVal IDTurma As Integer, ByVal ListaIDMatricula As List(Of Integer), ByVal IDDisciplina As Integer, ByVal DataInicio As DateTime, ByVal DataFim As DateTime, ByVal SoFaltasdoAnoLectivo As Boolean, ByVal IDCompFormacao As Integer, ByVal OrdemNaturalModulos As Boolean, ByVal IDModulo As Integer, ByVal IDTipoFalta As Integer, ByVal SoJustificadas As Boolean) As List(Of DTOFaltasAlunoDisciplinaDiscriminado)
        ' The overload with nine arguments runs the lookup, and the filters below work in memory
        ' on its whole result, so they never narrow what that call fetches.
        Dim lista = DaListaFaltasAlunoDisciplinaDiscriminado(IDEscola, IDTurma, ListaIDMatricula, IDDisciplina, DataInicio, DataFim, SoFaltasdoAnoLectivo, IDCompFormacao, OrdemNaturalModulos)
        ' The three conditions are joined with AND. For example, IDModulo 5, IDTipoFalta 0 and
        ' SoJustificadas True keep absences of any type in module 5 whose
        ' FK_MotivoJustificacaoFalta is above 0.
        Return lista.Where(Function(f) (IDModulo = 0 OrElse f.PK_Modulo = IDModulo) _
                               AndAlso (IDTipoFalta = 0 OrElse f.FK_TipoFalta = IDTipoFalta) _
                               AndAlso (Not SoJustificadas OrElse f.FK_MotivoJustificacaoFalta > 0)).ToList()
    End Function

End Class
End Namespace
