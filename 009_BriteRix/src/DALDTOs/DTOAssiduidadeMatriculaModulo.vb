Namespace DALDTOs
    ''' <summary>
    ''' A student's attendance in one module: lesson times, absences and the percentage attended.
    ''' </summary>
    Public Class DTOAssiduidadeMatriculaModulo

        Public Property PK_Aluno As Integer
        Public Property PK_LinhaMatriculaModulo As Integer
        Public Property PK_Modulo As Integer
        Public Property CodigoModulo As String
        Public Property DesignacaoModulo As String
        Public Property CargaHoraria As Double
        ''' <summary>
        ''' Total_Tempos and Total_Faltas are whole counts of lesson times. The class never works
        ''' out Assiduidade from them, so the caller supplies the percentage already computed.
        ''' </summary>
        Public Property Total_Tempos As Integer
        Public Property Total_Faltas As Integer
        Public Property Assiduidade As Double
        ''' <summary>
        ''' Assiduidade_Texto is stored apart from Assiduidade and never formatted from it, so
        ''' changing one leaves the other as it was.
        ''' </summary>
        Public Property Assiduidade_Texto As String

        ''' <summary>
        ''' Copies each of the ten arguments to the property of the same name, in order, with no
        ''' checks. A zero CargaHoraria or Total_Tempos is kept as given.
        ''' </summary>
        Public Sub New(ByVal PK_Aluno As Integer, ByVal PK_LinhaMatriculaModulo As Integer, ByVal PK_Modulo As Integer, ByVal CodigoModulo As String, ByVal DesignacaoModulo As String, ByVal CargaHoraria As Double, ByVal Total_Tempos As Integer, ByVal Total_Faltas As Integer, ByVal Assiduidade As Double, ByVal Assiduidade_Texto As String)
            Me.PK_Aluno = PK_Aluno
            Me.PK_LinhaMatriculaModulo = PK_LinhaMatriculaModulo
            Me.PK_Modulo = PK_Modulo
            Me.CodigoModulo = CodigoModulo
            Me.DesignacaoModulo = DesignacaoModulo
            Me.CargaHoraria = CargaHoraria
            Me.Total_Tempos = Total_Tempos
            Me.Total_Faltas = Total_Faltas
            Me.Assiduidade = Assiduidade
            Me.Assiduidade_Texto = Assiduidade_Texto
        End Sub

        ''' <summary>
        ''' Returns Assiduidade unchanged under a second name. It has no setter, so the value can
        ''' change only through Assiduidade.
        ''' </summary>
        Public ReadOnly Property Assiduidade_Numerico As Double
            Get
                Return Assiduidade
            End Get
        End Property

    End Class
End Namespace
