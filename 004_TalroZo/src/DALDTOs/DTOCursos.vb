' Holds a course record and derives read-only flags from its teaching-level key that say which
' kind of level it is. Setting FK_NivelEnsino asks
' EnsinoBasico.TurmaServiceNovoLayout.VerificaNivel for a dictionary keyed by NivelEnsino. It
' copies seven of those entries into the flags before storing the key, so the flags reflect the
' last key assigned. Both constructors assign FK_NivelEnsino, so building any course, including
' the empty one with key 0, runs that lookup.
Namespace DALDTOs
    Public Class DTOCursos
        Property PK_Curso As Integer
        Property Nome As String
        Property Abreviatura As String
        Property DecretoLei As String
        Property AbreviaturaNivelEnsino As String
        Property DesignacaoNivelEnsino As String
        Property CursoOficial As Boolean
        Property SaidaProfissional As String
        Property FK_CEFAreaFormacao As Integer
        Property Desactivado As Boolean
        Property CurriculoAcores As Boolean
        Property CursoComUC As Boolean
        ''' <summary>
        ''' These flags are read-only to callers. Their backing fields, such as _CEF, are written
        ''' only in the FK_NivelEnsino setter, so outside code changes them only by assigning a new
        ''' level key.
        ''' </summary>
        ReadOnly Property CEF As Boolean
        ReadOnly Property Secundario As Boolean
        ReadOnly Property Profij As Boolean
        ReadOnly Property Vocacional As Boolean
        ReadOnly Property Profissionalizante As Boolean
        ReadOnly Property Uneca As Boolean
        ReadOnly Property Licenciatura As Boolean
        Property FK_NivelEnsino As Integer
            Get
                Return _FK_NivelEnsino
            End Get
            Set(value As Integer)
                ' A new service object is created on every assignment. The returned dictionary
                ' must hold all seven keys read below; otherwise the indexer throws
                ' KeyNotFoundException before the key is stored.
                Dim obj As New EnsinoBasico.TurmaServiceNovoLayout
                Dim dic As Dictionary(Of EnsinoBasico.NivelEnsino, Boolean) = obj.VerificaNivel(value)
                _CEF = dic(EnsinoBasico.NivelEnsino.CEF)
                _Secundario = dic(EnsinoBasico.NivelEnsino.Secundario)
                _Profij = dic(EnsinoBasico.NivelEnsino.Profij)
                _Vocacional = dic(EnsinoBasico.NivelEnsino.Vocacional)
                _Profissionalizante = dic(EnsinoBasico.NivelEnsino.Profissionalizante)
                _Licenciatura = dic(EnsinoBasico.NivelEnsino.Licenciatura)
                _Uneca = dic(EnsinoBasico.NivelEnsino.Uneca)
                ' The key is stored last. If a lookup above throws, FK_NivelEnsino keeps its
                ' previous value, while flags copied before the failing read keep their new
                ' values.
                _FK_NivelEnsino = value
            End Set
        End Property
        Private _FK_NivelEnsino As Integer

        Property AnoLectivoInicio As Integer
        Property AnoLectivoFim As Integer
        Property FK_DirectorCurso As Integer
        Property Codigo_Interno As Integer
        Property DirectorCursoPodeEditarCurso As Boolean
        Public Sub New(ByVal PKCurso As Integer,
            ByVal NomeCurso As String,
            ByVal AbrevCurso As String,
            ByVal DecLeiCurso As String,
            ByVal FKNivelEnsino As Integer,
            ByVal abreviaturaNivelEnsino As String,
            ByVal designacaoNivelEnsino As String,
            ByVal Oficial As Boolean,
            ByVal saidaProfissional As String,
            ByVal fkCEFAreaFormacao As Integer,
            ByVal desactivo As Boolean,
            ByVal curriculoAcores As Boolean,
            ByVal anoLectivoInicio As Integer,
            ByVal anoLectivoFim As Integer,
            ByVal fkDirector As Integer,
            ByVal codInterno As Integer,
            ByVal diretorDeCursoPodeEditar As Boolean, Optional cursoComUC As Boolean = False)

            Me.DirectorCursoPodeEditarCurso = diretorDeCursoPodeEditar

            Me.PK_Curso = PKCurso
            Me.Nome = NomeCurso
            Me.Abreviatura = AbrevCurso
            Me.DecretoLei = DecLeiCurso
            ' This goes through the property setter, so the seven level flags are filled here from
            ' FKNivelEnsino during construction.
            Me.FK_NivelEnsino = FKNivelEnsino
            Me.AbreviaturaNivelEnsino = abreviaturaNivelEnsino
            Me.DesignacaoNivelEnsino = designacaoNivelEnsino
            Me.CursoOficial = Oficial
            Me.SaidaProfissional = saidaProfissional
            Me.FK_CEFAreaFormacao = fkCEFAreaFormacao
            Me.Desactivado = desactivo
            Me.CurriculoAcores = curriculoAcores
            Me.AnoLectivoInicio = anoLectivoInicio
            Me.AnoLectivoFim = anoLectivoFim
            Me.FK_DirectorCurso = fkDirector
            Me.Codigo_Interno = codInterno
            ' cursoComUC is False when the caller omits it.
            Me.CursoComUC = cursoComUC

        End Sub

        ''' <summary>
        ''' Builds an empty course: text fields become empty strings and numbers become zero, and
        ''' FK_NivelEnsino = 0 still runs the level lookup for key 0. FK_DirectorCurso,
        ''' Codigo_Interno and DirectorCursoPodeEditarCurso are not assigned and keep their type
        ''' defaults of 0 and False.
        ''' </summary>
        Public Sub New()
            Me.PK_Curso = 0
            Me.Nome = ""
            Me.Abreviatura = ""
            Me.DecretoLei = ""
            Me.FK_NivelEnsino = 0
            Me.AbreviaturaNivelEnsino = ""
            Me.DesignacaoNivelEnsino = ""
            Me.CursoOficial = False
            Me.SaidaProfissional = ""
            Me.FK_CEFAreaFormacao = 0
            Me.Desactivado = False
            Me.CurriculoAcores = False
            Me.AnoLectivoInicio = 0
            Me.AnoLectivoFim = 0
            Me.CursoComUC = False
        End Sub
    End Class
End Namespace
