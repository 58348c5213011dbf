Namespace DALDTOs
    ''' <summary>
    ''' An absence (with the lesson it missed) that a measure recovers, or may recover.
    ''' </summary>
    Public Class DTOMedidasCorretRecupSumariosFaltas

        Public Property FK_Matricula As Integer
        Public Property PK_MedidaCorretSumarioFaltas As Integer
        Public Property FK_Sumario As Integer
        Public Property FK_DistribuicaoModulo As Integer
        Public Property IDModulo As Integer
        Public Property CodigoModulo As String
        Public Property DescricaoModulo As String
        Public Property Data_Sumario As String
        Public Property TemaLeccionado As String
        Public Property PK_LinhaMatriculaFalta As Integer
        Public Property FK_TempoTipoFalta As Integer
        Public Property FK_TipoFalta As Integer
        Public Property Recupera_Falta As Boolean
        ''' <summary>
        ''' The constructor does not set Tempo_Lectivo or Tipo_Falta directly. Only the
        ''' TempoOuTipoFalta setter fills one of them, and the other keeps its default of 0 or
        ''' Nothing.
        ''' </summary>
        Public Property Tempo_Lectivo As Integer
        Public Property Tipo_Falta As String

        Public Sub New(ByVal FK_Matricula As Integer, ByVal PK_MedidaCorretSumarioFaltas As Integer, ByVal FK_Sumario As Integer, ByVal FK_DistribuicaoModulo As Integer, ByVal IDModulo As Integer, ByVal CodigoModulo As String, ByVal DescricaoModulo As String, ByVal Data_Sumario As String, ByVal TemaLeccionado As String, ByVal PK_LinhaMatriculaFalta As Integer, ByVal FK_TempoTipoFalta As Integer, ByVal FK_TipoFalta As Integer, ByVal TempoOuTipoFalta As String, ByVal Recupera_Falta As Boolean)
            Me.FK_Matricula = FK_Matricula
            Me.PK_MedidaCorretSumarioFaltas = PK_MedidaCorretSumarioFaltas
            Me.FK_Sumario = FK_Sumario
            Me.FK_DistribuicaoModulo = FK_DistribuicaoModulo
            Me.IDModulo = IDModulo
            Me.CodigoModulo = CodigoModulo
            Me.DescricaoModulo = DescricaoModulo
            Me.Data_Sumario = Data_Sumario
            Me.TemaLeccionado = TemaLeccionado
            Me.PK_LinhaMatriculaFalta = PK_LinhaMatriculaFalta
            Me.FK_TempoTipoFalta = FK_TempoTipoFalta
            Me.FK_TipoFalta = FK_TipoFalta
            ' This assignment goes through the write-only setter below. The string is therefore
            ' split into Tempo_Lectivo or Tipo_Falta rather than stored as it is.
            Me.TempoOuTipoFalta = TempoOuTipoFalta
            Me.Recupera_Falta = Recupera_Falta
        End Sub

        ''' <summary>
        ''' Codigo_Modulo has no storage of its own. It reads CodigoModulo on each access, so it
        ''' always follows any later change to CodigoModulo.
        ''' </summary>
        Public ReadOnly Property Codigo_Modulo As String
            Get
                Return CodigoModulo
            End Get
        End Property

        ''' <summary>The absence line under the two other names its callers use.</summary>
        Public ReadOnly Property FK_LinhaMatriculaFalta As Integer
            Get
                Return PK_LinhaMatriculaFalta
            End Get
        End Property

        ''' <summary>
        ''' PKFalta, like FK_LinhaMatriculaFalta, reads PK_LinhaMatriculaFalta, so all three names
        ''' always give the same value.
        ''' </summary>
        Public ReadOnly Property PKFalta As Integer
            Get
                Return PK_LinhaMatriculaFalta
            End Get
        End Property

        ''' <summary>
        ''' Rows of absences still to recover carry the absence letter ("I", "J", ...) in this place,
        ''' rows already recovered carry the lesson time (a number).
        ''' </summary>
        Private WriteOnly Property TempoOuTipoFalta As String
            Set(value As String)
                Dim tempo As Integer
                ' Integer.TryParse decides the branch. "3" sets Tempo_Lectivo to 3 and leaves
                ' Tipo_Falta Nothing. "I" fails to parse and goes to Tipo_Falta, leaving
                ' Tempo_Lectivo at 0. Nothing or "" also fail to parse and are stored in
                ' Tipo_Falta as they are.
                If Integer.TryParse(value, tempo) Then Tempo_Lectivo = tempo Else Tipo_Falta = value
            End Set
        End Property

    End Class
End Namespace
