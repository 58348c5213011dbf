' Maps one row of a SubSonic-managed table onto typed properties of the partial Pessoal
' active-record class. Each property reads and writes one column through GetColumnValue and
' SetColumnValue, keyed by a Columns entry. Nullable date, Double and Integer columns are usually
' exposed twice: a value property that substitutes a fallback (1900-01-01 for dates, 0 for
' numbers) when the column is null, and an XmlIgnore'd HasValue flag that reports or changes
' whether the column is null. String columns pass through unchanged, so a null string stays
' Nothing. Value properties carry XmlAttribute, so XML serialization sees fallback values rather
' than nulls, while the flags stay out of the XML.
Imports SubSonic
Imports System.Xml.Serialization

Namespace DALGESTREC
    Partial Public Class Pessoal
        Inherits ActiveRecord(Of Pessoal)

#Region " Query Accessor"
        ''' <summary>
        ''' Creates a new Query bound to the class's Schema on every call, so conditions one caller
        ''' adds to its query are not shared with queries other callers obtain.
        ''' </summary>
        Public Shared Function CreateQuery() As Query
            Return New Query(Schema)
        End Function
#End Region

#Region " Columns "

        ''' <summary>
        ''' Numproc is read as a plain Integer rather than Integer?, so unlike Id_Categoria it has
        ''' no null fallback and no HasValue flag here; what comes back for a null column is up to
        ''' GetColumnValue.
        ''' </summary>
        <XmlAttribute("Numproc")> _
        Public Property Numproc() As Integer
            Get
                Return GetColumnValue(Of Integer)(Columns.Numproc)
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Numproc, value)
            End Set
        End Property

        ''' <summary>
        ''' String columns such as Nome pass straight through: the getter returns whatever
        ''' GetColumnValue yields, including Nothing, and the setter stores the given string with no
        ''' trimming, length check or validation at this level.
        ''' </summary>
        <XmlAttribute("Nome")> _
        Public Property Nome() As String
            Get
                Return GetColumnValue(Of String)(Columns.Nome)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Nome, value)
            End Set
        End Property

        <XmlAttribute("Sexo")> _
        Public Property Sexo() As String
            Get
                Return GetColumnValue(Of String)(Columns.Sexo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Sexo, value)
            End Set
        End Property

        ''' <summary>
        ''' Because this getter never returns null, XmlSerializer writes 1900-01-01 for a null
        ''' column. Deserializing that attribute calls the setter, so a row that started with a null
        ''' column comes back holding a real 1900-01-01 in it.
        ''' </summary>
        <XmlAttribute("Data_Nas")> _
        Public Property Data_Nas() As Date
            Get
                ' Reading as Date? lets a null column be detected before a plain Date has to be
                ' returned.
                Dim result As Date? = GetColumnValue(Of Date?)(Columns.Data_Nas)
                If Not result.HasValue Then
                    ' A null column reads as 1900-01-01, which cannot be told apart from a stored
                    ' 1900-01-01 through this getter; callers that must distinguish the two check
                    ' Data_NasHasValue.
                    Return New Date(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As Date)
                ' The setter always writes a non-null date; clearing the column is possible here
                ' only through Data_NasHasValue = False.
                SetColumnValue(Columns.Data_Nas, value)
            End Set
        End Property

        ''' <summary>
        ''' The flag is excluded from XML, so whether the column was null does not survive
        ''' serialization; only the Data_Nas attribute does.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Data_NasHasValue() As Boolean
            Get
                ' True exactly when the stored Date? has a value, even if that value equals the
                ' 1900-01-01 fallback; the If/Else simply returns HasValue.
                If Not GetColumnValue(Of Date?)(Columns.Data_Nas).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Reads the current value first so that setting True can tell a null column from
                ' one that already holds a date.
                Dim origValue As Date? = GetColumnValue(Of Date?)(Columns.Data_Nas)

                ' False clears the column by writing Nothing; afterwards Data_Nas reads 1900-01-01
                ' and this flag reads False.
                If Not value Then
                    SetColumnValue(Columns.Data_Nas, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Writes through the Data_Nas setter the same 1900-01-01 the getter uses as
                    ' its fallback. After a null column is flagged True, Data_Nas still reads
                    ' 1900-01-01, but the flag now reads True and the column is no longer null.
                    Me.Data_Nas = New Date(1900, 1, 1)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Data_NAS1 is a separate string column. Nothing in this class keeps it in step with
        ''' Data_Nas, so setting one leaves the other as it was.
        ''' </summary>
        <XmlAttribute("Data_NAS1")> _
        Public Property Data_NAS1() As String
            Get
                Return GetColumnValue(Of String)(Columns.Data_NAS1)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Data_NAS1, value)
            End Set
        End Property

        ''' <summary>
        ''' Pass-through string column; a null reads back as Nothing rather than an empty string.
        ''' </summary>
        <XmlAttribute("Morada")> _
        Public Property Morada() As String
            Get
                Return GetColumnValue(Of String)(Columns.Morada)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Morada, value)
            End Set
        End Property

        <XmlAttribute("Codpost")> _
        Public Property Codpost() As String
            Get
                Return GetColumnValue(Of String)(Columns.Codpost)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Codpost, value)
            End Set
        End Property

        <XmlAttribute("Telef")> _
        Public Property Telef() As String
            Get
                Return GetColumnValue(Of String)(Columns.Telef)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Telef, value)
            End Set
        End Property

        <XmlAttribute("Telemovel")> _
        Public Property Telemovel() As String
            Get
                Return GetColumnValue(Of String)(Columns.Telemovel)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Telemovel, value)
            End Set
        End Property

        ''' <summary>
        ''' Stored exactly as given; no format check on the value happens in this setter.
        ''' </summary>
        <XmlAttribute("Email")> _
        Public Property Email() As String
            Get
                Return GetColumnValue(Of String)(Columns.Email)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Email, value)
            End Set
        End Property

        <XmlAttribute("Numecan")> _
        Public Property Numecan() As String
            Get
                Return GetColumnValue(Of String)(Columns.Numecan)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Numecan, value)
            End Set
        End Property

        ''' <summary>
        ''' Numero_Bi uses Double with 0 as the null fallback, so a stored 0 and a null column both
        ''' read as 0 here; Numero_BiHasValue is the only way in this class to distinguish them.
        ''' </summary>
        <XmlAttribute("Numero_Bi")> _
        Public Property Numero_Bi() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Numero_Bi)
                If Not result.HasValue Then
                    ' Returned for a null column only; any stored number, including a negative
                    ' one, is returned unchanged by the next line.
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Numero_Bi, value)
            End Set
        End Property

        ''' <summary>
        ''' Excluded from XML like the date flags, so a serialized Numero_Bi of 0 does not say
        ''' whether the column was null or held 0.
        ''' </summary>
        <XmlIgnore()> _
        Public Property Numero_BiHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Numero_Bi).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Captured before any write so the True branch below can act only when the column
                ' was null.
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Numero_Bi)

                If Not value Then
                    ' Clearing writes Nothing; Numero_Bi then reads 0 and the flag reads False.
                    SetColumnValue(Columns.Numero_Bi, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Unlike the date flags, the numeric flags write 0 with SetColumnValue
                    ' directly instead of through the value property. For example, a null
                    ' Numero_Bi flagged True ends up holding 0: it still reads 0, but the flag now
                    ' reads True.
                    SetColumnValue(Columns.Numero_Bi, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Pass-through string column with no fallback; null stays Nothing.
        ''' </summary>
        <XmlAttribute("Arquivo")> _
        Public Property Arquivo() As String
            Get
                Return GetColumnValue(Of String)(Columns.Arquivo)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Arquivo, value)
            End Set
        End Property

        ''' <summary>
        ''' Follows the same pattern as Data_Nas: a null column reads as 1900-01-01, and XML
        ''' serialization therefore emits that date for a null column.
        ''' </summary>
        <XmlAttribute("Data_Emi")> _
        Public Property Data_Emi() As Date
            Get
                Dim result As Date? = GetColumnValue(Of Date?)(Columns.Data_Emi)
                If Not result.HasValue Then
                    ' The fallback is shared by all three date columns in this class, so a null
                    ' Data_Emi, Data_Val and Data_Nas all read as the same 1900-01-01.
                    Return New Date(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As Date)
                SetColumnValue(Columns.Data_Emi, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Data_EmiHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Date?)(Columns.Data_Emi).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Read first so that setting True can leave an existing Data_Emi untouched.
                Dim origValue As Date? = GetColumnValue(Of Date?)(Columns.Data_Emi)

                If Not value Then
                    ' Setting False makes the column null; Data_Emi then falls back to 1900-01-01
                    ' when read.
                    SetColumnValue(Columns.Data_Emi, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Only for a null column: goes through the Data_Emi setter and stores the same
                    ' date the getter uses as its fallback, so the visible value stays 1900-01-01
                    ' while the flag switches to True.
                    Me.Data_Emi = New Date(1900, 1, 1)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same null-to-1900-01-01 mapping as the other date columns; code comparing Data_Val with
        ''' another date sees the fallback, not a null, when the column is empty.
        ''' </summary>
        <XmlAttribute("Data_Val")> _
        Public Property Data_Val() As Date
            Get
                Dim result As Date? = GetColumnValue(Of Date?)(Columns.Data_Val)
                If Not result.HasValue Then
                    Return New Date(1900, 1, 1)
                End If
                Return result.Value
            End Get
            Set(ByVal value As Date)
                SetColumnValue(Columns.Data_Val, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Data_ValHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Date?)(Columns.Data_Val).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                ' Captures the stored Data_Val so the branches below can tell null from set.
                Dim origValue As Date? = GetColumnValue(Of Date?)(Columns.Data_Val)

                If Not value Then
                    SetColumnValue(Columns.Data_Val, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Writes 1900-01-01 through the Data_Val property only when the column was
                    ' null and the flag is being set True.
                    Me.Data_Val = New Date(1900, 1, 1)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Data_EMI1 is stored independently of Data_Emi; updating the Date property does not
        ''' change this string, and vice versa.
        ''' </summary>
        <XmlAttribute("Data_EMI1")> _
        Public Property Data_EMI1() As String
            Get
                Return GetColumnValue(Of String)(Columns.Data_EMI1)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Data_EMI1, value)
            End Set
        End Property

        ''' <summary>
        ''' Independent string column alongside Data_Val, with no syncing between the two in this
        ''' class.
        ''' </summary>
        <XmlAttribute("Data_VAL1")> _
        Public Property Data_VAL1() As String
            Get
                Return GetColumnValue(Of String)(Columns.Data_VAL1)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Data_VAL1, value)
            End Set
        End Property

        ''' <summary>
        ''' Pass-through string; any set of allowed values for Estado is not checked here.
        ''' </summary>
        <XmlAttribute("Estado")> _
        Public Property Estado() As String
            Get
                Return GetColumnValue(Of String)(Columns.Estado)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Estado, value)
            End Set
        End Property

        <XmlAttribute("Docente")> _
        Public Property Docente() As String
            Get
                Return GetColumnValue(Of String)(Columns.Docente)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Docente, value)
            End Set
        End Property

        <XmlAttribute("Vinc")> _
        Public Property Vinc() As String
            Get
                Return GetColumnValue(Of String)(Columns.Vinc)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Vinc, value)
            End Set
        End Property

        ''' <summary>
        ''' Double with 0 as the null fallback. For example, a stored 37.5 reads 37.5; after
        ''' NhsHasValue = False the column is null and Nhs reads 0.
        ''' </summary>
        <XmlAttribute("Nhs")> _
        Public Property Nhs() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Nhs)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Nhs, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NhsHasValue() As Boolean
            Get
                ' True only when the column holds a number, including 0, so a stored 0 reads True
                ' here while a null reads False.
                If Not GetColumnValue(Of Double?)(Columns.Nhs).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Nhs)

                If Not value Then
                    SetColumnValue(Columns.Nhs, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Only a null column is changed: it becomes 0 written directly with
                    ' SetColumnValue, so Nhs keeps reading 0 but NhsHasValue now returns True.
                    SetColumnValue(Columns.Nhs, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same Double-with-0-fallback mapping as Nhs; a null and a stored 0 both read 0 unless
        ''' HcompletoHasValue is checked.
        ''' </summary>
        <XmlAttribute("Hcompleto")> _
        Public Property Hcompleto() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Hcompleto)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Hcompleto, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property HcompletoHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Hcompleto).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Hcompleto)

                If Not value Then
                    SetColumnValue(Columns.Hcompleto, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Fills a null Hcompleto with 0 when the flag is set True; an existing value
                    ' is never overwritten by this setter.
                    SetColumnValue(Columns.Hcompleto, 0)
                End If
            End Set
        End Property

        <XmlAttribute("Gr")> _
        Public Property Gr() As String
            Get
                Return GetColumnValue(Of String)(Columns.Gr)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Gr, value)
            End Set
        End Property

        <XmlAttribute("Cat")> _
        Public Property Cat() As String
            Get
                Return GetColumnValue(Of String)(Columns.Cat)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Cat, value)
            End Set
        End Property

        ''' <summary>
        ''' Integer? column with 0 as the null fallback, unlike Numproc, which is read as a plain
        ''' Integer.
        ''' </summary>
        <XmlAttribute("Id_Categoria")> _
        Public Property Id_Categoria() As Integer
            Get
                Dim result As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Categoria)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Integer)
                SetColumnValue(Columns.Id_Categoria, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Id_CategoriaHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Integer?)(Columns.Id_Categoria).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Integer? = GetColumnValue(Of Integer?)(Columns.Id_Categoria)

                If Not value Then
                    SetColumnValue(Columns.Id_Categoria, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Unlike the Double flags, this goes through the Id_Categoria property setter,
                    ' which stores 0; either way a null column flagged True ends up holding 0.
                    Me.Id_Categoria = 0
                End If
            End Set
        End Property

        ''' <summary>
        ''' Double column, null reads 0; TabelaHasValue tells a null apart from a stored 0.
        ''' </summary>
        <XmlAttribute("Tabela")> _
        Public Property Tabela() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Tabela)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Tabela, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property TabelaHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Tabela).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Tabela)

                If Not value Then
                    SetColumnValue(Columns.Tabela, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Turns a null Tabela into 0 only when it was null before; a set value is
                    ' kept.
                    SetColumnValue(Columns.Tabela, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Escalao is a string column, separate from the Double column Escalao_Sf; the two are not
        ''' linked in this class.
        ''' </summary>
        <XmlAttribute("Escalao")> _
        Public Property Escalao() As String
            Get
                Return GetColumnValue(Of String)(Columns.Escalao)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Escalao, value)
            End Set
        End Property

        ''' <summary>
        ''' Null reads as 0, like the other Double columns.
        ''' </summary>
        <XmlAttribute("Cf")> _
        Public Property Cf() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Cf)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Cf, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property CfHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Cf).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Cf)

                If Not value Then
                    SetColumnValue(Columns.Cf, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Writes 0 into a null Cf when the flag is set True; Cf keeps reading 0 but
                    ' the flag changes to True.
                    SetColumnValue(Columns.Cf, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Pass-through string column.
        ''' </summary>
        <XmlAttribute("Habilit")> _
        Public Property Habilit() As String
            Get
                Return GetColumnValue(Of String)(Columns.Habilit)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Habilit, value)
            End Set
        End Property

        ''' <summary>
        ''' Double column; a null reads 0 and NumfilHasValue reports whether the column really holds
        ''' a number.
        ''' </summary>
        <XmlAttribute("Numfil")> _
        Public Property Numfil() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Numfil)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Numfil, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NumfilHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Numfil).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Numfil)

                If Not value Then
                    SetColumnValue(Columns.Numfil, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Only a null Numfil is changed to 0; a column that already holds a value is
                    ' left alone.
                    SetColumnValue(Columns.Numfil, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Same null-to-0 mapping as Numfil, on its own column.
        ''' </summary>
        <XmlAttribute("Nfildef")> _
        Public Property Nfildef() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Nfildef)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Nfildef, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NfildefHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Nfildef).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Nfildef)

                If Not value Then
                    SetColumnValue(Columns.Nfildef, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Fills a null Nfildef with 0 when the flag is set True.
                    SetColumnValue(Columns.Nfildef, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Double column with the usual 0 fallback for null.
        ''' </summary>
        <XmlAttribute("Abonos")> _
        Public Property Abonos() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Abonos)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Abonos, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property AbonosHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Abonos).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Abonos)

                If Not value Then
                    ' Clearing Abonos makes the column null; the getter then reads 0,
                    ' indistinguishable from a stored 0 except through AbonosHasValue.
                    SetColumnValue(Columns.Abonos, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    SetColumnValue(Columns.Abonos, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Double column independent of the string Escalao; a null reads 0.
        ''' </summary>
        <XmlAttribute("Escalao_Sf")> _
        Public Property Escalao_Sf() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Escalao_Sf)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Escalao_Sf, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Escalao_SfHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Escalao_Sf).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Escalao_Sf)

                If Not value Then
                    SetColumnValue(Columns.Escalao_Sf, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Writes 0 into a null Escalao_Sf only; an existing value is kept.
                    SetColumnValue(Columns.Escalao_Sf, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Double column; a null reads 0.
        ''' </summary>
        <XmlAttribute("Numtit")> _
        Public Property Numtit() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Numtit)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Numtit, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NumtitHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Numtit).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Numtit)

                If Not value Then
                    SetColumnValue(Columns.Numtit, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' A null Numtit flagged True becomes 0 written directly to the column.
                    SetColumnValue(Columns.Numtit, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Pass-through string columns follow from here; none of them gets a fallback, so a null
        ''' reads back as Nothing.
        ''' </summary>
        <XmlAttribute("Decdef")> _
        Public Property Decdef() As String
            Get
                Return GetColumnValue(Of String)(Columns.Decdef)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Decdef, value)
            End Set
        End Property

        <XmlAttribute("Consbf")> _
        Public Property Consbf() As String
            Get
                Return GetColumnValue(Of String)(Columns.Consbf)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Consbf, value)
            End Set
        End Property

        <XmlAttribute("Repfin")> _
        Public Property Repfin() As String
            Get
                Return GetColumnValue(Of String)(Columns.Repfin)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Repfin, value)
            End Set
        End Property

        ''' <summary>
        ''' Kept as text and stored exactly as set, with no format or length check in this class.
        ''' </summary>
        <XmlAttribute("Nib")> _
        Public Property Nib() As String
            Get
                Return GetColumnValue(Of String)(Columns.Nib)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Nib, value)
            End Set
        End Property

        <XmlAttribute("Banco")> _
        Public Property Banco() As String
            Get
                Return GetColumnValue(Of String)(Columns.Banco)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Banco, value)
            End Set
        End Property

        <XmlAttribute("Balcao")> _
        Public Property Balcao() As String
            Get
                Return GetColumnValue(Of String)(Columns.Balcao)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Balcao, value)
            End Set
        End Property

        ''' <summary>
        ''' Double column with 0 as the null fallback; Numero_CgaHasValue distinguishes a null from
        ''' a stored 0.
        ''' </summary>
        <XmlAttribute("Numero_Cga")> _
        Public Property Numero_Cga() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Numero_Cga)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Numero_Cga, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property Numero_CgaHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Numero_Cga).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Numero_Cga)

                If Not value Then
                    SetColumnValue(Columns.Numero_Cga, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Only a null Numero_Cga is filled with 0; an existing number stays as it is.
                    SetColumnValue(Columns.Numero_Cga, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Double column; a null reads 0.
        ''' </summary>
        <XmlAttribute("Taxairs")> _
        Public Property Taxairs() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Taxairs)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Taxairs, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property TaxairsHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Taxairs).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Taxairs)

                If Not value Then
                    SetColumnValue(Columns.Taxairs, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Makes a null Taxairs hold 0 when the flag is set True.
                    SetColumnValue(Columns.Taxairs, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Numeroadse is held as a string, unlike Numero_Bi and Numero_Cga, which are Doubles with
        ''' a 0 fallback.
        ''' </summary>
        <XmlAttribute("Numeroadse")> _
        Public Property Numeroadse() As String
            Get
                Return GetColumnValue(Of String)(Columns.Numeroadse)
            End Get
            Set(ByVal value As String)
                SetColumnValue(Columns.Numeroadse, value)
            End Set
        End Property

        ''' <summary>
        ''' Double column; a null reads 0 unless IndiceHasValue is checked.
        ''' </summary>
        <XmlAttribute("Indice")> _
        Public Property Indice() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Indice)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Indice, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property IndiceHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Indice).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Indice)

                If Not value Then
                    SetColumnValue(Columns.Indice, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' Fills a null Indice with 0 when the flag is set True; a set value is left
                    ' unchanged.
                    SetColumnValue(Columns.Indice, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Double column with the same 0 fallback for null.
        ''' </summary>
        <XmlAttribute("Numassp")> _
        Public Property Numassp() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Numassp)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Numassp, value)
            End Set
        End Property

        <XmlIgnore()> _
        Public Property NumasspHasValue() As Boolean
            Get
                If Not GetColumnValue(Of Double?)(Columns.Numassp).HasValue Then
                    Return False
                Else
                    Return True
                End If
            End Get
            Set(ByVal value As Boolean)
                Dim origValue As Double? = GetColumnValue(Of Double?)(Columns.Numassp)

                If Not value Then
                    SetColumnValue(Columns.Numassp, Nothing)
                ElseIf value And Not origValue.HasValue Then
                    ' A null Numassp flagged True becomes 0 written directly to the column.
                    SetColumnValue(Columns.Numassp, 0)
                End If
            End Set
        End Property

        ''' <summary>
        ''' Caixa_Me maps a null column to 0 like the other Doubles, but this file gives it no
        ''' HasValue flag, so through these properties a null and a stored 0 look the same.
        ''' </summary>
        <XmlAttribute("Caixa_Me")> _
        Public Property Caixa_Me() As Double
            Get
                Dim result As Double? = GetColumnValue(Of Double?)(Columns.Caixa_Me)
                If Not result.HasValue Then
                    Return 0
                End If
                Return result.Value
            End Get
            Set(ByVal value As Double)
                SetColumnValue(Columns.Caixa_Me, value)
            End Set
        End Property

#End Region

    End Class
End Namespace
