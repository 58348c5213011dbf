Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the TabelaIRT table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TabelaIRT
		Inherits ActiveRecord(Of TabelaIRT)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record for insertion. The shared schema is ensured first so that
		''' SetDefaults and MarkNew act on a class whose columns are already registered.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With False the
		''' record gets no defaults at all, and with True it gets ForceDefaults instead. Overload
		''' resolution sends a Boolean argument here, so a Boolean can never reach the key-loading
		''' overload that takes Object.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the parameterless constructor and both loading constructors. The Boolean
		''' constructor is the only one that skips it.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row through the primary key PK_Irt. Defaults are applied before
		''' LoadByKey, and MarkNew is not called afterwards, so the instance reflects the loaded row
		''' and is not marked new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is meant to be one of the Columns strings. For example, Columns.AnoCivil
		''' passes "AnoCivil", which must match a ColumnName registered in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property go through here. GetTableSchema does nothing
		''' once IsSchemaInitialized reports true.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds BaseSchema lazily on first access. The static typed-column properties and
		''' CreateQuery read through here, so they work before any instance has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' Defines table TabelaIRT in schema dbo on provider SubSonicProviderPessoal. The order of
		''' the Columns.Add calls is a contract: the typed-column properties fetch columns by
		''' position, from AnoCivil at 0 to ValorExcesso at 10. Inserting or reordering a column
		''' shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("TabelaIRT", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Every nullable non-string column defined here has a matching HasValue property:
				' AnoCivil, DeletedOn, Taxa, LimiteDe, LimiteAte, ValorParcela and ValorExcesso.
				' The three string columns do not.
				Dim colvarAnoCivil As New TableSchema.TableColumn(schema)
				colvarAnoCivil.ColumnName = "AnoCivil"
				colvarAnoCivil.DataType = DbType.Int32
				colvarAnoCivil.MaxLength = 0
				colvarAnoCivil.AutoIncrement = False
				colvarAnoCivil.IsNullable = True
				colvarAnoCivil.IsPrimaryKey = False
				colvarAnoCivil.IsForeignKey = False
				colvarAnoCivil.IsReadOnly = False
				schema.Columns.Add(colvarAnoCivil)

				Dim colvarDeletedOn As New TableSchema.TableColumn(schema)
				colvarDeletedOn.ColumnName = "DeletedOn"
				colvarDeletedOn.DataType = DbType.DateTime
				colvarDeletedOn.MaxLength = 0
				colvarDeletedOn.AutoIncrement = False
				colvarDeletedOn.IsNullable = True
				colvarDeletedOn.IsPrimaryKey = False
				colvarDeletedOn.IsForeignKey = False
				colvarDeletedOn.IsReadOnly = False
				schema.Columns.Add(colvarDeletedOn)

				' This is the only key column. It is auto-incrementing and non-nullable, which is
				' why its property reads a plain Integer and has no HasValue companion.
				Dim colvarPk_Irt As New TableSchema.TableColumn(schema)
				colvarPk_Irt.ColumnName = "PK_Irt"
				colvarPk_Irt.DataType = DbType.Int32
				colvarPk_Irt.MaxLength = 0
				colvarPk_Irt.AutoIncrement = True
				colvarPk_Irt.IsNullable = False
				colvarPk_Irt.IsPrimaryKey = True
				colvarPk_Irt.IsForeignKey = False
				colvarPk_Irt.IsReadOnly = False
				schema.Columns.Add(colvarPk_Irt)

				Dim colvarTaxa As New TableSchema.TableColumn(schema)
				colvarTaxa.ColumnName = "Taxa"
				colvarTaxa.DataType = DbType.Double
				colvarTaxa.MaxLength = 0
				colvarTaxa.AutoIncrement = False
				colvarTaxa.IsNullable = True
				colvarTaxa.IsPrimaryKey = False
				colvarTaxa.IsForeignKey = False
				colvarTaxa.IsReadOnly = False
				schema.Columns.Add(colvarTaxa)

				Dim colvarEscalao As New TableSchema.TableColumn(schema)
				colvarEscalao.ColumnName = "Escalao"
				colvarEscalao.DataType = DbType.String
				colvarEscalao.MaxLength = 0
				colvarEscalao.AutoIncrement = False
				colvarEscalao.IsNullable = True
				colvarEscalao.IsPrimaryKey = False
				colvarEscalao.IsForeignKey = False
				colvarEscalao.IsReadOnly = False
				schema.Columns.Add(colvarEscalao)

				Dim colvarLimiteDe As New TableSchema.TableColumn(schema)
				colvarLimiteDe.ColumnName = "LimiteDe"
				colvarLimiteDe.DataType = DbType.Double
				colvarLimiteDe.MaxLength = 0
				colvarLimiteDe.AutoIncrement = False
				colvarLimiteDe.IsNullable = True
				colvarLimiteDe.IsPrimaryKey = False
				colvarLimiteDe.IsForeignKey = False
				colvarLimiteDe.IsReadOnly = False
				schema.Columns.Add(colvarLimiteDe)

				Dim colvarLimiteAte As New TableSchema.TableColumn(schema)
				colvarLimiteAte.ColumnName = "LimiteAte"
				colvarLimiteAte.DataType = DbType.Double
				colvarLimiteAte.MaxLength = 0
				colvarLimiteAte.AutoIncrement = False
				colvarLimiteAte.IsNullable = True
				colvarLimiteAte.IsPrimaryKey = False
				colvarLimiteAte.IsForeignKey = False
				colvarLimiteAte.IsReadOnly = False
				schema.Columns.Add(colvarLimiteAte)

				Dim colvarTipoParcela As New TableSchema.TableColumn(schema)
				colvarTipoParcela.ColumnName = "TipoParcela"
				colvarTipoParcela.DataType = DbType.String
				colvarTipoParcela.MaxLength = 0
				colvarTipoParcela.AutoIncrement = False
				colvarTipoParcela.IsNullable = True
				colvarTipoParcela.IsPrimaryKey = False
				colvarTipoParcela.IsForeignKey = False
				colvarTipoParcela.IsReadOnly = False
				schema.Columns.Add(colvarTipoParcela)

				Dim colvarValorParcela As New TableSchema.TableColumn(schema)
				colvarValorParcela.ColumnName = "ValorParcela"
				colvarValorParcela.DataType = DbType.Double
				colvarValorParcela.MaxLength = 0
				colvarValorParcela.AutoIncrement = False
				colvarValorParcela.IsNullable = True
				colvarValorParcela.IsPrimaryKey = False
				colvarValorParcela.IsForeignKey = False
				colvarValorParcela.IsReadOnly = False
				schema.Columns.Add(colvarValorParcela)

				Dim colvarTipoExcesso As New TableSchema.TableColumn(schema)
				colvarTipoExcesso.ColumnName = "TipoExcesso"
				colvarTipoExcesso.DataType = DbType.String
				colvarTipoExcesso.MaxLength = 0
				colvarTipoExcesso.AutoIncrement = False
				colvarTipoExcesso.IsNullable = True
				colvarTipoExcesso.IsPrimaryKey = False
				colvarTipoExcesso.IsForeignKey = False
				colvarTipoExcesso.IsReadOnly = False
				schema.Columns.Add(colvarTipoExcesso)

				Dim colvarValorExcesso As New TableSchema.TableColumn(schema)
				colvarValorExcesso.ColumnName = "ValorExcesso"
				colvarValorExcesso.DataType = DbType.Double
				colvarValorExcesso.MaxLength = 0
				colvarValorExcesso.AutoIncrement = False
				colvarValorExcesso.IsNullable = True
				colvarValorExcesso.IsPrimaryKey = False
				colvarValorExcesso.IsForeignKey = False
				colvarValorExcesso.IsReadOnly = False
				schema.Columns.Add(colvarValorExcesso)

				' BaseSchema is assigned only after all eleven columns exist. The same object is
				' then registered with the provider under "TabelaIRT", so lookups by that table
				' name on the provider resolve to this definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("TabelaIRT", schema)
			End If
		End Sub

		''' <summary>
		''' Passing Schema, rather than BaseSchema, means the schema is built here if nothing else
		''' has built it yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("AnoCivil")> _
		Public Property AnoCivil() As Integer
			Get
				' A null column reads as 0, so a stored 0 and a missing year look the same here.
				' Use AnoCivilHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoCivil, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AnoCivilHasValue() As Boolean
			Get
				' Setting False writes null. Setting True writes 0 only when the column is
				' currently null, and otherwise keeps the existing value. For example, with
				' AnoCivil null, setting this to True makes AnoCivil read 0 and this property read
				' True.
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoCivil)
				If Not value Then
					SetColumnValue(Columns.AnoCivil, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoCivil, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A null DeletedOn reads as the fixed DateTime constructed below, not
				' DateTime.MinValue. To detect null, check DeletedOnHasValue rather than comparing
				' against that date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a null column stores the same sentinel DateTime the getter
				' already returns. The value read back does not change, but HasValue becomes True
				' and the column is no longer null.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Pk_Irt")> _
		Public Property Pk_Irt() As Integer
			Get
				' Reads through Columns.Pk_Irt, which holds "PK_Irt". The XML attribute uses the
				' property spelling Pk_Irt, not the column spelling.
				Return GetColumnValue(Of Integer)(Columns.Pk_Irt)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_Irt, value)
			End Set
		End Property

		<XmlAttribute("Taxa")> _
		Public Property Taxa() As Double
			Get
				' Same null-to-0 rule as AnoCivil. A null Taxa and a Taxa of 0 both read 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Taxa)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Taxa, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TaxaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Taxa) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True leaves an existing rate untouched and only fills a null column with
				' 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Taxa)
				If Not value Then
					SetColumnValue(Columns.Taxa, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Taxa, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Escalao")> _
		Public Property Escalao() As String
			Get
				' String columns are returned exactly as GetColumnValue yields them. No default is
				' substituted and there is no HasValue pair.
				Return GetColumnValue(Of String)(Columns.Escalao)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Escalao, value)
			End Set
		End Property

		<XmlAttribute("LimiteDe")> _
		Public Property LimiteDe() As Double
			Get
				' If both LimiteDe and LimiteAte are null, they read 0 and 0. That is
				' indistinguishable from stored zeros unless the HasValue properties are checked.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteDe)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.LimiteDe, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property LimiteDeHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.LimiteDe) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to null. True only fills a null column with 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteDe)
				If Not value Then
					SetColumnValue(Columns.LimiteDe, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteDe, 0)
				End If
			End Set
		End Property

		<XmlAttribute("LimiteAte")> _
		Public Property LimiteAte() As Double
			Get
				' Null reads as 0, as with LimiteDe.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteAte)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.LimiteAte, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property LimiteAteHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.LimiteAte) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting True on a column already holding a value, for example 1500, keeps 1500
				' rather than resetting it to 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.LimiteAte)
				If Not value Then
					SetColumnValue(Columns.LimiteAte, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.LimiteAte, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoParcela")> _
		Public Property TipoParcela() As String
			Get
				' Returned as stored, with no default for null.
				Return GetColumnValue(Of String)(Columns.TipoParcela)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoParcela, value)
			End Set
		End Property

		<XmlAttribute("ValorParcela")> _
		Public Property ValorParcela() As Double
			Get
				' Null reads as 0. Use ValorParcelaHasValue to distinguish a null column from a
				' stored 0.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorParcela)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorParcela, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorParcelaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorParcela) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorParcela)
				If Not value Then
					SetColumnValue(Columns.ValorParcela, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorParcela, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TipoExcesso")> _
		Public Property TipoExcesso() As String
			Get
				' Returned as stored, with no default for null.
				Return GetColumnValue(Of String)(Columns.TipoExcesso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.TipoExcesso, value)
			End Set
		End Property

		<XmlAttribute("ValorExcesso")> _
		Public Property ValorExcesso() As Double
			Get
				' Null reads as 0, following the same pattern as the other Double columns.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorExcesso)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorExcesso, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property ValorExcessoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorExcesso) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' The last HasValue pair. Its rules match the others: False writes null, and True
				' writes 0 only over null.
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorExcesso)
				If Not value Then
					SetColumnValue(Columns.ValorExcesso, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorExcesso, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property AnoCivilColumn() As TableSchema.TableColumn
			Get
				' Positional lookups like this one depend on the Add order in GetTableSchema.
				' Index 0 is AnoCivil only because it is added first.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_IrtColumn() As TableSchema.TableColumn
			Get
				' Index 2 is PK_Irt because two columns are added before it.
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property TaxaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property EscalaoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteDeColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property LimiteAteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property TipoParcelaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property ValorParcelaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

		Public Shared ReadOnly Property TipoExcessoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(9)
			End Get
		End Property

		Public Shared ReadOnly Property ValorExcessoColumn() As TableSchema.TableColumn
			Get
				' Index 10 is the last of the eleven columns added.
				Return Schema.Columns(10)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These are the column-name strings passed to GetColumnValue, SetColumnValue and
		''' LoadByParam. Each one must equal the ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared AnoCivil As String = "AnoCivil"
			Public Shared DeletedOn As String = "DeletedOn"
			''' <summary>
			''' The field name is Pk_Irt, but the value keeps the table's casing, PK_Irt.
			''' </summary>
			Public Shared Pk_Irt As String = "PK_Irt"
			Public Shared Taxa As String = "Taxa"
			Public Shared Escalao As String = "Escalao"
			Public Shared LimiteDe As String = "LimiteDe"
			Public Shared LimiteAte As String = "LimiteAte"
			Public Shared TipoParcela As String = "TipoParcela"
			Public Shared ValorParcela As String = "ValorParcela"
			Public Shared TipoExcesso As String = "TipoExcesso"
			Public Shared ValorExcesso As String = "ValorExcesso"
		End Structure
#End Region
	End Class
End Namespace
