Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALPESSOAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the FaltasDescontaTempoServicos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FaltasDescontaTempoServico
		Inherits ActiveRecord(Of FaltasDescontaTempoServico)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds a blank record meant for insertion. SetSQLProps runs first because SetDefaults
		''' works from the column definitions in the schema. MarkNew runs last so that a later save
		''' is treated as an insert rather than an update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Unlike the parameterless constructor, this one never calls SetDefaults. With
		''' useDatabaseDefaults False it applies no defaults at all, and with True it applies
		''' ForceDefaults instead.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Shared by the three constructors that want defaults, so they apply them from one place.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its PK_FaltaDescontaTempoServico value. Defaults are applied
		''' before LoadByKey, so any value read from the row takes their place.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by matching one column against a value. The Columns structure holds the
		''' database names to pass; for example, Columns.Fk_Falta passes "FK_Falta".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this first, and Schema calls it when BaseSchema is Nothing.
		''' After the first build GetTableSchema does nothing, so repeated calls cost only the flag
		''' check.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lets shared code such as CreateQuery and the typed column properties reach the table
		''' definition before any instance exists. The definition is built on the first read.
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
		''' Builds the table definition once per type, guarded by IsSchemaInitialized. It stores the
		''' result in BaseSchema and registers it with the provider named SubSonicProviderPessoal.
		''' The order of the Columns.Add calls fixes each column's index, and the typed column
		''' properties rely on that index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FaltasDescontaTempoServicos", TableType.Table, DataService.GetInstance("SubSonicProviderPessoal"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' FK_Falta is a nullable Int32 with IsForeignKey False, so this schema declares no
				' relation for it.
				Dim colvarFk_Falta As New TableSchema.TableColumn(schema)
				colvarFk_Falta.ColumnName = "FK_Falta"
				colvarFk_Falta.DataType = DbType.Int32
				colvarFk_Falta.MaxLength = 0
				colvarFk_Falta.AutoIncrement = False
				colvarFk_Falta.IsNullable = True
				colvarFk_Falta.IsPrimaryKey = False
				colvarFk_Falta.IsForeignKey = False
				colvarFk_Falta.IsReadOnly = False
				schema.Columns.Add(colvarFk_Falta)

				' This column and the six after it are nullable Doubles with MaxLength 0. In the
				' order added, they take indexes 1 through 7.
				Dim colvarAntig30Mais As New TableSchema.TableColumn(schema)
				colvarAntig30Mais.ColumnName = "Antig30Mais"
				colvarAntig30Mais.DataType = DbType.Double
				colvarAntig30Mais.MaxLength = 0
				colvarAntig30Mais.AutoIncrement = False
				colvarAntig30Mais.IsNullable = True
				colvarAntig30Mais.IsPrimaryKey = False
				colvarAntig30Mais.IsForeignKey = False
				colvarAntig30Mais.IsReadOnly = False
				schema.Columns.Add(colvarAntig30Mais)

				Dim colvarAntigTotal As New TableSchema.TableColumn(schema)
				colvarAntigTotal.ColumnName = "AntigTotal"
				colvarAntigTotal.DataType = DbType.Double
				colvarAntigTotal.MaxLength = 0
				colvarAntigTotal.AutoIncrement = False
				colvarAntigTotal.IsNullable = True
				colvarAntigTotal.IsPrimaryKey = False
				colvarAntigTotal.IsForeignKey = False
				colvarAntigTotal.IsReadOnly = False
				schema.Columns.Add(colvarAntigTotal)

				Dim colvarProg30Mais As New TableSchema.TableColumn(schema)
				colvarProg30Mais.ColumnName = "Prog30Mais"
				colvarProg30Mais.DataType = DbType.Double
				colvarProg30Mais.MaxLength = 0
				colvarProg30Mais.AutoIncrement = False
				colvarProg30Mais.IsNullable = True
				colvarProg30Mais.IsPrimaryKey = False
				colvarProg30Mais.IsForeignKey = False
				colvarProg30Mais.IsReadOnly = False
				schema.Columns.Add(colvarProg30Mais)

				Dim colvarProgTotal As New TableSchema.TableColumn(schema)
				colvarProgTotal.ColumnName = "ProgTotal"
				colvarProgTotal.DataType = DbType.Double
				colvarProgTotal.MaxLength = 0
				colvarProgTotal.AutoIncrement = False
				colvarProgTotal.IsNullable = True
				colvarProgTotal.IsPrimaryKey = False
				colvarProgTotal.IsForeignKey = False
				colvarProgTotal.IsReadOnly = False
				schema.Columns.Add(colvarProgTotal)

				Dim colvarAposentTotal As New TableSchema.TableColumn(schema)
				colvarAposentTotal.ColumnName = "AposentTotal"
				colvarAposentTotal.DataType = DbType.Double
				colvarAposentTotal.MaxLength = 0
				colvarAposentTotal.AutoIncrement = False
				colvarAposentTotal.IsNullable = True
				colvarAposentTotal.IsPrimaryKey = False
				colvarAposentTotal.IsForeignKey = False
				colvarAposentTotal.IsReadOnly = False
				schema.Columns.Add(colvarAposentTotal)

				Dim colvarConc30Mais As New TableSchema.TableColumn(schema)
				colvarConc30Mais.ColumnName = "Conc30Mais"
				colvarConc30Mais.DataType = DbType.Double
				colvarConc30Mais.MaxLength = 0
				colvarConc30Mais.AutoIncrement = False
				colvarConc30Mais.IsNullable = True
				colvarConc30Mais.IsPrimaryKey = False
				colvarConc30Mais.IsForeignKey = False
				colvarConc30Mais.IsReadOnly = False
				schema.Columns.Add(colvarConc30Mais)

				Dim colvarConcTotal As New TableSchema.TableColumn(schema)
				colvarConcTotal.ColumnName = "ConcTotal"
				colvarConcTotal.DataType = DbType.Double
				colvarConcTotal.MaxLength = 0
				colvarConcTotal.AutoIncrement = False
				colvarConcTotal.IsNullable = True
				colvarConcTotal.IsPrimaryKey = False
				colvarConcTotal.IsForeignKey = False
				colvarConcTotal.IsReadOnly = False
				schema.Columns.Add(colvarConcTotal)

				' The key is the only column that is non-nullable and auto-incremented, so the
				' database supplies its value on insert. Because it is added last, it sits at
				' index 8.
				Dim colvarPk_FaltaDescontaTempoServico As New TableSchema.TableColumn(schema)
				colvarPk_FaltaDescontaTempoServico.ColumnName = "PK_FaltaDescontaTempoServico"
				colvarPk_FaltaDescontaTempoServico.DataType = DbType.Int32
				colvarPk_FaltaDescontaTempoServico.MaxLength = 0
				colvarPk_FaltaDescontaTempoServico.AutoIncrement = True
				colvarPk_FaltaDescontaTempoServico.IsNullable = False
				colvarPk_FaltaDescontaTempoServico.IsPrimaryKey = True
				colvarPk_FaltaDescontaTempoServico.IsForeignKey = False
				colvarPk_FaltaDescontaTempoServico.IsReadOnly = False
				schema.Columns.Add(colvarPk_FaltaDescontaTempoServico)

				' The provider stores the schema under the table name, so later lookups of
				' FaltasDescontaTempoServicos through that provider find this definition.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderPessoal").AddSchema("FaltasDescontaTempoServicos", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a fresh Query over this table. Reading Schema first ensures the
		''' definition is built.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' A NULL in FK_Falta reads as 0, so 0 cannot tell an unset column from a stored 0; use
		''' Fk_FaltaHasValue for that. The setter always stores a non-null value.
		''' </summary>
		<XmlAttribute("Fk_Falta")> _
		Public Property Fk_Falta() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Falta)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Falta, value)
			End Set
		End Property

		''' <summary>
		''' Excluded from XML. Reading reports whether the column is non-null. Setting False clears
		''' it, and setting True writes 0 only if the column is currently null, so a stored 7 stays
		''' 7.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_FaltaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Falta) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Falta)
				If Not value Then
					SetColumnValue(Columns.Fk_Falta, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Falta, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL reads as 0, so an unset Antig30Mais and a stored 0 look the same through this
		''' property.
		''' </summary>
		<XmlAttribute("Antig30Mais")> _
		Public Property Antig30Mais() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Antig30Mais)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Antig30Mais, value)
			End Set
		End Property

		''' <summary>
		''' Setting this False and then True on a stored 2.5 leaves 0, not 2.5. The False step
		''' clears the column, and the True step then fills the null with 0.
		''' </summary>
		<XmlIgnore()> _
		Public Property Antig30MaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Antig30Mais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Antig30Mais)
				If Not value Then
					SetColumnValue(Columns.Antig30Mais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Antig30Mais, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Follows the same null rule as Antig30Mais: a NULL AntigTotal returns 0.
		''' </summary>
		<XmlAttribute("AntigTotal")> _
		Public Property AntigTotal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AntigTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AntigTotal, value)
			End Set
		End Property

		''' <summary>
		''' True on a null AntigTotal writes 0; True on an existing value changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property AntigTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AntigTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AntigTotal)
				If Not value Then
					SetColumnValue(Columns.AntigTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AntigTotal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Prog30Mais reads 0. Assigning any Double, including 0, makes the column non-null.
		''' </summary>
		<XmlAttribute("Prog30Mais")> _
		Public Property Prog30Mais() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Prog30Mais)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Prog30Mais, value)
			End Set
		End Property

		''' <summary>
		''' Reports and toggles the nullness of Prog30Mais with the same keep-or-zero rule.
		''' </summary>
		<XmlIgnore()> _
		Public Property Prog30MaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Prog30Mais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Prog30Mais)
				If Not value Then
					SetColumnValue(Columns.Prog30Mais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Prog30Mais, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL ProgTotal reads 0.
		''' </summary>
		<XmlAttribute("ProgTotal")> _
		Public Property ProgTotal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ProgTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ProgTotal, value)
			End Set
		End Property

		''' <summary>
		''' Set this False to put NULL into ProgTotal.
		''' </summary>
		<XmlIgnore()> _
		Public Property ProgTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ProgTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ProgTotal)
				If Not value Then
					SetColumnValue(Columns.ProgTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ProgTotal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL AposentTotal reads 0. The value is stored under the name held in
		''' Columns.AposentTotal.
		''' </summary>
		<XmlAttribute("AposentTotal")> _
		Public Property AposentTotal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AposentTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.AposentTotal, value)
			End Set
		End Property

		''' <summary>
		''' Setting True when AposentTotal already holds 3 leaves 3 in place.
		''' </summary>
		<XmlIgnore()> _
		Public Property AposentTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.AposentTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.AposentTotal)
				If Not value Then
					SetColumnValue(Columns.AposentTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AposentTotal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL Conc30Mais reads 0.
		''' </summary>
		<XmlAttribute("Conc30Mais")> _
		Public Property Conc30Mais() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Conc30Mais)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.Conc30Mais, value)
			End Set
		End Property

		''' <summary>
		''' Assigning Nothing to Conc30Mais stores 0, because VB converts Nothing to 0 for a Double
		''' parameter. Set this property False to store NULL instead.
		''' </summary>
		<XmlIgnore()> _
		Public Property Conc30MaisHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.Conc30Mais) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.Conc30Mais)
				If Not value Then
					SetColumnValue(Columns.Conc30Mais, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Conc30Mais, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL ConcTotal reads 0.
		''' </summary>
		<XmlAttribute("ConcTotal")> _
		Public Property ConcTotal() As Double
			Get
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ConcTotal)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Double)
				SetColumnValue(Columns.ConcTotal, value)
			End Set
		End Property

		''' <summary>
		''' Follows the same keep-or-zero rule as the other HasValue properties.
		''' </summary>
		<XmlIgnore()> _
		Public Property ConcTotalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Double))(Columns.ConcTotal) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Double) = GetColumnValue(Of Nullable(Of Double))(Columns.ConcTotal)
				If Not value Then
					SetColumnValue(Columns.ConcTotal, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.ConcTotal, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Read as a plain Integer, not Nullable, to match the non-nullable key column. There is no
		''' HasValue companion.
		''' </summary>
		<XmlAttribute("Pk_FaltaDescontaTempoServico")> _
		Public Property Pk_FaltaDescontaTempoServico() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_FaltaDescontaTempoServico)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FaltaDescontaTempoServico, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Looks up by position. Index 0 is FK_Falta only because GetTableSchema adds it first, so
		''' reordering those Add calls would make these properties return the wrong columns.
		''' </summary>
		Public Shared ReadOnly Property Fk_FaltaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		''' <summary>
		''' Index 1 is Antig30Mais, the first Double added.
		''' </summary>
		Public Shared ReadOnly Property Antig30MaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property AntigTotalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Prog30MaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ProgTotalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property AposentTotalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property Conc30MaisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		''' <summary>
		''' Index 7 is ConcTotal, the last Double before the key.
		''' </summary>
		Public Shared ReadOnly Property ConcTotalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		''' <summary>
		''' Index 8 is the key, which is added last.
		''' </summary>
		Public Shared ReadOnly Property Pk_FaltaDescontaTempoServicoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The instance field x exists because a VB Structure must declare at least one instance
		''' member. Only the shared strings are used; they are the database column names passed to
		''' GetColumnValue and SetColumnValue.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			''' <summary>
			''' Holds the database spelling FK_Falta, while the property and its XML attribute use
			''' Fk_Falta.
			''' </summary>
			Public Shared Fk_Falta As String = "FK_Falta"
			Public Shared Antig30Mais As String = "Antig30Mais"
			Public Shared AntigTotal As String = "AntigTotal"
			Public Shared Prog30Mais As String = "Prog30Mais"
			Public Shared ProgTotal As String = "ProgTotal"
			Public Shared AposentTotal As String = "AposentTotal"
			Public Shared Conc30Mais As String = "Conc30Mais"
			Public Shared ConcTotal As String = "ConcTotal"
			''' <summary>
			''' Holds the database spelling PK_FaltaDescontaTempoServico, while the property uses
			''' Pk_.
			''' </summary>
			Public Shared Pk_FaltaDescontaTempoServico As String = "PK_FaltaDescontaTempoServico"
		End Structure
#End Region
	End Class
End Namespace
