Imports InovarDal
Imports InovarDal.DALENSINOBASICO

Namespace EnsinoBasico.Vocacional
    Partial Public Class SumarioService

        ''' <summary>
        ''' States a summary row can be in, as the teachers' summary lists filter them.
        ''' </summary>
        Public Enum SUMARIOS_ESTADO
            ' The only member callers use; valued 1 so that a DTOSumarios whose Estado was never set (0) is not taken for it.
            DADOS_GPS = 1
        End Enum

        ''' <summary>A summary's place in its vocational module: the module's number, code and name, and the summary's order in it.</summary>
        Public Class NumeracaoModulo
            Public Property NumModulo As Integer
            Public Property NumSumarioModulo As Integer
            Public Property NumTemposModulo As Double
            Public Property DescricaoModulo As String = ""
            Public Property CodModulo As String = ""
        End Class

        ''' <summary>
        ''' Counts the summaries of the vocational modules. Get is fed the summaries one by one in the order they were
        ''' given (date, start hour) and numbers each within its module, class and shift; the counts of the modules'
        ''' numbered summaries come from SumarioService.
        ''' </summary>
        Public Class Contagem
            Private ReadOnly _contagens As New Dictionary(Of String, Integer)
            Private ReadOnly _modulos As New Dictionary(Of Integer, MatrizModuloVocacional)
            Private ReadOnly _servico As New SumarioService

            ''' <summary>
            ''' The next summary of the module in the class on the shift: its number within the module (1 for the first
            ''' one fed), the lesson times counted so far (one per summary) and the module's number, code and name.
            ''' A summary outside any module (pkModulo 0 or less) gets an empty numbering.
            ''' </summary>
            Public Function [Get](pkModulo As Integer, pkTurma As Integer, turno As Integer) As NumeracaoModulo
                Dim resultado As New NumeracaoModulo
                If pkModulo <= 0 Then Return resultado

                Dim chave As String = String.Join("_", pkModulo, pkTurma, turno)
                Dim n As Integer = 0
                _contagens.TryGetValue(chave, n)
                n += 1
                _contagens(chave) = n

                Dim modulo As MatrizModuloVocacional = Nothing
                If Not _modulos.TryGetValue(pkModulo, modulo) Then
                    modulo = New MatrizModuloVocacional(pkModulo)
                    _modulos(pkModulo) = modulo
                End If

                resultado.NumSumarioModulo = n
                resultado.NumTemposModulo = n
                If modulo IsNot Nothing AndAlso modulo.Pk_MatrizModuloVocacional > 0 Then
                    resultado.NumModulo = modulo.Numero
                    resultado.DescricaoModulo = If(modulo.Descricao, "")
                    resultado.CodModulo = If(modulo.Cod, "")
                End If
                Return resultado
            End Function

            ''' <summary>The hours taught of the module in the class on the shift: its numbered summaries, one lesson time each.</summary>
            Public Function GetCountHorasLecionadas(pkMatrizModuloVocacional As Integer, pkTurma As Integer, turno As Integer) As Double
                Return _servico.ListarContagemSumarios(pkMatrizModuloVocacional, pkTurma, turno)
            End Function
        End Class

    End Class
End Namespace
