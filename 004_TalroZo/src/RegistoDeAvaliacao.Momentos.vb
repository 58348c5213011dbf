''' <summary>
''' A subject's grades by assessment moment, for classes organised in semesters or other moments.
''' </summary>
Partial Public Class RegistoDeAvaliacao

    ''' <summary>One moment's grade of the subject: the moment, its grade, description and grade line (alínea).</summary>
    Public Class MomentoAvaliacao
        Public Property momento As InovarDal.IdentOrmModel.OrganizacaoPeriodo
        Public Property nota As String = ""
        Public Property descricao As String = ""
        Public Property idAlinea As Integer
    End Class

    ''' <summary>The grades by moment; empty for the records of term classes.</summary>
    Public Property Avaliacoes As New List(Of MomentoAvaliacao)

    ''' <summary>
    ''' The record of a subject graded by moments: as the term record, with no term grades, their
    ''' descriptions or grade lines (they go in Avaliacoes).
    ''' </summary>
    Sub New(ByVal Formacao As String, ByVal Disciplina As String, ByVal GrupoDisciplina As String, ByVal CIF As String, ByVal Exame As String, ByVal Final As String,
            ByVal Averbamento As Integer, ByVal IDHabilitacao As Integer, ByVal IDDisciplina As Integer, ByVal IDGrupo As Integer, ByVal IDTipo As Integer,
            ByVal IDLinhaMatricula As Integer, ByVal IDLinhaMatriculaNota As Integer, ByVal IDSituacao As Integer, ByVal NotaExameInterna As Integer,
            ByVal NotaExameExterna As Integer, ByVal DisciplinaSujeitaExame As Boolean, ByVal DisciplinaEnsArticulado As Boolean)
        Me.New(Formacao, Disciplina, GrupoDisciplina, "", "", "", "", "", "", 0, 0, 0, CIF, Exame, Final, Averbamento, IDHabilitacao, IDDisciplina, IDGrupo, IDTipo,
               IDLinhaMatricula, IDLinhaMatriculaNota, IDSituacao, NotaExameInterna, NotaExameExterna, DisciplinaSujeitaExame, DisciplinaEnsArticulado)
    End Sub

    ''' <summary>
    ''' Copies the grades of the moments that stand for the classic terms (PeriodoClassico 1 to 3)
    ''' into Aval1P to Aval3P, with their descriptions and grade lines, so the term rules read them.
    ''' </summary>
    Public Sub PreencheAvaliacoesDosPeriodos()
        For Each m In Avaliacoes
            If m.momento Is Nothing Then Continue For
            Select Case m.momento.PeriodoClassico
                Case 1 : Aval1P = m.nota : Aval1PDescricao = m.descricao : Alinea1P = m.idAlinea
                Case 2 : Aval2P = m.nota : Aval2PDescricao = m.descricao : Alinea2P = m.idAlinea
                Case 3 : Aval3P = m.nota : Aval3PDescricao = m.descricao : Alinea3P = m.idAlinea
            End Select
        Next
    End Sub

End Class
