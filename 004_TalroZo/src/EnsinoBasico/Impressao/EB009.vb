Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico.Impressao

    ''' <summary>
    ''' The class list (one row per enrolment: number, name, age, birth date, year, level, situation, repeater, ASE,
    ''' special needs), as EB009E builds it without its religious-education and PLNM markers.
    ''' </summary>
    Public Class EB009

        ''' <summary>
        ''' ordenar False keeps the query's order. paraProfissional names the year as the vocational course's
        ''' curricular year (1º to 3º Ano, BriteRix's GetDescricaoAnoCurricular) instead of the school year.
        ''' </summary>
        Public Function Listar(pkTurma As Integer, anoLectivo As Integer, ordemProcesso As Boolean, diaContagemDN As Integer, nomeAbreviado As Boolean, ordenar As Boolean, paraProfissional As Boolean) As DataTable
            Dim dt = (New EB009E()).Listar(pkTurma, anoLectivo, ordemProcesso, diaContagemDN, nomeAbreviado, ordenar, False, False)
            If paraProfissional Then
                Dim anoCurricular = BriteRix.DAL.UtilService.GetDescricaoAnoCurricular(New Turma(pkTurma).Fk_Ano, True)
                If anoCurricular <> "" Then
                    For Each r As DataRow In dt.Rows
                        r("Ano") = anoCurricular
                    Next
                    dt.AcceptChanges()
                End If
            End If
            Return dt
        End Function

    End Class

    ''' <summary>The class list of EB009E with its religious-education marker as asked (EMR column) and no PLNM marker.</summary>
    Public Class EB009B

        Public Function Listar(idTurma As Integer, anoLectivo As Integer, ordemProcesso As Boolean, comEMR As Boolean, diaContagemDN As Integer, nomeAbreviado As Boolean, ordenar As Boolean) As DataTable
            ' the one flag no caller names (EB058B passes False) is read as EB009E's first extra marker, religious education
            Return (New EB009E()).Listar(idTurma, anoLectivo, ordemProcesso, diaContagemDN, nomeAbreviado, ordenar, comEMR, False)
        End Function

    End Class

End Namespace
