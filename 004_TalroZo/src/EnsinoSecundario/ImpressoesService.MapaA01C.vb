Imports TalroZo.DALDTOs

Namespace EnsinoSecundario
    Partial Public Class ImpressoesService

        ''' <summary>
        ''' Map A01C for the class's students already read (GetDadosAlunosMapaA01C): one NotasPropostas
        ''' per enrolment, the term's end taken from the class's semesters or from lDatasPeriodo.
        ''' </summary>
        Public Function ImprimirMapaA01C(dtAlunos As DataTable,
                                    pkTurma As Integer,
                                    periodo As Integer,
                                    lDisciplinas As List(Of DTODisciplinasTurma),
                                    ordemProcesso As Boolean,
                                    anoLectivo As Integer,
                                    lDatasPeriodo As List(Of Date),
                                    ordenarAlfa As Boolean,
                                    nomeAbreviado As Boolean
                                    ) As List(Of NotasPropostas)
            If dtAlunos Is Nothing OrElse dtAlunos.Rows.Count = 0 Then Return New List(Of NotasPropostas)

            ' Rests on Semestres.AO1.ImprimeA01C, which builds these proposals from the same student query;
            ' only the term's end (its date to weigh a subject's situation) is taken from it.
            Dim dadosPeriodo = EnsinoBasico.Impressao.Helper.GetDatasSemestresOuPeriodos(pkTurma, periodo, lDatasPeriodo, True)
            Dim periodoOrg As New InovarDal.IdentOrmModel.OrganizacaoPeriodo With {.Inicio = dadosPeriodo.DataInicio, .Fim = dadosPeriodo.DataTermo}

            Return Semestres.AO1.ImprimeA01C(pkTurma, periodoOrg, lDisciplinas, ordemProcesso, anoLectivo, ordenarAlfa, nomeAbreviado)
        End Function

    End Class
End Namespace
