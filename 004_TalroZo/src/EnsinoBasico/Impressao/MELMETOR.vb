Imports InovarDal.IdentOrmModel

Namespace EnsinoBasico.Impressao

    ''' <summary>
    ''' A student's evaluations of a term in a class organised in terms (EB232), as the semesters' MELMETOR lists those of
    ''' a moment: the term is taken as the moment its data are kept under in such classes (key and classic number = the
    ''' term, from the school year's start of the term to the end date given).
    ''' </summary>
    Public Class MELMETOR

        ''' <summary>
        ''' The rows of Semestres.Relatorios.MELMETOR.Listar for the term. dataTermo is the term's end (Date.MaxValue, no
        ''' cut-off: the school year's end of the term bounds the lessons and absences) and the cut-off of the "AM"
        ''' situation; dataMaxSituacaoEF, the cut-off of the secondary's EF/RF situations, is the one that listing works out
        ''' from the class's periods.
        ''' </summary>
        Public Function Listar(isSecundario As Boolean, pkTurma As Integer, pkMatricula As Integer, periodo As Integer, usaSumarios As Boolean, comParametros As Boolean,
                               todasAsDisciplinas As Boolean, comNotasInternas As Boolean, comAlineas As Boolean, dataTermo As Date, dataMaxSituacaoEF As Date) As DataTable
            Dim turma As New InovarDal.DALENSINOBASICO.Turma(pkTurma)
            Dim datas = New AnoLectivoService().DaDatasPeriodoAnoLectivo(periodo, turma.AnoLectivo)
            Dim momento As New OrganizacaoPeriodo With {
                .Id = periodo, .PeriodoClassico = periodo, .Designacao = periodo & "º Período", .DesignacaoCurta = periodo & "P",
                .Inicio = datas(0), .Fim = If(dataTermo = Date.MaxValue OrElse dataTermo = Date.MinValue, datas(1), dataTermo), .Ativo = True, .Base = True}
            Return New Semestres.Relatorios.MELMETOR().Listar(isSecundario, pkTurma, pkMatricula, momento, usaSumarios, comParametros, todasAsDisciplinas,
                                                              comNotasInternas, comAlineas, dataTermo)
        End Function

    End Class
End Namespace
