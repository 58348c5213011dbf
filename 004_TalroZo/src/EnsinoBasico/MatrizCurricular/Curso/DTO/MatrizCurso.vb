Imports TalroZo.EnsinoBasico.MatrizCurricular.Model

Namespace EnsinoBasico.MatrizCurricularCurso.DTO
    Public Class MatrizCurso
        Public Property PK_Disciplina As Integer
        Public Property PK_GrupoOpcaoDisciplinar As Integer
        Public Property NomeExtenso As String
        Public Property GrupoOpcaoDisciplinar As String
        ''' <summary>The course plan row of the subject, when the row exists (a subject added to classes).</summary>
        Public Property PK_MatrizCurricular As Integer
    End Class

    ''' <summary>
    ''' Classe para Utilização na mascara
    ''' </summary>
    Public Class MatrizDetalhadaCurso
        Public Property PK_Disciplina As Integer
        Public Property PK_GrupoOpcaoDisciplinar As Integer
        ''' <summary>
        ''' Not initialised, so it is Nothing until assigned.
        ''' </summary>
        Public Property DistribuicaoDisciplinar As IEnumerable(Of Tuple(Of Integer, Double))
        Public Property Ordem As Integer
        Public Property TipoAvaliacao As TipoAvaliacao

        Public Property PK_MatrizCurricular As Integer
        Public Property MostraDisciplinaNaPauta As Boolean
        ''' <summary>
        ''' Defaults to True, unlike MostraDisciplinaNaPauta, which starts False. A new object shows
        ''' in evaluation records unless this is cleared.
        ''' </summary>
        Public Property MostraEmRegistosAvaliacao As Boolean = True
    End Class
End Namespace
