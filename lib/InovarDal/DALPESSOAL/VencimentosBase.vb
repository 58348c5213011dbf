Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the VencimentosBase table.
	''' </summary>
	<Serializable()> _
	Public Partial Class VencimentosBase
		Inherits ActiveRecord(Of VencimentosBase)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a blank record meant for insertion: the shared schema is ensured first because
		''' defaults and state tracking work against BaseSchema, then SetDefaults fills column
		''' defaults and MarkNew flags the record as new, so saving it inserts a row instead of
		''' updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor this one never calls SetDefaults; True runs
		''' ForceDefaults instead, False runs neither default step, and in both cases the record is
		''' still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by PK_VencimentoBase, the one column the schema flags
		''' IsPrimaryKey; defaults are applied before the load, so column values read from the row
		''' replace them, and MarkNew is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by any single column; pass a database name from the Columns structure (for example
		''' Columns.ValorProcessar, which holds "ValorProcessar") so it matches a column built in
		''' GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called first by every constructor and by Schema; it only forwards to GetTableSchema,
		''' whose body is skipped when IsSchemaInitialized is already true.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' A read while BaseSchema is still Nothing builds the schema, and later reads return that
		''' same Table, which lets CreateQuery and the typed column properties work with no instance
		''' constructed.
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
		''' Describes the table once per type: a Table bound to the provider named
		''' SubSonicProviderPessoal in schema dbo, six columns appended in a fixed order, then
		''' stored in BaseSchema and registered with the provider under the same table name. The
		''' typed column properties index into this append order (FK_Vencimento at 0 through
		''' AlteracoesObrigatorias at 5), so adding or moving a column here means renumbering them.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("VencimentosBase", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' A nullable Int32 with IsForeignKey False, so this schema declares no relation to
				' another table; the Fk_Vencimento property turns NULL into 0.
				Dim colvarFk_Vencimento As New TableSchema.TableColumn(schema)
				colvarFk_Vencimento.ColumnName = "FK_Vencimento"
				colvarFk_Vencimento.DataType = DbType.Int32
				colvarFk_Vencimento.MaxLength = 0
				colvarFk_Vencimento.AutoIncrement = False
				colvarFk_Vencimento.IsNullable = True
				colvarFk_Vencimento.IsPrimaryKey = False
				colvarFk_Vencimento.IsForeignKey = False
				colvarFk_Vencimento.IsReadOnly = False
				schema.Columns.Add(colvarFk_Vencimento)

				' The only primary key, AutoIncrement and not nullable, which is why its property
				' reads a plain Integer and has no HasValue companion.
				Dim colvarPk_VencimentoBase As New TableSchema.TableColumn(schema)
				colvarPk_VencimentoBase.ColumnName = "PK_VencimentoBase"
				colvarPk_VencimentoBase.DataType = DbType.Int32
				colvarPk_VencimentoBase.MaxLength = 0
				colvarPk_VencimentoBase.AutoIncrement = True
				colvarPk_VencimentoBase.IsNullable = False
				colvarPk_VencimentoBase.IsPrimaryKey = True
				colvarPk_VencimentoBase.IsForeignKey = False
				colvarPk_VencimentoBase.IsReadOnly = False
				schema.Columns.Add(colvarPk_VencimentoBase)

				Dim colvarValorProcessar As New TableSchema.TableColumn(schema)
				colvarValorProcessar.ColumnName = "ValorProcessar"
				colvarValorProcessar.DataType = DbType.Double
				colvarValorProcessar.MaxLength = 0
				colvarValorProcessar.AutoIncrement = False
				colvarValorProcessar.IsNullable = True
				colvarValorProcessar.IsPrimaryKey = False
				colvarValorProcessar.IsForeignKey = False
				colvarValorProcessar.IsReadOnly = False
				schema.Columns.Add(colvarValorProcessar)

				Dim colvarVencimento As New TableSchema.TableColumn(schema)
				colvarVencimento.ColumnName = "Vencimento"
				colvarVencimento.DataType = DbType.Double
				colvarVencimento.MaxLength = 0
				colvarVencimento.AutoIncrement = False
				colvarVencimento.IsNullable = True
				colvarVencimento.IsPrimaryKey = False
				colvarVencimento.IsForeignKey = False
				colvarVencimento.IsReadOnly = False
				schema.Columns.Add(colvarVencimento)

				Dim colvarTosybeNiaactivoVenc As New TableSchema.TableColumn(schema)
				colvarTosybeNiaactivoVenc.ColumnName = "TosybeNiaactivoVenc"
				colvarTosybeNiaactivoVenc.DataType = DbType.Double
				colvarTosybeNiaactivoVenc.MaxLength = 0
				colvarTosybeNiaactivoVenc.AutoIncrement = False
				colvarTosybeNiaactivoVenc.IsNullable = True
				colvarTosybeNiaactivoVenc.IsPrimaryKey = False
				colvarTosybeNiaactivoVenc.IsForeignKey = False
				colvarTosybeNiaactivoVenc.IsReadOnly = False
				schema.Columns.Add(colvarTosybeNiaactivoVenc)

				Dim colvarAlteracoesObrigatorias As New TableSchema.TableColumn(schema)
				colvarAlteracoesObrigatorias.ColumnName = "AlteracoesObrigatorias"
				colvarAlteracoesObrigatorias.DataType = DbType.Double
				colvarAlteracoesObrigatorias.MaxLength = 0
				colvarAlteracoesObrigatorias.AutoIncrement = False
				colvarAlteracoesObrigatorias.IsNullable = True
				colvarAlteracoesObrigatorias.IsPrimaryKey = False
				colvarAlteracoesObrigatorias.IsForeignKey = False
				colvarAlteracoesObrigatorias.IsReadOnly = False
				schema.Columns.Add(colvarAlteracoesObrigatorias)

				' BaseSchema is assigned only after all six columns are added, so Schema and the
				' index-based column properties see the complete collection once this runs.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("VencimentosBase", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Written as an XML attribute while Fk_VencimentoHasValue is XmlIgnore, so XML output
		''' writes 0 for a NULL column and the NULL itself is not carried through serialization.
		''' </summary>
		<XmlAttribute("Fk_Vencimento")> _
		Public Property Fk_Vencimento() As Integer
			Get
				' Reads through Nullable(Of Integer) and maps NULL to 0, so a NULL and a stored 0
				' both return 0; only Fk_VencimentoHasValue tells them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' The setter always stores the given Integer and so cannot write NULL; clearing
				' the column goes through Fk_VencimentoHasValue = False.
				SetColumnValue(Columns.Fk_Vencimento, value)
			End Set
		End Property

		''' <summary>
		''' Setting False stores NULL; setting True writes 0 only when the column is currently NULL,
		''' so an existing value such as 7 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Vencimento)
				If Not value Then
					SetColumnValue(Columns.Fk_Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Vencimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_VencimentoBase")> _
		Public Property Pk_VencimentoBase() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_VencimentoBase)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_VencimentoBase, value)
			End Set
		End Property

		<XmlAttribute("ValorProcessar")> _
		Public Property ValorProcessar() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorProcessar)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ValorProcessar, value)
			End Set
		End Property

		''' <summary>
		''' Example on ValorProcessar: a NULL column set True becomes 0, a column holding 12.5 set
		''' True stays 12.5, and any value set False becomes NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property ValorProcessarHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ValorProcessar) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ValorProcessar)
				If Not value Then
					SetColumnValue(Columns.ValorProcessar, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ValorProcessar, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Vencimento")> _
		Public Property Vencimento() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Vencimento)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Vencimento, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property VencimentoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Vencimento) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Vencimento)
				If Not value Then
					SetColumnValue(Columns.Vencimento, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Vencimento, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TosybeNiaactivoVenc")> _
		Public Property TosybeNiaactivoVenc() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TosybeNiaactivoVenc)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.TosybeNiaactivoVenc, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TosybeNiaactivoVencHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.TosybeNiaactivoVenc) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.TosybeNiaactivoVenc)
				If Not value Then
					SetColumnValue(Columns.TosybeNiaactivoVenc, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TosybeNiaactivoVenc, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Last column in the schema (index 5); a NULL reads as 0, and
		''' AlteracoesObrigatoriasHasValue is the only way to see that it was NULL.
		''' </summary>
		<XmlAttribute("AlteracoesObrigatorias")> _
		Public Property AlteracoesObrigatorias() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesObrigatorias)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AlteracoesObrigatorias, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property AlteracoesObrigatoriasHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesObrigatorias) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AlteracoesObrigatorias)
				If Not value Then
					SetColumnValue(Columns.AlteracoesObrigatorias, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AlteracoesObrigatorias, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These accessors index Schema.Columns by position, so FK_Vencimento is index 0 only
		''' because GetTableSchema adds it first; reading Schema also builds the schema on first
		''' use.
		''' </summary>
		Public Shared ReadOnly Property Fk_VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_VencimentoBaseColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ValorProcessarColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property VencimentoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property TosybeNiaactivoVencColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property AlteracoesObrigatoriasColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the database column names used by GetColumnValue, SetColumnValue and LoadByParam;
		''' the field names use Fk_/Pk_ while the values keep the FK_/PK_ casing, and each value has
		''' to equal a ColumnName set in GetTableSchema.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance member and the Shared
			''' name fields do not count, so this field is what lets the structure compile.
			''' </summary>
			Dim x As Integer
			Public Shared Fk_Vencimento As String = "FK_Vencimento"
			Public Shared Pk_VencimentoBase As String = "PK_VencimentoBase"
			Public Shared ValorProcessar As String = "ValorProcessar"
			Public Shared Vencimento As String = "Vencimento"
			Public Shared TosybeNiaactivoVenc As String = "TosybeNiaactivoVenc"
			Public Shared AlteracoesObrigatorias As String = "AlteracoesObrigatorias"
		End Structure
#End Region
	End Class
End Namespace
