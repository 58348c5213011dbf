Imports InovarDal.DALENSINOBASICO

Namespace Semestres
    ''' <summary>
    ''' The grading scales (D_TipoAvaliacao: 1 levels 0-5, 2 marks 0-20, 3 percentage, 4 points
    ''' 0-200, 5 qualitative, as MISI's Avaliacao ranges them) seen on the 0-100 scale the V3
    ''' assessments store beside each grade.
    ''' </summary>
    Public Class TipoAvaliacaoService

        ''' <summary>
        ''' The part of the 0-100 scale a grade covers (Item1 the minimum, Item2 the maximum): a level by
        ''' the official level bands (ExamesService.NivelDaPercentagem), a mark, percentage or score as
        ''' its point on the scale, and a qualitative grade by its place in the scale's grade table
        ''' (D_TabelaAvaliacaoQuantitativaQualitativa, the table split in equal bands from the lowest
        ''' grade up); a grade the scale does not hold covers the pass half or the fail half as
        ''' notaPositiva says. No grade covers (0, 0).
        ''' </summary>
        Public Shared Function GetMinimoBase100_MaximoBase100(idTipoAvaliacao As Integer, nota As String, notaPositiva As Boolean) As Tuple(Of Double, Double)
            Dim valor = If(nota, "").Trim()
            If valor = "" OrElse valor = "--" Then Return Tuple.Create(0.0, 0.0)

            Dim numero As Double
            Dim numerica = Double.TryParse(valor.Replace(",", "."), Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, numero)
            If numerica Then
                Select Case idTipoAvaliacao
                    Case 1
                        Select Case CInt(Math.Round(numero))
                            Case Is <= 1 : Return Tuple.Create(0.0, 19.0)
                            Case 2 : Return Tuple.Create(20.0, 49.0)
                            Case 3 : Return Tuple.Create(50.0, 69.0)
                            Case 4 : Return Tuple.Create(70.0, 89.0)
                            Case Else : Return Tuple.Create(90.0, 100.0)
                        End Select
                    Case 2
                        Return PontoNaEscala(numero, 20)
                    Case 3
                        Return PontoNaEscala(numero, 100)
                    Case 4
                        Return PontoNaEscala(numero, 200)
                End Select
            End If

            Dim tabela = New TabelaAvaliacaoQuantitativaQualitativaCollection().
                Where(TabelaAvaliacaoQuantitativaQualitativa.Columns.Fk_TipoAvaliacao, idTipoAvaliacao).Load().
                Where(Function(x) x.Activo).OrderBy(Function(x) x.Ordem).ToList()
            ' The table lists its grades by Ordem; the band count runs from the failing grades up.
            If tabela.Count > 1 AndAlso tabela.First().NotaPositiva AndAlso Not tabela.Last().NotaPositiva Then tabela.Reverse()
            Dim posicao = tabela.FindIndex(Function(x) String.Equals(If(x.Valor, "").Trim(), valor, StringComparison.OrdinalIgnoreCase))
            If posicao < 0 Then
                Return If(notaPositiva, Tuple.Create(50.0, 100.0), Tuple.Create(0.0, 49.0))
            End If
            Dim banda = 100.0 / tabela.Count
            Return Tuple.Create(Math.Round(posicao * banda, 2), Math.Round((posicao + 1) * banda, 2))
        End Function

        Private Shared Function PontoNaEscala(numero As Double, maximo As Double) As Tuple(Of Double, Double)
            Dim ponto = Math.Round(Math.Max(0, Math.Min(maximo, numero)) * 100.0 / maximo, 2)
            Return Tuple.Create(ponto, ponto)
        End Function

    End Class
End Namespace
