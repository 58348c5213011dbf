' Answers questions about employee absences and salary processing by reading through the SubSonic
' data layer. VerificaFaltaAssociadaVencimento checks whether one absence record is already
' referenced by salary data. The DaLista methods read the FaltasDescontaVencimento configuration
' table and return the Fk_Falta ids whose chosen flag column is non-zero. Some return List(Of
' Integer); others return strings shaped like an SQL IN list, such as "(-1, 3, 9)". DescontaSS
' picks the Rss_ column when True and the Rc_ column when False. There is no shared state, so each
' call queries the database on its own and the calls can run in any order.
Imports InovarDal
Imports SubSonic

Namespace Pessoal
    Partial Public Class UtilVencimentosFaltasService

        ''' <summary>
        ''' Returns True as soon as one of the eight tables holds a row whose Fk_FaltaFuncionario
        ''' equals the argument, checked in the order written. Each check is a separate query, so a
        ''' later table is read only when every earlier one found nothing. A SubSonic record built
        ''' from a column and a value stays IsNew when no row matched.
        ''' </summary>
        Public Function VerificaFaltaAssociadaVencimento(ByVal FKFaltaFuncionario As Integer) As Boolean
            Dim VenSubsidio As New DALPESSOAL.VencimentosSubsidioRefeicaoFalta(DALPESSOAL.VencimentosSubsidioRefeicaoFalta.Columns.Fk_FaltaFuncionario, FKFaltaFuncionario)
            If Not VenSubsidio.IsNew Then
                Return True
            Else
                Dim VenFaltaGreve As New DALPESSOAL.VencimentosBaseFaltasGreve(DALPESSOAL.VencimentosBaseFaltasGreve.Columns.Fk_FaltaFuncionario, FKFaltaFuncionario)
                If Not VenFaltaGreve.IsNew Then
                    Return True
                Else
                    Dim VenFaltasJustificada As New DALPESSOAL.VencimentosBaseFaltasJustificada(DALPESSOAL.VencimentosBaseFaltasJustificada.Columns.Fk_FaltaFuncionario, FKFaltaFuncionario)
                    If Not VenFaltasJustificada.IsNew Then
                        Return True
                    Else
                        Dim VenFaltasInjustificada As New DALPESSOAL.VencimentosBaseFaltasInjustificada(DALPESSOAL.VencimentosBaseFaltasInjustificada.Columns.Fk_FaltaFuncionario, FKFaltaFuncionario)
                        If Not VenFaltasInjustificada.IsNew Then
                            Return True
                        Else
                            Dim VenParentalidade As New DALPESSOAL.VencimentosParentalidadeFalta(DALPESSOAL.VencimentosParentalidadeFalta.Columns.Fk_FaltaFuncionario, FKFaltaFuncionario)
                            If Not VenParentalidade.IsNew Then
                                Return True
                            Else
                                Dim VenDoenca As New DALPESSOAL.VencimentosDoencaFalta(DALPESSOAL.VencimentosDoencaFalta.Columns.Fk_FaltaFuncionario, FKFaltaFuncionario)
                                If Not VenDoenca.IsNew Then
                                    Return True
                                Else
                                    Dim VenPerdaDoenca As New DALPESSOAL.VencimentosDoencaFaltasPerdaVenc(DALPESSOAL.VencimentosDoencaFaltasPerdaVenc.Columns.Fk_FaltaFuncionario, FKFaltaFuncionario)
                                    If Not VenPerdaDoenca.IsNew Then
                                        Return True
                                    Else
                                        Dim VenAcidentes As New DALPESSOAL.VencimentosAcidentesFalta(DALPESSOAL.VencimentosAcidentesFalta.Columns.Fk_FaltaFuncionario, FKFaltaFuncionario)
                                        If Not VenAcidentes.IsNew Then
                                            Return True
                                        Else


                                            ' Reached only when none of the eight tables
                                            ' references the absence, so the absence row itself is
                                            ' loaded by primary key as the last test.
                                            Dim FaltaFuncionario As New DALPESSOAL.FaltasFuncionario(FKFaltaFuncionario)

                                            ' A null Fk_Vencimento and a stored 0 are both treated
                                            ' as not linked. Any other value, for example 17,
                                            ' makes the method return True.
                                            If FaltaFuncionario.Fk_VencimentoHasValue Then
                                                If FaltaFuncionario.Fk_Vencimento <> 0 Then
                                                    Return True
                                                End If
                                            End If

                                            ' False means neither the eight tables nor the
                                            ' absence's own Fk_Vencimento point at salary data.
                                            Return False

                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

        End Function

        ''' <summary>
        ''' Selects Fk_Falta from rows whose Rss_Ss is non-zero. The result keeps the row order of
        ''' the query and is empty when no row matches.
        ''' </summary>
        Public Function DaListaFaltasDescontamParaSegSocial() As List(Of Integer)
            Dim Lista As New List(Of Integer)
            Dim ds As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Ss).IsNotEqualTo(0).ExecuteDataSet()
            For Each dr As DataRow In ds.Tables(0).Rows
                ' The Contains check drops repeated ids, so rows 5, 5, 8 give {5, 8}. The lookup
                ' is a linear scan, so the cost grows with the square of the row count. The
                ' literal "FK_Falta" differs in case from the column constant, but DataRow name
                ' lookup ignores case when the name is unambiguous.
                If Not Lista.Contains(CInt(dr("FK_Falta"))) Then
                    Lista.Add(CInt(dr("FK_Falta")))
                End If
            Next
            Return Lista
        End Function

        ''' <summary>
        ''' Same as the Rss_Ss variant, but filters on Rc_Cga being non-zero, and repeated ids are
        ''' removed in the same way.
        ''' </summary>
        Public Function DaListaFaltasDescontamParaCGA() As List(Of Integer)
            Dim Lista As New List(Of Integer)
            Dim ds As DataSet = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Cga).IsNotEqualTo(0).ExecuteDataSet()
            For Each dr As DataRow In ds.Tables(0).Rows
                If Not Lista.Contains(CInt(dr("FK_Falta"))) Then
                    Lista.Add(CInt(dr("FK_Falta")))
                End If
            Next
            Return Lista
        End Function

        ''' <summary>
        ''' Starts from "(-1" so the result is never an empty list. With no rows it returns "(-1)",
        ''' and with rows 3 and 9 it returns "(-1, 3, 9)". Unlike the integer-list methods, repeated
        ''' ids are not removed.
        ''' </summary>
        Public Function DaListaFaltasDescontamSubRefeicao_SemFerias(ByVal DescontaSS As Boolean) As String
            Dim lista As String = "(-1"
            Dim ds As New DataSet
            Dim ListaFaltasSemFerias As New List(Of Integer)
            ' The same four ids are excluded here and kept in
            ' DaListaFaltasDescontamSubRefeicao_Ferias, so together the two methods split the
            ' SubRef-flagged rows without overlap. Any change to these ids must be made in both
            ' places.
            ListaFaltasSemFerias.Add(56)
            ListaFaltasSemFerias.Add(44)
            ListaFaltasSemFerias.Add(45)
            ListaFaltasSemFerias.Add(62)
            ' True filters on Rss_SubRef and False on Rc_SubRef. The NotIn on Fk_Falta applies in
            ' both branches.
            If DescontaSS Then
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_SubRef).IsNotEqualTo(0).And(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).NotIn(ListaFaltasSemFerias).ExecuteDataSet
            Else
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_SubRef).IsNotEqualTo(0).And(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).NotIn(ListaFaltasSemFerias).ExecuteDataSet
            End If

            For Each dr As DataRow In ds.Tables(0).Rows
                lista &= ", " & CStr(dr("FK_Falta"))
            Next
            lista &= ")"
            Return lista

        End Function

        ''' <summary>
        ''' Builds the counterpart of the _SemFerias method: only flagged rows whose Fk_Falta is one
        ''' of the four fixed ids are kept. The string therefore lists nothing beyond those ids, and
        ''' is "(-1)" when none of them is flagged.
        ''' </summary>
        Public Function DaListaFaltasDescontamSubRefeicao_Ferias(ByVal DescontaSS As Boolean) As String
            Dim lista As String = "(-1"
            Dim ds As New DataSet
            Dim ListaFaltasSemFerias As New List(Of Integer)
            ListaFaltasSemFerias.Add(56)
            ListaFaltasSemFerias.Add(44)
            ListaFaltasSemFerias.Add(45)
            ListaFaltasSemFerias.Add(62)
            ' The flag column is chosen as in _SemFerias, but here In replaces NotIn.
            If DescontaSS Then
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_SubRef).IsNotEqualTo(0).And(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).In(ListaFaltasSemFerias).ExecuteDataSet
            Else
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_SubRef).IsNotEqualTo(0).And(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).In(ListaFaltasSemFerias).ExecuteDataSet
            End If

            For Each dr As DataRow In ds.Tables(0).Rows
                lista &= ", " & CStr(dr("FK_Falta"))
            Next
            lista &= ")"
            Return lista

        End Function

        ''' <summary>
        ''' Lists ids flagged in Rss_Vencimento (DescontaSS True) or Rc_Vencimento (False), in the
        ''' same "(-1, ...)" string form.
        ''' </summary>
        Public Function DaListaFaltasDescontamVencBaseJustif(ByVal DescontaSS As Boolean) As String
            Dim lista As String = "(-1"
            Dim ds As New DataSet
            If DescontaSS Then
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Vencimento).IsNotEqualTo(0).ExecuteDataSet
            Else
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Vencimento).IsNotEqualTo(0).ExecuteDataSet
            End If

            For Each dr As DataRow In ds.Tables(0).Rows
                lista &= ", " & CStr(dr("FK_Falta"))
            Next
            lista &= ")"
            Return lista

        End Function

        ''' <summary>
        ''' Lists ids flagged in Rss_Injustificada or Rc_Injustificada, chosen by DescontaSS, in the
        ''' same "(-1, ...)" string form.
        ''' </summary>
        Public Function DaListaFaltasDescontamVencBaseInjust(ByVal DescontaSS As Boolean) As String
            Dim lista As String = "(-1"
            Dim ds As New DataSet
            If DescontaSS Then
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Injustificada).IsNotEqualTo(0).ExecuteDataSet
            Else
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Injustificada).IsNotEqualTo(0).ExecuteDataSet
            End If

            For Each dr As DataRow In ds.Tables(0).Rows
                lista &= ", " & CStr(dr("FK_Falta"))
            Next
            lista &= ")"
            Return lista

        End Function

        ''' <summary>
        ''' Returns ten strings in the "(-1, ...)" form, one for each Tipo value. Callers can only
        ''' tell the strings apart by their position in the list. A bucket with no ids is still
        ''' present as "(-1)".
        ''' </summary>
        Public Function DaListaFaltasDescontamParentalidade(ByVal DescontaSS As Boolean) As List(Of String)
            Dim ListaFinal As New List(Of String)
            Dim ListaFaltasCriancaDeficiencia As String = "(-1"
            Dim ListaFaltasGravidadeDeficiencia As String = "(-1"
            Dim ListaFaltasAdocao As String = "(-1"
            Dim ListaFaltasDeIncentivo As String = "(-1"
            Dim ListaFaltasFaleciomentoConjug As String = "(-1"
            Dim ListaFaltasNascimento As String = "(-1"
            Dim ListaFaltasGravidez As String = "(-1"
            Dim ListaFaltasUniaoFacto As String = "(-1"
            Dim ListaFaltasAdocaoEmLegislacao As String = "(-1"
            Dim ListaFaltasCompeticao As String = "(-1"
            Dim ds As New DataSet

            If DescontaSS Then
                ' The type column is aliased to "Tipo" so one loop reads either the Rss_ or the
                ' Rc_ column. The rows are filtered on the matching Parentalidade flag.
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta, DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_ParentalidadeTipoTaxa & " AS Tipo").From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Parentalidade).IsNotEqualTo(0).ExecuteDataSet
            Else
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta, DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_ParentalidadeTipoTaxa & " AS Tipo").From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Parentalidade).IsNotEqualTo(0).ExecuteDataSet
            End If

            For Each dr As DataRow In ds.Tables(0).Rows

                ' Rows whose Tipo is not one of the ten listed values are dropped without error. A
                ' NULL Tipo makes CInt raise InvalidCastException. For example, Fk_Falta 12 with
                ' Tipo 55 goes to ListaFaltasAdocaoEmLegislacao.
                Select Case CInt(dr("Tipo"))

                    Case 1
                        ListaFaltasCriancaDeficiencia &= ", " & CStr(dr("FK_Falta"))
                    Case 2
                        ListaFaltasGravidadeDeficiencia &= ", " & CStr(dr("FK_Falta"))
                    Case 3
                        ListaFaltasAdocao &= ", " & CStr(dr("FK_Falta"))
                    Case 4
                        ListaFaltasDeIncentivo &= ", " & CStr(dr("FK_Falta"))
                    Case 5
                        ListaFaltasFaleciomentoConjug &= ", " & CStr(dr("FK_Falta"))
                    Case 55
                        ListaFaltasAdocaoEmLegislacao &= ", " & CStr(dr("FK_Falta"))
                    Case 555
                        ListaFaltasCompeticao &= ", " & CStr(dr("FK_Falta"))
                    Case 6
                        ListaFaltasNascimento &= ", " & CStr(dr("FK_Falta"))
                    Case 7
                        ListaFaltasGravidez &= ", " & CStr(dr("FK_Falta"))
                    Case 8
                        ListaFaltasUniaoFacto &= ", " & CStr(dr("FK_Falta"))
                End Select
            Next
            ' Each bucket is closed here whether or not it received ids, so every returned string
            ' is well formed.
            ListaFaltasCriancaDeficiencia &= ")"
            ListaFaltasGravidadeDeficiencia &= ")"
            ListaFaltasAdocao &= ")"
            ListaFaltasDeIncentivo &= ")"
            ListaFaltasFaleciomentoConjug &= ")"
            ListaFaltasAdocaoEmLegislacao &= ")"
            ListaFaltasCompeticao &= ")"
            ListaFaltasNascimento &= ")"
            ListaFaltasGravidez &= ")"
            ListaFaltasUniaoFacto &= ")"

            ' The output order is Tipo 1, 2, 3, 4, 5, 6, 7, 8, 55, 555, which differs from the
            ' order of the Case branches. The 55 and 555 buckets land at indexes 8 and 9.
            ListaFinal.Add(ListaFaltasCriancaDeficiencia)
            ListaFinal.Add(ListaFaltasGravidadeDeficiencia)
            ListaFinal.Add(ListaFaltasAdocao)
            ListaFinal.Add(ListaFaltasDeIncentivo)
            ListaFinal.Add(ListaFaltasFaleciomentoConjug)
            ListaFinal.Add(ListaFaltasNascimento)
            ListaFinal.Add(ListaFaltasGravidez)
            ListaFinal.Add(ListaFaltasUniaoFacto)
            ListaFinal.Add(ListaFaltasAdocaoEmLegislacao)
            ListaFinal.Add(ListaFaltasCompeticao)

            Return ListaFinal
        End Function

        ''' <summary>
        ''' Lists ids flagged in Rss_Doenca or Rc_Doenca, chosen by DescontaSS, in the same "(-1,
        ''' ...)" string form.
        ''' </summary>
        Public Function DaListaFaltasDescontamDoenca(ByVal DescontaSS As Boolean) As String
            Dim lista As String = "(-1"
            Dim ds As New DataSet
            If DescontaSS Then
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Doenca).IsNotEqualTo(0).ExecuteDataSet
            Else
                ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Doenca).IsNotEqualTo(0).ExecuteDataSet
            End If

            For Each dr As DataRow In ds.Tables(0).Rows
                lista &= ", " & CStr(dr("FK_Falta"))
            Next
            lista &= ")"
            Return lista

        End Function

        ''' <summary>
        ''' Returns a fixed list holding only id 14 and does not read the database.
        ''' </summary>
        Public Function DaListaFaltasNaoDescontaParaDoenca_PerdaVencimento30Dias() As List(Of Integer)
            Dim Lista As New List(Of Integer)
            Lista.Add(14)
            Return Lista
        End Function


        ''' <summary>
        ''' Takes rows where either Rss_Parentalidade or Rc_Parentalidade is non-zero, so it covers
        ''' both values of DescontaSS in DaListaFaltasDescontamParentalidade. It ignores the Tipo
        ''' column and does not remove repeated ids.
        ''' </summary>
        Public Function DaListaFaltasEntramDescontoDaParentalidade() As List(Of Integer)
            Dim Lista As New List(Of Integer)
            Dim ds As New DataSet
            ds = DALPESSOAL.DB.Select(DALPESSOAL.FaltasDescontaVencimento.Columns.Fk_Falta).From(DALPESSOAL.FaltasDescontaVencimento.Schema).Where(DALPESSOAL.FaltasDescontaVencimento.Columns.Rss_Parentalidade).IsNotEqualTo(0).Or(DALPESSOAL.FaltasDescontaVencimento.Columns.Rc_Parentalidade).IsNotEqualTo(0).ExecuteDataSet
            For Each dr As DataRow In ds.Tables(0).Rows
                Lista.Add(CInt(dr("FK_Falta")))
            Next
            Return Lista
        End Function

    End Class
End Namespace
