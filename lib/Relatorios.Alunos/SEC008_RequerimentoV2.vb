Namespace SEC008_RequerimentoV2
    ''' <summary>
    ''' A guardian's request about a secondary-education student's enrolment: the student, the
    ''' request and its reason, and the subjects of the enrolment.
    ''' </summary>
    Public Class Formula
        Public Property Escola As String
        Public Property Local As String
        Public Property Data As String
        Public Property CargoDireccao As String
        Public Property NomeEE As String
        Public Property TipoEE As String
        Public Property NomeAluno As String
        Public Property NProcesso As String
        Public Property DataNascimento As String
        Public Property Naturalidade As String
        Public Property Freguesia As String
        Public Property Concelho As String
        Public Property Estrangeiro As Boolean
        Public Property TipoDocID As String
        Public Property NumDocID As String
        Public Property AnoEscolarActual As String
        Public Property Turma As String
        Public Property Requerimento As String
        Public Property ImprimeMotivoPedido As Boolean
        Public Property TextoMotivo As String
        Public Property ListaDados As List(Of Dados)

        ''' <summary>
        ''' A subject of the enrolment and its class, filled from the listing by column name.
        ''' </summary>
        Public Class Dados
            Public Property Disciplinas As String
            Public Property Turma As String
        End Class
    End Class

    ''' <summary>
    ''' The request, signed by the guardian on paper or, made online, with when and from which
    ''' e-mail it was made.
    ''' </summary>
    Partial Public Class Relatorio
        Inherits Telerik.Reporting.Report

        Public Sub New(fromConsulta As Boolean, pedidoConsulta As EB020.PedidoConsulta, idRelatorio As String)
            InitializeComponent()
            txtIDRelatorio.Value = idRelatorio
            txtPedidoConsulta.Visible = fromConsulta
            If fromConsulta AndAlso pedidoConsulta IsNot Nothing Then
                txtPedidoConsulta.Value = String.Format("{0:dd-MM-yyyy HH:mm} {1}", pedidoConsulta.Data, pedidoConsulta.Email)
            End If
        End Sub

        Public Sub SetToReport(formula As Formula)
            DataSource = formula
        End Sub
    End Class
End Namespace
