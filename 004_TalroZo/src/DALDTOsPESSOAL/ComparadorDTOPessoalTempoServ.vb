' Sorts DTOPessoalTempoServico records by DataInicio, comparing the values returned by
' UtilService.CDateMinha instead of the raw strings.
Imports TalroZo.DALDTOs
Imports TalroZo.GLOBAL_

Namespace DALDTOsPESSOAL
Public Class ComparadorDTOPessoalTempoServ

    Implements IComparer(Of DTOPessoalTempoServico)
    Public Function Compare(ByVal x As DTOPessoalTempoServico, ByVal y As DTOPessoalTempoServico) As Integer Implements System.Collections.Generic.IComparer(Of DTOPessoalTempoServico).Compare
        Dim _data1 As String = x.DataInicio
        Dim _data2 As String = y.DataInicio

        Dim resultado As Integer
        ' Equal strings give 0 without conversion; differing strings that convert to equal values
        ' match neither branch, so resultado keeps its default 0.
        If _data1 = _data2 Then
            resultado = 0
        ElseIf UtilService.CDateMinha(_data1) < UtilService.CDateMinha(_data2) Then
            resultado = -1
        ElseIf UtilService.CDateMinha(_data1) > UtilService.CDateMinha(_data2) Then
            resultado = 1
        End If
        Return resultado
    End Function
End Class
End Namespace
