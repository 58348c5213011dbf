Namespace Entities

    ''' <summary>
    ''' A school year with the dates of its periods.
    ''' </summary>
    Public Class AcademicYear

        ''' <summary>The first and last day of a period.</summary>
        Public Class PeriodDate
            Public Property Inicio As Date
            Public Property Fim As Date

            Public Sub New(inicio As Date, fim As Date)
                Me.Inicio = inicio
                Me.Fim = fim
            End Sub

            Public Function Contains(day As Date) As Boolean
                Return day.Date >= Inicio.Date AndAlso day.Date <= Fim.Date
            End Function
        End Class

        Public Property Year As Integer
        Public Property Periods As Dictionary(Of PeriodsOrgEnum, PeriodDate)

        Public Sub New(year As Integer, periods As Dictionary(Of PeriodsOrgEnum, PeriodDate))
            Me.Year = year
            Me.Periods = If(periods, New Dictionary(Of PeriodsOrgEnum, PeriodDate))
        End Sub

        ''' <summary>
        ''' The dates of a moment under the class's organisation: the terms P1 to P3 for Periodos (and
        ''' Nenhum), the semesters for Semestres, the quarters for Trimestres. Nothing when the year has none.
        ''' </summary>
        Public Function GetPeriod(period As PeriodsEnum, org As TipoOrganizacao) As PeriodDate
            Dim key As PeriodsOrgEnum
            Select Case org
                Case TipoOrganizacao.Semestres
                    If period = PeriodsEnum.P1 Then
                        key = PeriodsOrgEnum.Semestre1
                    ElseIf period = PeriodsEnum.P2 Then
                        key = PeriodsOrgEnum.Semestre2
                    Else
                        Return Nothing
                    End If
                Case TipoOrganizacao.Trimestres
                    Select Case period
                        Case PeriodsEnum.P1 : key = PeriodsOrgEnum.Trimestre1
                        Case PeriodsEnum.P2 : key = PeriodsOrgEnum.Trimestre2
                        Case PeriodsEnum.P3 : key = PeriodsOrgEnum.Trimestre3
                        Case PeriodsEnum.P4 : key = PeriodsOrgEnum.Trimestre4
                        Case Else : Return Nothing
                    End Select
                Case Else
                    Select Case period
                        Case PeriodsEnum.P1 : key = PeriodsOrgEnum.P1
                        Case PeriodsEnum.P2 : key = PeriodsOrgEnum.P2
                        Case PeriodsEnum.P3 : key = PeriodsOrgEnum.P3
                        Case Else : Return Nothing
                    End Select
            End Select
            Dim result As PeriodDate = Nothing
            Periods.TryGetValue(key, result)
            Return result
        End Function

    End Class

End Namespace
