Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace DALDTOsPESSOAL
''' <summary>
''' Orders DTOVencimentoDescontoCGA entries as an IComparer, first by effective date and then by
''' situation code, with empty strings sorting lowest.
''' </summary>
Public Class ComparadorDTODescontosCGA

    Implements IComparer(Of DTOVencimentoDescontoCGA)
    ''' <summary>
    ''' Sorts by effective date, with an empty date first. Entries on the same date are ordered by
    ''' situation code, with an empty code first.
    ''' </summary>
    Public Function Compare(ByVal x As DTOVencimentoDescontoCGA, ByVal y As DTOVencimentoDescontoCGA) As Integer Implements System.Collections.Generic.IComparer(Of DTOVencimentoDescontoCGA).Compare

        ' The dates are matched as raw text here, so the situation code only breaks ties when both
        ' date strings are identical.
        If x.Data_Efeito = y.Data_Efeito Then
            If x.Codigo_Situacao = y.Codigo_Situacao Then
                Return 0
            ElseIf x.Codigo_Situacao = "" Then
                Return -1
            ElseIf y.Codigo_Situacao = "" Then
                Return 1
            ElseIf x.Codigo_Situacao > y.Codigo_Situacao Then
                Return 1
            ElseIf x.Codigo_Situacao < y.Codigo_Situacao Then
                Return -1
            End If
        End If
        If x.Data_Efeito = "" Then
            Return -1
        ElseIf y.Data_Efeito = "" Then
            Return 1
        ElseIf UtilService.CDateMinha(x.Data_Efeito) > UtilService.CDateMinha(y.Data_Efeito) Then
            Return 1
        ElseIf UtilService.CDateMinha(x.Data_Efeito) < UtilService.CDateMinha(y.Data_Efeito) Then
            Return -1
        Else
            ' Different strings that convert to the same date count as equal, without checking the
            ' situation code.
            Return 0
        End If

    End Function
End Class
End Namespace
