''' <summary>
''' A level of teaching (pre-school, the three cycles of basic education, secondary, and the
''' vocational, professional, recurrent and adult tracks).
''' </summary>
Public NotInheritable Class NivelDeEnsino

    ''' <summary>
    ''' Codigo is the only field that Equals and GetHashCode look at; the shared instances below use
    ''' 1 to 17, each once, in declaration order.
    ''' </summary>
    Public ReadOnly Property Codigo As Integer
    Public ReadOnly Property Nome As String

    ''' <summary>
    ''' The constructor is private, so the seventeen shared fields are the only instances, and
    ''' comparing them by reference or by Equals gives the same outcome.
    ''' </summary>
    Private Sub New(codigo As Integer, nome As String)
        Me.Codigo = codigo
        Me.Nome = nome
    End Sub

    Public Shared ReadOnly PreEscolar As New NivelDeEnsino(1, "Pré-Escolar")
    Public Shared ReadOnly PrimeiroCiclo As New NivelDeEnsino(2, "1.º Ciclo")
    Public Shared ReadOnly SegundoCiclo As New NivelDeEnsino(3, "2.º Ciclo")
    Public Shared ReadOnly TerceiroCiclo As New NivelDeEnsino(4, "3.º Ciclo")
    Public Shared ReadOnly Secundario As New NivelDeEnsino(5, "Secundário")
    Public Shared ReadOnly CEF As New NivelDeEnsino(6, "Cursos de Educação e Formação")
    ''' <summary>
    ''' The vocational levels are split by the length in their names, and LevelEnum ties its years
    ''' to different ones: V2C_1 to Vocacional_2_Ciclo (7), V2C_2 to Vocacional_2_Ciclo_2 (8), and
    ''' V3C_2 and V3C_3 to 10 and 11.
    ''' </summary>
    Public Shared ReadOnly Vocacional_2_Ciclo As New NivelDeEnsino(7, "Vocacional 2.º Ciclo")
    Public Shared ReadOnly Vocacional_2_Ciclo_2 As New NivelDeEnsino(8, "Vocacional 2.º Ciclo (2 anos)")
    Public Shared ReadOnly Vocacional_3_Ciclo As New NivelDeEnsino(9, "Vocacional 3.º Ciclo")
    Public Shared ReadOnly Vocacional_3_Ciclo_2 As New NivelDeEnsino(10, "Vocacional 3.º Ciclo (2 anos)")
    Public Shared ReadOnly Vocacional_3_Ciclo_3 As New NivelDeEnsino(11, "Vocacional 3.º Ciclo (3 anos)")
    Public Shared ReadOnly Vocacional_Sec_1 As New NivelDeEnsino(12, "Vocacional Secundário (1 ano)")
    Public Shared ReadOnly Vocacional_Sec_2 As New NivelDeEnsino(13, "Vocacional Secundário (2 anos)")
    Public Shared ReadOnly Vocacional_Sec_3 As New NivelDeEnsino(14, "Vocacional Secundário (3 anos)")
    Public Shared ReadOnly Profissional As New NivelDeEnsino(15, "Ensino Profissional")
    Public Shared ReadOnly Recorrente As New NivelDeEnsino(16, "Ensino Recorrente")
    Public Shared ReadOnly EFA As New NivelDeEnsino(17, "Educação e Formação de Adultos")

    ''' <summary>
    ''' TryCast yields Nothing for a null or for another type, so Equals is False then; otherwise
    ''' only the codes are compared.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Dim other = TryCast(obj, NivelDeEnsino)
        Return other IsNot Nothing AndAlso other.Codigo = Codigo
    End Function

    ''' <summary>
    ''' Returning Codigo keeps hashes consistent with Equals, so levels can serve as dictionary or
    ''' set keys.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return Codigo
    End Function

    ''' <summary>
    ''' ToString gives Nome, so a level shown in a list or joined into a string reads as "Ensino
    ''' Profissional" rather than as the type name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nome
    End Function

End Class

''' <summary>
''' A school year (ano de escolaridade). ID is the year's key in the school's tables (NomeAnoEscolar);
''' Order is the key the professional and recurrent databases give the same year; the levels are
''' listed in the order of OrdemDeVisualizacao.
''' </summary>
Public Structure LevelEnum
    Implements IEquatable(Of LevelEnum)

    ''' <summary>
    ''' ID is the only field that equality, hashing and TryGetLevelByID use; its values are unique
    ''' but not contiguous (1–16, 21–33, 42–46, 100, 114–116, 214–216), and a default LevelEnum has
    ''' ID 0, which matches no level.
    ''' </summary>
    Public ReadOnly ID As Integer
    Public ReadOnly NomeReduzido As String
    Public ReadOnly Nome As String
    Public ReadOnly NivelDeEnsino As NivelDeEnsino
    ''' <summary>
    ''' OrdemDeVisualizacao is not passed in: the constructor numbers each level by when its shared
    ''' field is built, giving P3 1, Y12 16, CEF_1A_1 17, V2C_1 27, Y10Pro 35, Y10Rec 38 and EFA 41,
    ''' so the CEF levels come before V2C_1 even though its ID 21 is lower than CEF_1A_1's 24.
    ''' </summary>
    Public ReadOnly OrdemDeVisualizacao As Integer
    ''' <summary>
    ''' Order repeats across tracks: Y10, Y10Pro and Y10Rec all have 14, so it is unique only within
    ''' one of the arrays that ByOrder searches.
    ''' </summary>
    Public ReadOnly Order As Integer

    ''' <summary>
    ''' Reordering the shared level declarations renumbers OrdemDeVisualizacao, which changes the
    ''' order of All, the class order from the warehouse's GetClasses and the ranges that
    ''' GetLevelsBetween returns.
    ''' </summary>
    Private Sub New(id As Integer, nomeReduzido As String, nome As String, nivel As NivelDeEnsino, order As Integer)
        Me.ID = id
        Me.NomeReduzido = nomeReduzido
        Me.Nome = nome
        Me.NivelDeEnsino = nivel
        Me.Order = order
        ' Shared fields are initialised in declaration order, so incrementing before assigning
        ' numbers the first level 1 and the forty-first 41.
        _count += 1
        Me.OrdemDeVisualizacao = _count
    End Sub

    ''' <summary>
    ''' _count has no initializer, so it is 0 when P3 is built, and once every level exists it stays
    ''' at 41.
    ''' </summary>
    Private Shared _count As Integer

    Public Shared ReadOnly P3 As New LevelEnum(1, "3 anos", "Pré-escolar 3 anos", NivelDeEnsino.PreEscolar, 1)
    Public Shared ReadOnly P4 As New LevelEnum(2, "4 anos", "Pré-escolar 4 anos", NivelDeEnsino.PreEscolar, 2)
    Public Shared ReadOnly P5 As New LevelEnum(3, "5 anos", "Pré-escolar 5 anos", NivelDeEnsino.PreEscolar, 3)
    Public Shared ReadOnly P6 As New LevelEnum(4, "6 anos", "Pré-escolar 6 anos", NivelDeEnsino.PreEscolar, 4)
    Public Shared ReadOnly Y1 As New LevelEnum(5, "1.º", "1.º ano", NivelDeEnsino.PrimeiroCiclo, 5)
    Public Shared ReadOnly Y2 As New LevelEnum(6, "2.º", "2.º ano", NivelDeEnsino.PrimeiroCiclo, 6)
    Public Shared ReadOnly Y3 As New LevelEnum(7, "3.º", "3.º ano", NivelDeEnsino.PrimeiroCiclo, 7)
    Public Shared ReadOnly Y4 As New LevelEnum(8, "4.º", "4.º ano", NivelDeEnsino.PrimeiroCiclo, 8)
    Public Shared ReadOnly Y5 As New LevelEnum(9, "5.º", "5.º ano", NivelDeEnsino.SegundoCiclo, 9)
    Public Shared ReadOnly Y6 As New LevelEnum(10, "6.º", "6.º ano", NivelDeEnsino.SegundoCiclo, 10)
    Public Shared ReadOnly Y7 As New LevelEnum(11, "7.º", "7.º ano", NivelDeEnsino.TerceiroCiclo, 11)
    Public Shared ReadOnly Y8 As New LevelEnum(12, "8.º", "8.º ano", NivelDeEnsino.TerceiroCiclo, 12)
    Public Shared ReadOnly Y9 As New LevelEnum(13, "9.º", "9.º ano", NivelDeEnsino.TerceiroCiclo, 13)
    Public Shared ReadOnly Y10 As New LevelEnum(14, "10.º", "10.º ano", NivelDeEnsino.Secundario, 14)
    Public Shared ReadOnly Y11 As New LevelEnum(15, "11.º", "11.º ano", NivelDeEnsino.Secundario, 15)
    Public Shared ReadOnly Y12 As New LevelEnum(16, "12.º", "12.º ano", NivelDeEnsino.Secundario, 16)
    Public Shared ReadOnly CEF_1A_1 As New LevelEnum(24, "CEF T1A 1.º", "CEF Tipo 1A, 1.º ano", NivelDeEnsino.CEF, 24)
    Public Shared ReadOnly CEF_1A_2 As New LevelEnum(25, "CEF T1A 2.º", "CEF Tipo 1A, 2.º ano", NivelDeEnsino.CEF, 25)
    Public Shared ReadOnly CEF_1B As New LevelEnum(26, "CEF T1B", "CEF Tipo 1B", NivelDeEnsino.CEF, 26)
    Public Shared ReadOnly CEF_2_1 As New LevelEnum(27, "CEF T2 1.º", "CEF Tipo 2, 1.º ano", NivelDeEnsino.CEF, 27)
    Public Shared ReadOnly CEF_2_2 As New LevelEnum(28, "CEF T2 2.º", "CEF Tipo 2, 2.º ano", NivelDeEnsino.CEF, 28)
    Public Shared ReadOnly CEF_3 As New LevelEnum(29, "CEF T3", "CEF Tipo 3", NivelDeEnsino.CEF, 29)
    Public Shared ReadOnly CEF_4 As New LevelEnum(30, "CEF T4", "CEF Tipo 4", NivelDeEnsino.CEF, 30)
    Public Shared ReadOnly CEF_5_1 As New LevelEnum(31, "CEF T5 1.º", "CEF Tipo 5, 1.º ano", NivelDeEnsino.CEF, 31)
    Public Shared ReadOnly CEF_5_2 As New LevelEnum(32, "CEF T5 2.º", "CEF Tipo 5, 2.º ano", NivelDeEnsino.CEF, 32)
    Public Shared ReadOnly CEF_6 As New LevelEnum(33, "CEF T6", "CEF Tipo 6", NivelDeEnsino.CEF, 33)
    Public Shared ReadOnly V2C_1 As New LevelEnum(21, "Voc 2.º C 1.º", "Vocacional 2.º ciclo, 1.º ano", NivelDeEnsino.Vocacional_2_Ciclo, 21)
    Public Shared ReadOnly V2C_2 As New LevelEnum(22, "Voc 2.º C 2.º", "Vocacional 2.º ciclo, 2.º ano", NivelDeEnsino.Vocacional_2_Ciclo_2, 22)
    Public Shared ReadOnly V3C_1 As New LevelEnum(23, "Voc 3.º C 1.º", "Vocacional 3.º ciclo, 1.º ano", NivelDeEnsino.Vocacional_3_Ciclo, 23)
    Public Shared ReadOnly V3C_2 As New LevelEnum(42, "Voc 3.º C 2.º", "Vocacional 3.º ciclo, 2.º ano", NivelDeEnsino.Vocacional_3_Ciclo_2, 42)
    Public Shared ReadOnly V3C_3 As New LevelEnum(43, "Voc 3.º C 3.º", "Vocacional 3.º ciclo, 3.º ano", NivelDeEnsino.Vocacional_3_Ciclo_3, 43)
    Public Shared ReadOnly VSec_1 As New LevelEnum(44, "Voc Sec 1.º", "Vocacional secundário, 1.º ano", NivelDeEnsino.Vocacional_Sec_1, 44)
    Public Shared ReadOnly VSec_2 As New LevelEnum(45, "Voc Sec 2.º", "Vocacional secundário, 2.º ano", NivelDeEnsino.Vocacional_Sec_2, 45)
    Public Shared ReadOnly VSec_3 As New LevelEnum(46, "Voc Sec 3.º", "Vocacional secundário, 3.º ano", NivelDeEnsino.Vocacional_Sec_3, 46)
    Public Shared ReadOnly Y10Pro As New LevelEnum(114, "10.º Pro", "10.º ano profissional", NivelDeEnsino.Profissional, 14)
    Public Shared ReadOnly Y11Pro As New LevelEnum(115, "11.º Pro", "11.º ano profissional", NivelDeEnsino.Profissional, 15)
    Public Shared ReadOnly Y12Pro As New LevelEnum(116, "12.º Pro", "12.º ano profissional", NivelDeEnsino.Profissional, 16)
    Public Shared ReadOnly Y10Rec As New LevelEnum(214, "10.º Rec", "10.º ano recorrente", NivelDeEnsino.Recorrente, 14)
    Public Shared ReadOnly Y11Rec As New LevelEnum(215, "11.º Rec", "11.º ano recorrente", NivelDeEnsino.Recorrente, 15)
    Public Shared ReadOnly Y12Rec As New LevelEnum(216, "12.º Rec", "12.º ano recorrente", NivelDeEnsino.Recorrente, 16)
    Public Shared ReadOnly EFA As New LevelEnum(100, "EFA", "Educação e Formação de Adultos", NivelDeEnsino.EFA, 100)

    ''' <summary>
    ''' The group arrays are declared after the levels they hold; shared fields initialise top to
    ''' bottom, so arrays placed earlier would capture default LevelEnum values with ID 0.
    ''' </summary>
    Public Shared ReadOnly AnosPre As LevelEnum() = {P3, P4, P5, P6}
    Public Shared ReadOnly AnosBasico As LevelEnum() = {Y1, Y2, Y3, Y4, Y5, Y6, Y7, Y8, Y9}
    Public Shared ReadOnly AnosSecundario As LevelEnum() = {Y10, Y11, Y12}
    Public Shared ReadOnly AnosCEF As LevelEnum() = {CEF_1A_1, CEF_1A_2, CEF_1B, CEF_2_1, CEF_2_2, CEF_3, CEF_4, CEF_5_1, CEF_5_2, CEF_6}
    Public Shared ReadOnly AnosVocacional As LevelEnum() = {V2C_1, V2C_2, V3C_1, V3C_2, V3C_3, VSec_1, VSec_2, VSec_3}
    Public Shared ReadOnly AnosProfissional As LevelEnum() = {Y10Pro, Y11Pro, Y12Pro}
    Public Shared ReadOnly AnosRecorrente As LevelEnum() = {Y10Rec, Y11Rec, Y12Rec}

    ''' <summary>Every level, in display order.</summary>
    Public Shared ReadOnly All As LevelEnum() = AnosPre.Concat(AnosBasico).Concat(AnosSecundario).Concat(AnosCEF).
        Concat(AnosVocacional).Concat(AnosProfissional).Concat(AnosRecorrente).Concat({EFA}).
        OrderBy(Function(x) x.OrdemDeVisualizacao).ToArray()

    ''' <summary>
    ''' A linear scan of All's 41 levels in which the first ID match wins; an unknown ID such as 17
    ''' or 0 yields a Nullable without a value rather than a default level, and an ID of 24 returns
    ''' CEF_1A_1.
    ''' </summary>
    Public Shared Function TryGetLevelByID(id As Integer) As LevelEnum?
        For Each level In All
            If level.ID = id Then Return level
        Next
        Return Nothing
    End Function

    ''' <summary>The level of that ID; an unknown ID throws ArgumentException.</summary>
    Public Shared Function GetLevelByID(id As Integer) As LevelEnum
        ' Turns the empty result into an ArgumentException, for example for ID 20, which falls
        ' between Y12 (16) and V2C_1 (21).
        Dim level = TryGetLevelByID(id)
        If Not level.HasValue Then Throw New ArgumentException("Unknown level " & id, NameOf(id))
        Return level.Value
    End Function

    ''' <summary>The professional year that the professional database keys as order (14, 15, 16).</summary>
    Public Shared Function GetLevelByOrderProfissional(order As Integer) As LevelEnum
        ' Searches only AnosProfissional, so an order of 15 gives Y11Pro (ID 115) and never Y11 or
        ' Y11Rec, which share that order.
        Return ByOrder(AnosProfissional, order)
    End Function

    ''' <summary>The recurrent year that the recurrent database keys as order (14, 15, 16).</summary>
    Public Shared Function GetLevelByOrderRecorrente(order As Integer) As LevelEnum
        ' Works the same way over AnosRecorrente: an order of 16 gives Y12Rec (ID 216), and 17
        ' throws.
        Return ByOrder(AnosRecorrente, order)
    End Function

    ''' <summary>
    ''' Returns the first level, in array order, whose Order matches; when none matches it throws
    ''' instead of returning a default level with ID 0.
    ''' </summary>
    Private Shared Function ByOrder(levels As LevelEnum(), order As Integer) As LevelEnum
        For Each level In levels
            If level.Order = order Then Return level
        Next
        Throw New ArgumentException("Unknown year order " & order, NameOf(order))
    End Function

    ''' <summary>The levels from first to last in display order, both included (empty when last comes before first).</summary>
    Public Shared Function GetLevelsBetween(first As LevelEnum, last As LevelEnum) As IEnumerable(Of LevelEnum)
        ' Filters on display order, not on ID: Y10 (14) to CEF_1B (19) gives Y10, Y11, Y12,
        ' CEF_1A_1, CEF_1A_2 and CEF_1B. ToList materialises the result, so the filter runs only
        ' once.
        Return All.Where(Function(x) x.OrdemDeVisualizacao >= first.OrdemDeVisualizacao AndAlso x.OrdemDeVisualizacao <= last.OrdemDeVisualizacao).ToList()
    End Function

    ''' <summary>
    ''' Equality rests on ID alone; the names, the teaching level and both orders are ignored.
    ''' </summary>
    Public Overloads Function Equals(other As LevelEnum) As Boolean Implements IEquatable(Of LevelEnum).Equals
        Return ID = other.ID
    End Function

    ''' <summary>
    ''' TypeOf is False for Nothing and for other types, so the DirectCast unboxing runs only on a
    ''' boxed LevelEnum.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        Return TypeOf obj Is LevelEnum AndAlso Equals(DirectCast(obj, LevelEnum))
    End Function

    ''' <summary>
    ''' Hashing by ID keeps levels consistent with Equals when they are used as dictionary or set
    ''' keys or passed through Distinct.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        Return ID
    End Function

    ''' <summary>
    ''' ToString gives the short name, such as "10.º Pro", so lists and concatenations show that
    ''' instead of the full Nome.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return NomeReduzido
    End Function

    ''' <summary>
    ''' The operators compare IDs as Equals does, so two default LevelEnum values (ID 0) are equal
    ''' to each other and to no real level.
    ''' </summary>
    Public Shared Operator =(a As LevelEnum, b As LevelEnum) As Boolean
        Return a.ID = b.ID
    End Operator

    Public Shared Operator <>(a As LevelEnum, b As LevelEnum) As Boolean
        Return a.ID <> b.ID
    End Operator

End Structure
