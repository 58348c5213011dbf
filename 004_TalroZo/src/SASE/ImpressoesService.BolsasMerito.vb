Imports MilaLia.Core.Extensions.Data

Namespace SASE
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' The counts of one row of the SS10 statistics for the given candidaturas, by position:
        ''' 0 NRepetentesA, 1 RepetentesA, 2 NRepetentesB, 3 RepetentesB, 4 DI, 5 Total, 6 LivrosA, 7 LivrosB,
        ''' 8 MaterialA, 9 MaterialB, 10 EmprestimoA, 11 EmprestimoB, 12 BolsasA, 13 BolsasB, 14 BolsasC,
        ''' 15 and 16 unused, 17 NRepetentesC, 18 RepetentesC, 19 LivrosC, 20 MaterialC, 21 EmprestimoC.
        ''' A candidatura's bracket (A, B, C) is the family-allowance bracket its tier stands for (difAF keys 1, 2, 3).
        ''' Books are counted when the tier has a bonus of type 5 for that year code and the pupil does not borrow
        ''' them (borrowers count under Emprestimo); material when it has one of type 2 (as ImprimeUtilizacao reads
        ''' them); merit grants when the candidatura's grant is in the awarded list.
        ''' </summary>
        Public Function CalculaTotaisAlunosABonificareBolsasMerito(Candidaturas As DataRow(), Bonificacoes As DataRow(), BolsasDeMeritoAtribuidas As List(Of Integer), difAF As Dictionary(Of Integer, List(Of Integer))) As List(Of Integer)
            Dim t As New List(Of Integer)(New Integer(21) {})
            If Candidaturas Is Nothing Then Return t

            ' (tier, year code) pairs that carry each bonus type.
            Dim livros As New HashSet(Of String)
            Dim material As New HashSet(Of String)
            If Bonificacoes IsNot Nothing Then
                For Each b As DataRow In Bonificacoes
                    Dim chave As String = b.Try("Fk_Escalao", 0) & "#" & b.Try("Fk_Ano", 0)
                    Select Case b.Try("Fk_Bonificacao", 0)
                        Case 5 : livros.Add(chave)
                        Case 2 : material.Add(chave)
                    End Select
                Next
            End If

            ' Index of each column by bracket (1 = A, 2 = B, 3 = C).
            Dim iNRep As Integer() = {0, 0, 2, 17}, iRep As Integer() = {0, 1, 3, 18}
            Dim iLivros As Integer() = {0, 6, 7, 19}, iMaterial As Integer() = {0, 8, 9, 20}
            Dim iEmprestimo As Integer() = {0, 10, 11, 21}, iBolsas As Integer() = {0, 12, 13, 14}

            For Each c As DataRow In Candidaturas
                t(5) += 1
                If c.Try("AlunoNEE", False) Then t(4) += 1
                Dim idEscalao As Integer = c.Try("Fk_Escalao", 0)
                Dim escalao As Integer = 0
                If difAF IsNot Nothing Then
                    For Each af In {1, 2, 3}
                        If difAF.ContainsKey(af) AndAlso difAF(af).Contains(idEscalao) Then escalao = af : Exit For
                    Next
                End If
                If escalao = 0 Then Continue For

                If c.Try("Repetente", False) Then t(iRep(escalao)) += 1 Else t(iNRep(escalao)) += 1
                Dim chave As String = idEscalao & "#" & c.Try("Fk_Ano", 0)
                If livros.Contains(chave) Then
                    If c.Try("EmprestimoLivros", False) Then t(iEmprestimo(escalao)) += 1 Else t(iLivros(escalao)) += 1
                End If
                If material.Contains(chave) Then t(iMaterial(escalao)) += 1
                Dim idBolsa As Integer = c.Try("N_BolsasMerito", 0)
                If idBolsa <> 0 AndAlso BolsasDeMeritoAtribuidas IsNot Nothing AndAlso BolsasDeMeritoAtribuidas.Contains(idBolsa) Then t(iBolsas(escalao)) += 1
            Next
            Return t
        End Function

        ''' <summary>The course-type label of the SS10 rows: 0 the other secondary courses, 1 the technological courses (codes 204 to 213), 2 the professional courses.</summary>
        Public Function GetTextoCursos(indexCurso As Integer) As String
            Select Case indexCurso
                Case 0 : Return " Científico-Humanísticos"
                Case 1 : Return " Tecnológicos"
                Case Else : Return " Profissionais"
            End Select
        End Function

    End Class
End Namespace
