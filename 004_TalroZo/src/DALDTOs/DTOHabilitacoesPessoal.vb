' Holds one Habilitacao record for a person. It has integer keys for the Habilitacao, TipoEnsino,
' Instituicao and Curso, each beside its text, plus classification and dates as strings, some
' flags and an attachment object. All values come from one positional constructor and are stored
' unchecked. Keys and texts are private fields behind explicit properties, while the rest are
' public auto-properties with underscore names. Attachments use the nested
' DTOPessoalHabilitacaoAnexo type, which holds a key, a file name and bytes.
Imports TalroZo.DALDTOs

Namespace DALDTOs

    Public Class DTOHabilitacoesPessoal

        ''' <summary>
        ''' Each FK_ key is stored beside its matching text field, such as FK_Curso with Curso. The
        ''' constructor does not check that a key and its text agree, so changing one without the
        ''' other leaves them out of step.
        ''' </summary>
        Private _PK_PessoalHabilitacao As Integer
        Private _FK_Habilitacao As Integer
        Private _FK_TipoEnsino As Integer
        Private _FK_Instituicao As Integer
        Private _FK_Curso As Integer
        Private _Habilitacao As String
        Private _TipoEnsino As String
        Private _Instituicao As String
        Private _Curso As String
        ''' <summary>
        ''' Classificacao and DataConclusao are strings kept verbatim, so any numeric or date
        ''' comparison needs conversion by the caller.
        ''' </summary>
        Private _Classificacao As String
        Private _DataConclusao As String

        ''' <summary>
        ''' Property declarations without an access modifier are Public in a class, just like the
        ''' explicitly Public ones below, and both forms are auto-implemented.
        ''' </summary>
        Property _RequisitoProgressao As Boolean
        ''' <summary>
        ''' This holds the reference to the attachment object passed in. Nothing is accepted and is
        ''' not replaced with an empty instance, so readers must check it before reaching
        ''' _Anexo._Anexo.
        ''' </summary>
        Property _Anexo As DTOPessoalHabilitacaoAnexo

        Public Property _HabilitParaConcurso As Boolean
        Public Property _DataEfetivacao As String
        Public Property _OrigemRegistoIGEFE As Boolean
        Public Property _AtoPublicacaoDR As String


        ''' <summary>
        ''' These explicit properties only pass their private field through, so setting FK_Curso
        ''' does not update Curso or any other field.
        ''' </summary>
        Public Property PK_PessoalHabilitacao() As Integer
            Get
                Return _PK_PessoalHabilitacao
            End Get
            Set(ByVal value As Integer)
                _PK_PessoalHabilitacao = value
            End Set
        End Property

        Public Property FK_Habilitacao() As Integer
            Get
                Return _FK_Habilitacao
            End Get
            Set(ByVal value As Integer)
                _FK_Habilitacao = value
            End Set
        End Property

        Public Property FK_TipoEnsino() As Integer
            Get
                Return _FK_TipoEnsino
            End Get
            Set(ByVal value As Integer)
                _FK_TipoEnsino = value
            End Set
        End Property

        Public Property FK_Instituicao() As Integer
            Get
                Return _FK_Instituicao
            End Get
            Set(ByVal value As Integer)
                _FK_Instituicao = value
            End Set
        End Property

        Public Property FK_Curso() As Integer
            Get
                Return _FK_Curso
            End Get
            Set(ByVal value As Integer)
                _FK_Curso = value
            End Set
        End Property

        Public Property Habilitacao() As String
            Get
                Return _Habilitacao
            End Get
            Set(ByVal value As String)
                _Habilitacao = value
            End Set
        End Property

        Public Property TipoEnsino() As String
            Get
                Return _TipoEnsino
            End Get
            Set(ByVal value As String)
                _TipoEnsino = value
            End Set
        End Property

        Public Property Instituicao() As String
            Get
                Return _Instituicao
            End Get
            Set(ByVal value As String)
                _Instituicao = value
            End Set
        End Property

        Public Property Curso() As String
            Get
                Return _Curso
            End Get
            Set(ByVal value As String)
                _Curso = value
            End Set
        End Property

        Public Property Classificacao() As String
            Get
                Return _Classificacao
            End Get
            Set(ByVal value As String)
                _Classificacao = value
            End Set
        End Property

        Public Property DataConclusao() As String
            Get
                Return _DataConclusao
            End Get
            Set(ByVal value As String)
                _DataConclusao = value
            End Set
        End Property


        ''' <summary>
        ''' The parameters run as keys, then texts, then classification and date, then the remaining
        ''' extras. The four texts are adjacent Strings, from NomeHabilitacao to NomeCurso, so
        ''' passing them in another order compiles and puts each value in the wrong field.
        ''' </summary>
        Public Sub New(ByVal PKPessoalHabilitacao As Integer, ByVal FKHabilitacao As Integer, ByVal FKTipoEnsino As Integer, ByVal FKInstituicao As Integer, ByVal FKCurso As Integer, ByVal NomeHabilitacao As String, ByVal NomeTipoEnsino As String, ByVal NomeInstituicao As String, ByVal NomeCurso As String, ByVal ClassificacaoCurso As String, ByVal DataConclusaoCurso As String, ByVal RequisitoProgressao As Boolean, ByVal Anexo As DTOPessoalHabilitacaoAnexo, ByVal HabilitParaConcurso As Boolean, ByVal DataEfetivacao As String, ByVal OrigemRegistoIGEFE As Boolean, ByVal AtoPublicacaoDR As String)
            _PK_PessoalHabilitacao = PKPessoalHabilitacao
            _FK_Habilitacao = FKHabilitacao
            _FK_TipoEnsino = FKTipoEnsino
            _FK_Instituicao = FKInstituicao
            _FK_Curso = FKCurso
            _Habilitacao = NomeHabilitacao
            _TipoEnsino = NomeTipoEnsino
            _Instituicao = NomeInstituicao
            _Curso = NomeCurso
            _Classificacao = ClassificacaoCurso
            _DataConclusao = DataConclusaoCurso
            _RequisitoProgressao = RequisitoProgressao
            _Anexo = Anexo
            _HabilitParaConcurso = HabilitParaConcurso
            _DataEfetivacao = DataEfetivacao
            _OrigemRegistoIGEFE = OrigemRegistoIGEFE
            _AtoPublicacaoDR = AtoPublicacaoDR
        End Sub

        ''' <summary>
        ''' Because this type is nested, code outside must name it
        ''' DTOHabilitacoesPessoal.DTOPessoalHabilitacaoAnexo. It has the same shape as
        ''' DTOEmailGuiaVencimentoAnexos but names its text _NomeFicheiro.
        ''' </summary>
        Public Class DTOPessoalHabilitacaoAnexo

            Property _PKAnexo As Integer
            Property _NomeFicheiro As String
            ''' <summary>
            ''' The byte array reference is stored as given, so later changes to the caller's array
            ''' also show up here.
            ''' </summary>
            Property _Anexo As Byte()

            Public Sub New(ByVal PKAnexo As Integer, ByVal NomeFicheiro As String, ByVal Anexo As Byte())
                _PKAnexo = PKAnexo
                _NomeFicheiro = NomeFicheiro
                _Anexo = Anexo
            End Sub
        End Class
    End Class

End Namespace
