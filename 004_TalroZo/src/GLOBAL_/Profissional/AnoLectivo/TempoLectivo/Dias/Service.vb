' Works out which dates count as school days for a class in the professional course, overriding
' the basic-education day service. If the school uses semesters and the class's school year starts
' at or after the first semester year, the dates come from the class's semester periods. Otherwise
' they come from the class's own three period dates, or from the school year's periods when those
' are not configured. Every day of the class's FCT periods is then taken out. The constructors
' store the school year and class id that both methods read.
Imports ServiceStack.Common.Extensions

Imports InovarDAL.DataStructRegular
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Shared
Imports IdentDAL = InovarDal.DALIDENT
Imports ProfissionalDAL = BriteRix.DAL

Namespace GLOBAL_.Profissional.AnoLectivo.TempoLectivo.Dias
    Public Class Service : Inherits TalroZo.EnsinoBasico.AnoLectivo.TempoLectivo.Dias.Service

        Public Sub New(ByVal anoLectivo As Integer)
            MyBase.New(anoLectivo)
        End Sub

        Public Sub New(ByVal anoLectivo As Integer, ByVal idTurma As Integer)
            MyBase.New(anoLectivo, idTurma)
        End Sub

#Region "Dias Lectivos"

        ''' <summary>
        ''' The class's school year is read from the class row itself, not from the constructor's
        ''' year, so the semester check follows the class's own year.
        ''' </summary>
        Protected Friend Overrides Function ListarDatasLectivasTurma() As List(Of Date)

            Dim servicoDados = DadosExtraTurmaFactory.GetService(AppItem.Profissional)

            Dim dadosExtra = servicoDados.Get(Of ConfigTurmaAvaliacaoSemestres)(Me._IdTurma)
            Dim configEscola = New IdentDAL.Escola(1)

            Dim anoLectivoDaTurma = ProfissionalDAL.DB.Select(ProfissionalDAL.Turma.Columns.AnoLectivo) _
                                    .From(ProfissionalDAL.Turma.Schema) _
                                    .Where(ProfissionalDAL.Turma.Columns.Pk_Turma).IsEqualTo(Me._IdTurma) _
                                    .ExecuteScalar(Of Integer)

#Region "Tem semestres"
            ' In semester mode the result is final: an invalid or missing semester organisation
            ' gives an empty list, not a fallback, and FCT days are not removed.
            If configEscola.UsaSemestres AndAlso anoLectivoDaTurma >= configEscola.AnoInicialSemestres Then
                If dadosExtra IsNot Nothing AndAlso dadosExtra.IsOrganizacaoValida Then
                    Return Me.ListarDatasLectivasCommon(dadosExtra.Periodos)
                Else
                    Return New List(Of Date)
                End If
            End If
#End Region

            Dim dadosExtraAvaliacao = (New DadosExtraTurmaProfissionalService()).Get(Of ConfigTurmaAvaliacao)(_IdTurma)

            Dim datasPeriodos As List(Of Date), datasFerias As List(Of Date)

            Dim inicio1 As Date, fim1 As Date, inicio2 As Date, fim2 As Date, inicio3 As Date, fim3 As Date

            ' When the class has no period dates configured, the school year's three periods are
            ' used instead.
            If dadosExtraAvaliacao.VerificaSeTemDatasPeriodosPorConfigurar() Then
                datasPeriodos = Me.ListarDatasLectivas()
            Else
                inicio1 = dadosExtraAvaliacao.Inicio1P
                fim1 = dadosExtraAvaliacao.Fim1P
                inicio2 = dadosExtraAvaliacao.Inicio2P
                fim2 = dadosExtraAvaliacao.Fim2P
                inicio3 = dadosExtraAvaliacao.Inicio3P
                fim3 = dadosExtraAvaliacao.Fim3P

                datasPeriodos = Me.ListarDatasLectivasCommon(inicio1, fim1, inicio2, fim2, inicio3, fim3)
            End If

#Region "Obter as datas das férias"

            datasFerias = New List(Of Date)
            Dim minDate = New DateTime(1900, 1, 1)

            Dim periodosFerias = ProfissionalPeriodosFCTService.DaPeriodosFCTDaTurma(_IdTurma)

            For Each periodo In periodosFerias

                ' A bound equal to 1900-01-01 marks an unset date, so that FCT period adds no
                ' days.
                If {periodo.Value.Item1, periodo.Value.Item2}.Contains(minDate) Then Continue For

                ' The loop runs from 0 to the day count, so both ends are included. For example, 3
                ' March to 5 March gives a count of 2 and adds the 3rd, 4th and 5th. If the end is
                ' before the start, the count is negative and nothing is added.
                Dim minDias = DateDiff(DateInterval.Day, periodo.Value.Item1, periodo.Value.Item2)

                For i = 0 To minDias
                    datasFerias.Add(periodo.Value.Item1.AddDays(i).Date)
                Next

            Next

#End Region

            ' Except works as a set operation, so the result also has no repeated dates.
            Return datasPeriodos.Except(datasFerias).ToList()

        End Function

        Protected Friend Overrides Function ListarDatasLectivas() As List(Of Date)

            ' Entries 1, 2 and 3 are read as the start and end of the first, second and third
            ' periods.
            Dim datasPeriodos = ProfissionalAnoLectivoService.DaDatasPeriodosAnoLectivo(Me._AnoLectivo)

            Return Me.ListarDatasLectivasCommon(datasPeriodos(1).Item1, datasPeriodos(1).Item2, datasPeriodos(2).Item1, datasPeriodos(2).Item2, datasPeriodos(3).Item1, datasPeriodos(3).Item2)

        End Function

#End Region

    End Class

End Namespace
