' Records and reports access to the Consulta area in D_RegistoDeEntradaConsulta. Each login or
' logout call inserts its own row with only DataEntrada or DataSaida set. The row is saved under
' the login name, which the detail report reads back from CreatedBy, and ModifiedBy is then
' overwritten with the client IP. The query methods filter rows by student and date range and pass
' stored user descriptions through DescricaoToTipoAcesso, so reports use labels such as Nativo and
' Aluno. TipoAcessoToDescricao maps a label back for filtering.
Imports MilaLia.Core
Imports System.Runtime.CompilerServices
Imports System.Web.Routing
Imports InovarDal
Imports MilaLia.Core.Extensions
Imports MilaLia.Core.Extensions.Collections
Imports MilaLia.Core.Extensions.Data
Imports MilaLia.Core.Extensions.Data.DataTables

Namespace Consulta
    Public Class ConsultaLogger
        Public Sub RegistaLogin(ByVal idAluno As String, ByVal userNameForMembership As String, ByVal user As String, ByVal ip As String, Optional ByVal descricaoUtilizador As String = "")
            RegistaAcesso(idAluno, userNameForMembership, user, ip, True, descricaoUtilizador)
        End Sub
        Public Sub RegistaLogOut(ByVal idAluno As String, ByVal userNameForMembership As String, ByVal user As String, ByVal ip As String, Optional ByVal descricaoUtilizador As String = "")
            RegistaAcesso(idAluno, userNameForMembership, user, ip, False, descricaoUtilizador)
        End Sub

        ''' <summary>
        ''' A staff user is recognised by idAluno "0" plus a non-empty membership name, and their
        ''' membership key becomes IdUtilizador. It stays 0 for students and when the name is not
        ''' found. Left trims the login and the IP to at most 50 characters before storage.
        ''' </summary>
        Private Sub RegistaAcesso(ByVal idAluno As String, ByVal userNameForMembership As String, ByVal user As String, ByVal ip As String, ByVal isLogin As Boolean, Optional ByVal descricaoUtilizador As String = "")

            Dim idUtilizador As Integer = 0

            If userNameForMembership <> "" And idAluno = "0" Then
                Dim utzr As System.Web.Security.MembershipUser = GalmelioMembership.GetUser(userNameForMembership)
                If utzr IsNot Nothing Then
                    idUtilizador = CInt(utzr.ProviderUserKey)
                End If
            End If

            Dim log As New DALIDENT.RegistoDeEntradaConsultum

            log.IdAluno = idAluno
            log.IdUtilizador = idUtilizador

            ' Only one timestamp is set per row, so a logout is a separate row with DataEntrada
            ' null, which the entry-based queries below exclude through IsNotNull.
            If isLogin Then
                log.DataEntrada = Now
            Else
                log.DataSaida = Now

            End If

            log.DescricaoUtilizador = descricaoUtilizador

            log.Save(Left(user, 50))

            ' Must run after Save, because it needs the key Save just produced. It replaces
            ' ModifiedBy with the client IP, which DaDetalheAcessoConsultaLog later returns as Ip.
            MilaLia.Core.SQL.X(MilaLia.Core.Shared.BdItem.I9, "update D_RegistoDeEntradaConsulta set ModifiedBy = @ip where PK_RegistoDeEntradaConsulta = @Pk_RegistoDeEntradaConsulta", MilaLia.Core.SQL.Parameter("ip", Left(ip, 50)), MilaLia.Core.SQL.Parameter("Pk_RegistoDeEntradaConsulta", log.Pk_RegistoDeEntradaConsulta))

        End Sub


        ''' <summary>
        ''' Returns one student's login timestamps in the range. BETWEEN includes both ends, so a
        ''' dataTermo at midnight leaves out the rest of that last day.
        ''' </summary>
        Public Function DaListaAcessosAluno(ByVal idAluno As Integer, ByVal dataInicio As DateTime, ByVal dataTermo As DateTime) As List(Of DateTime)

            Dim acessos = GalmelioDal.DALIDENT.DB.Select(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).From(DALIDENT.RegistoDeEntradaConsultum.Schema.Name) _
                                          .Where(DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno).IsEqualTo(idAluno).And(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).IsNotNull _
                                          .And(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).IsBetweenAnd(dataInicio, dataTermo).ExecuteDataSet.Tables(0)

            Return acessos.ColumnAsList(Of DateTime)(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada)

        End Function

        ''' <summary>
        ''' Applies the same entry filter for every student and returns IdAluno plus the entry time
        ''' aliased as Data in a raw DataTable.
        ''' </summary>
        Public Function DaListaAcessos(ByVal dataInicio As DateTime, ByVal dataTermo As DateTime) As DataTable

            Dim dt = GalmelioDal.DALIDENT.DB.Select(DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno, DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada & " AS Data").From(DALIDENT.RegistoDeEntradaConsultum.Schema.Name) _
                                          .Where(DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno).IsNotNull.And(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).IsNotNull _
                                          .And(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).IsBetweenAnd(dataInicio, dataTermo).ExecuteDataSet.Tables(0)

            Return dt

        End Function


        Public Function DaAcessoConsultaLog(ByVal idAluno As Integer, ByVal dataInicio As DateTime, ByVal dataTermo As DateTime) As List(Of DTOConsultas.DTOAcessoAlunoConsultaLogSimples)

            Dim listaDatas As New List(Of DTOConsultas.DTOAcessoAlunoConsultaLogSimples)

            ' Prefixing Distinct to the first column produces SELECT DISTINCT, so identical time
            ' and description pairs collapse into one item. Each description is converted to its
            ' report label.
            listaDatas = (From x In GalmelioDal.DALIDENT.DB.Select("Distinct " & DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada, DALIDENT.RegistoDeEntradaConsultum.Columns.DescricaoUtilizador).From(DALIDENT.RegistoDeEntradaConsultum.Schema) _
                          .Where(DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno).IsEqualTo(idAluno) _
                          .And(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).IsNotNull.And(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).IsBetweenAnd(dataInicio, dataTermo).ExecuteDataSet.Tables(0).Select _
                           Select New DTOConsultas.DTOAcessoAlunoConsultaLogSimples With {.IdAluno = idAluno, .Data = x(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada), .DescricaoUtilizador = DescricaoToTipoAcesso(x(DALIDENT.RegistoDeEntradaConsultum.Columns.DescricaoUtilizador))}).ToList

            Return listaDatas

        End Function

        ''' <summary>
        ''' descricaoUtilizador uses the report labels. "Nativo" matches a stored null or "Aluno",
        ''' and any other value goes through TipoAcessoToDescricao and must match the stored text exactly.
        ''' </summary>
        Public Function DaDetalheAcessoConsultaLog(ByVal idAluno As Integer, ByVal dataInicio As DateTime, ByVal dataTermo As DateTime, descricaoUtilizador As String) As List(Of DTOConsultas.DTOAcessoAlunoConsultaLog)

            Dim dt As DataTable

            Dim q = GalmelioDal.DALIDENT.DB.Select("Distinct " & DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno, DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada, DALIDENT.RegistoDeEntradaConsultum.Columns.DataSaida, DALIDENT.RegistoDeEntradaConsultum.Columns.ModifiedBy, DALIDENT.RegistoDeEntradaConsultum.Columns.CreatedBy).From(DALIDENT.RegistoDeEntradaConsultum.Schema.Name) _
                                          .Where(DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno).IsEqualTo(idAluno)
            ' Widens the range to whole days. The grouped OR matches rows whose entry or whose
            ' exit falls anywhere in that span.
            Dim sd As DateTime = dataInicio.StartOfDay
            Dim ed As DateTime = dataTermo.EndOfDay
            q.AndExpression(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).IsBetweenAnd(sd, ed) _
           .Or(DALIDENT.RegistoDeEntradaConsultum.Columns.DataSaida).IsBetweenAnd(sd, ed).CloseExpression()
            If descricaoUtilizador = "Nativo" Then
                q.AndExpression(DALIDENT.RegistoDeEntradaConsultum.Columns.DescricaoUtilizador).IsNull() _
               .Or(DALIDENT.RegistoDeEntradaConsultum.Columns.DescricaoUtilizador).IsEqualTo("Aluno").CloseExpression()

            Else
                ' The label Aluno becomes the stored Próprio, and other labels are compared as
                ' given.
                q.And(DALIDENT.RegistoDeEntradaConsultum.Columns.DescricaoUtilizador).IsEqualTo(TipoAcessoToDescricao(descricaoUtilizador))
            End If



            dt = q.ExecuteDataSet.Tables(0)



            Dim lista As New List(Of DTOConsultas.DTOAcessoAlunoConsultaLog)
            If Not dt.HasRows Then
                Return lista
            End If

            For Each row As DataRow In dt.Rows
                Dim itemLista As New DTOConsultas.DTOAcessoAlunoConsultaLog
                ' A row is an entry when DataEntrada has a year after 1900; otherwise DataSaida is
                ' tried. A row with both null is skipped, and a DataSaida in or before 1900 is
                ' kept with Tipo left at its default.
                Dim data As Nullable(Of DateTime) = If(IsDBNull(row(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada)), Nothing, row(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada))
                If data.HasValue AndAlso data.Value.Date.Year > 1900 Then
                    itemLista.Tipo = DTOConsultas.TipoLog.Entrada
                Else
                    data = If(IsDBNull(row(DALIDENT.RegistoDeEntradaConsultum.Columns.DataSaida)), Nothing, row(DALIDENT.RegistoDeEntradaConsultum.Columns.DataSaida))
                    If data.HasValue AndAlso data.Value.Date.Year > 1900 Then
                        itemLista.Tipo = DTOConsultas.TipoLog.Saida
                    End If
                End If
                If Not data.HasValue Then
                    Continue For
                End If
                ' Detalhe echoes the requested label rather than the stored text. Ip and Login
                ' come from the ModifiedBy and CreatedBy columns written by RegistaAcesso.
                itemLista.Detalhe = New DTOConsultas.DTOAcessoAlunoConsultaLogSimples With {.IdAluno = idAluno, .DescricaoUtilizador = descricaoUtilizador, .Data = data}
                itemLista.Ip = row(DALIDENT.RegistoDeEntradaConsultum.Columns.ModifiedBy)
                itemLista.Login = row(DALIDENT.RegistoDeEntradaConsultum.Columns.CreatedBy)
                lista.Add(itemLista)
            Next
            Return lista

        End Function

        ''' <summary>
        ''' Counts rows per student, entry time and stored description. With agrupaAoDia the time is
        ''' cast to a date, so all accesses of one day fall into one group.
        ''' </summary>
        Public Function DaAcessosConsultaLog(ByVal dataInicio As DateTime, ByVal dataTermo As DateTime, agrupaAoDia As Boolean) As List(Of DTOConsultas.DTOAcessoAlunoConsultaLogSimples)

            Dim listaRet As New List(Of DTOConsultas.DTOAcessoAlunoConsultaLogSimples)

            Dim colunaData = DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada

            If agrupaAoDia Then
                Dim castExpresion = "CAST(" & DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada & " AS Date)"
                colunaData = castExpresion
            End If

            Dim aggs() As SubSonic.Aggregate = New SubSonic.Aggregate() {
            New SubSonic.Aggregate(DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno, "IdAluno", SubSonic.AggregateFunction.GroupBy), _
            New SubSonic.Aggregate(colunaData, "DataEntrada", SubSonic.AggregateFunction.GroupBy), _
            New SubSonic.Aggregate(DALIDENT.RegistoDeEntradaConsultum.Columns.DescricaoUtilizador, "DescricaoUtilizador", SubSonic.AggregateFunction.GroupBy), _
            New SubSonic.Aggregate(DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno, "Acessos", SubSonic.AggregateFunction.Count)}

            ' The range runs from the start of dataInicio's day to the end of dataTermo's day.
            ' Rows without a student or an entry time are left out.
            Dim q = GalmelioDal.DALIDENT.DB.Select(aggs).From(DALIDENT.RegistoDeEntradaConsultum.Schema.Name) _
                                          .Where(DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno).IsNotNull.And(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).IsNotNull _
                                          .And(DALIDENT.RegistoDeEntradaConsultum.Columns.DataEntrada).IsBetweenAnd(dataInicio.Date.StartOfDay, dataTermo.Date.EndOfDay)
            Dim pais = New String() {"Nativo", "Aluno", "Mãe", "Pai"}
            Dim dt As New DataTable
            dt = q.ExecuteDataSet.Tables(0)

            For Each row As DataRow In dt.Rows
                Dim item As New DTOConsultas.DTOAcessoAlunoConsultaLogSimples
                item.IdAluno = row(DALIDENT.RegistoDeEntradaConsultum.Columns.IdAluno)
                item.Data = row.Field(Of DateTime)("DataEntrada")
                item.DataFormatada = item.Data.To_yyyymmdd_ZeroPadded()
                item.Acessos = row.Field(Of Integer)("Acessos")
                Dim desUser = DescricaoToTipoAcesso(row(DALIDENT.RegistoDeEntradaConsultum.Columns.DescricaoUtilizador))
                ' Without daily grouping every label is kept. With it, only Nativo, Aluno, Mãe and
                ' Pai pass unchanged, and other descriptions fold into E.E or Outros. Rows are not
                ' merged afterwards, so one student and day can yield several Outros items.
                If Not agrupaAoDia OrElse desUser.IsIn(pais) Then
                    item.DescricaoUtilizador = desUser
                    listaRet.Add(item)
                Else

                    ' Example: a group stored as "Mãe (E.E)" with 3 accesses is not in the list
                    ' but contains (E.E). It yields an E.E item with 3 and a Mãe copy with 3, so
                    ' the same accesses count under both labels.
                    If Not desUser.Contains("(E.E)") Then
                        item.DescricaoUtilizador = "Outros"
                        listaRet.Add(item)
                        Continue For
                    End If

                    'caso contenha a palavra (E.E)

                    'adiciono E.E                    
                    item.DescricaoUtilizador = "E.E"
                    listaRet.Add(item)

                    'Adiciono se existir a mãe ou o pai
                    Dim nomeEncarregadoE = If(desUser.Contains("Mãe"), "Mãe", If(desUser.Contains("Pai"), "Pai", ""))

                    ' Mãe is tested before Pai, so a text holding both yields only Mãe. With
                    ' neither, only the E.E item is kept.
                    If String.IsNullOrWhiteSpace(nomeEncarregadoE) Then
                        Continue For
                    End If

                    ' A deep copy is needed because item is already in the list; relabelling it in
                    ' place would also change the E.E entry.
                    Dim itemEncarregado = item.DeepClone()

                    itemEncarregado.DescricaoUtilizador = nomeEncarregadoE
                    listaRet.Add(itemEncarregado)

                End If


            Next


            Return listaRet
        End Function

        ''' <summary>
        ''' Null, DBNull, blank or Aluno become Nativo, Próprio becomes Aluno, and anything else
        ''' passes through unchanged.
        ''' </summary>
        Public Function DescricaoToTipoAcesso(obj As Object) As String
            If IsDBNull(obj) OrElse obj Is Nothing OrElse String.IsNullOrWhiteSpace(obj) OrElse obj = "Aluno" Then
                Return "Nativo"
            ElseIf obj = "Próprio" Then
                Return "Aluno"
            Else
                Return obj
            End If
        End Function
        ''' <summary>
        ''' Only Aluno is reversed, back to Próprio. Nativo has no single stored form and gets its
        ''' own filter in DaDetalheAcessoConsultaLog.
        ''' </summary>
        Public Function TipoAcessoToDescricao(obj As Object) As String
            If obj = "Aluno" Then
                Return "Próprio"
            Else
                Return obj
            End If
        End Function


    End Class
End Namespace
