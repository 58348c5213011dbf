Imports TalroZo.DALDTOsPESSOAL

Namespace Pessoal
''' <summary>The teachers' career indices (the ten echelons of the Teaching Career Statute, Decree-Law 41/2012) and the next step.</summary>
Partial Public Class ProgressaoCarreiraService

    Private Shared ReadOnly IndicesCarreiraDocente As Integer() = {167, 188, 205, 218, 235, 245, 272, 299, 340, 370}

    ''' <summary>The teachers' career index at or above the one given (an index off the career is taken to the next echelon's); the top one above it.</summary>
    Public Function Get_IndiceSuperiorDocente(ByVal Indice As Integer, ByVal Ano As Integer) As Integer
        For Each I As Integer In IndicesCarreiraDocente
            If I >= Indice Then Return I
        Next
        Return IndicesCarreiraDocente.Last()
    End Function

    ''' <summary>
    ''' The next career step of a person: for teachers the next echelon's index and its base pay in the year (the
    ''' year's pay table); others, and teachers at the top, keep their index and pay.
    ''' </summary>
    Public Function GenerateValores_Docente_NaoDocente(ByVal Docente As Boolean, ByVal Indice As Integer, ByVal VencimentoBaseAtual As Double, ByVal Ano As Integer,
                                                       ByVal FKPessoal As Integer, ByVal AnoLetivo As Object) As DTOPessoalProgressaoCarreira
        Dim NovoIndice As Integer = Indice
        Dim NovoVencimento As Double = VencimentoBaseAtual
        If Docente Then
            Dim Pos As Integer = Array.IndexOf(IndicesCarreiraDocente, Get_IndiceSuperiorDocente(Indice, Ano))
            If Pos >= 0 AndAlso Pos < IndicesCarreiraDocente.Length - 1 AndAlso IndicesCarreiraDocente(Pos) = Indice Then Pos += 1
            NovoIndice = IndicesCarreiraDocente(Math.Max(Pos, 0))
            NovoVencimento = (New VencimentosServiceNew2).GetVencBaseDoIndiceDoAno_Docente(Ano, NovoIndice, VencimentoBaseAtual)
        End If
        Return New DTOPessoalProgressaoCarreira(0, FKPessoal, 0, "", Docente, Indice, VencimentoBaseAtual, 0, "", NovoIndice, NovoVencimento, "", 0, 0, 0,
                                                GLOBAL_.UtilService.Arredonda(NovoVencimento - VencimentoBaseAtual, 2), 0, 0, True, Docente)
    End Function

End Class
End Namespace
