' Holds one falta for one FK_PessoalTempoServico: its PK_Falta, code and description, a list of
' PKFaltaFuncionario keys, day and hour figures, and four Descontar values. Every property passes
' straight through to its field. The constructor stores its eleven arguments as given and derives
' nothing, so any relation between the list and the day or hour figures is left to whoever fills
' it.
Namespace DALDTOs
    Public Class DTOListaFaltasDescontaTempoServico
        Private _FK_PessoalTempoServico As Int32
        Private _PK_Falta As Int32
        Private _Codigo_Falta As String
        Private _Descricao_Falta As String
        ''' <summary>
        ''' The list is held by reference: the constructor and the setter keep the caller's own List
        ''' object. Adding to or clearing that list elsewhere changes what this property returns,
        ''' and a Nothing argument stays Nothing rather than becoming an empty list.
        ''' </summary>
        Private _Lista_PKFaltaFuncionario As List(Of Int32)
        ''' <summary>
        ''' Days are an Int32 and hours a Double, and they are set independently. Neither is derived
        ''' from the list's count, so three keys in the list do not imply Dias_Faltas = 3.
        ''' </summary>
        Private _Dias_Faltas As Int32
        Private _TemposHoras_Faltas As Double
        ''' <summary>
        ''' These four are Int32 rather than Boolean, so the class accepts any integer, not only 0
        ''' and 1. Each is stored independently of the others.
        ''' </summary>
        Private _Descontar_Antiguidade As Int32
        Private _Descontar_Progressao As Int32
        Private _Descontar_Concurso As Int32
        Private _Descontar_Aposentacao As Int32

        Public Property FK_PessoalTempoServico() As Int32
            Get
                Return _FK_PessoalTempoServico
            End Get
            Set(ByVal value As Int32)
                _FK_PessoalTempoServico = value
            End Set
        End Property

        Public Property PK_Falta() As Int32
            Get
                Return _PK_Falta
            End Get
            Set(ByVal value As Int32)
                _PK_Falta = value
            End Set
        End Property

        Public Property Codigo_Falta() As String
            Get
                Return _Codigo_Falta
            End Get
            Set(ByVal value As String)
                _Codigo_Falta = value
            End Set
        End Property

        Public Property Descricao_Falta() As String
            Get
                Return _Descricao_Falta
            End Get
            Set(ByVal value As String)
                _Descricao_Falta = value
            End Set
        End Property

        ''' <summary>
        ''' The getter returns the same list instance that was stored, not a copy, so changes made
        ''' through it reach every holder of that list.
        ''' </summary>
        Public Property Lista_PKFaltaFuncionario As List(Of Int32)
            Get
                Return _Lista_PKFaltaFuncionario
            End Get
            Set(value As List(Of Int32))
                _Lista_PKFaltaFuncionario = value
            End Set
        End Property

        Public Property Dias_Faltas() As Int32
            Get
                Return _Dias_Faltas
            End Get
            Set(ByVal value As Int32)
                _Dias_Faltas = value
            End Set
        End Property

        Public Property TemposHoras_Faltas() As Double
            Get
                Return _TemposHoras_Faltas
            End Get
            Set(ByVal value As Double)
                _TemposHoras_Faltas = value
            End Set
        End Property

        Public Property Descontar_Antiguidade() As Int32
            Get
                Return _Descontar_Antiguidade
            End Get
            Set(ByVal value As Int32)
                _Descontar_Antiguidade = value
            End Set
        End Property

        Public Property Descontar_Progressao() As Int32
            Get
                Return _Descontar_Progressao
            End Get
            Set(ByVal value As Int32)
                _Descontar_Progressao = value
            End Set
        End Property

        Public Property Descontar_Concurso() As Int32
            Get
                Return _Descontar_Concurso
            End Get
            Set(ByVal value As Int32)
                _Descontar_Concurso = value
            End Set
        End Property

        Public Property Descontar_Aposentacao() As Int32
            Get
                Return _Descontar_Aposentacao
            End Get
            Set(ByVal value As Int32)
                _Descontar_Aposentacao = value
            End Set
        End Property

        ''' <summary>
        ''' Construtor
        ''' </summary>
        ''' <param name="FKPessoalTempoServico">FKPessoalTempoServico</param>
        ''' <param name="PKFalta">PKFalta</param>
        ''' <param name="CodigoFalta">CodigoFalta</param>
        ''' <param name="DescricaoFalta">DescricaoFalta</param>
        ''' <param name="ListaPKFaltaFuncionario">ListaPKFaltaFuncionario</param>
        ''' <param name="DiasFaltas">DiasFaltas</param>
        ''' <param name="TemposHorasFaltas">TemposHorasFaltas</param>
        ''' <param name="DescontarAntiguidade">DescontarAntiguidade</param>
        ''' <param name="DescontarProgressao">DescontarProgressao</param>
        ''' <param name="DescontarConcurso">DescontarConcurso</param>
        ''' <param name="DescontarAposentacao">DescontarAposentacao</param>
        Public Sub New(ByVal FKPessoalTempoServico As Int32, ByVal PKFalta As Int32, ByVal CodigoFalta As String, ByVal DescricaoFalta As String, ByVal ListaPKFaltaFuncionario As List(Of Int32), ByVal DiasFaltas As Int32, ByVal TemposHorasFaltas As Double, ByVal DescontarAntiguidade As Int32, ByVal DescontarProgressao As Int32, ByVal DescontarConcurso As Int32, ByVal DescontarAposentacao As Int32)
            ' The arguments go straight to the fields, bypassing the property setters.
            _FK_PessoalTempoServico = FKPessoalTempoServico
            _PK_Falta = PKFalta
            _Codigo_Falta = CodigoFalta
            _Descricao_Falta = DescricaoFalta
            _Lista_PKFaltaFuncionario = ListaPKFaltaFuncionario
            _Dias_Faltas = DiasFaltas
            _TemposHoras_Faltas = TemposHorasFaltas
            _Descontar_Antiguidade = DescontarAntiguidade
            _Descontar_Progressao = DescontarProgressao
            _Descontar_Concurso = DescontarConcurso
            _Descontar_Aposentacao = DescontarAposentacao

        End Sub
    End Class
End Namespace
