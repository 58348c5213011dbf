Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALSASE
	''' <summary>
	''' This is an ActiveRecord class which wraps the S_CandidaturasNEE table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CandidaturasNEE
		Inherits ActiveRecord(Of CandidaturasNEE)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Parameterless constructor for a row not yet stored. The shared schema is built first
		''' because SetDefaults reads the column definitions from it. MarkNew then flags the
		''' instance as new, so it is not treated as a loaded row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips InitSetDefaults entirely. When useDatabaseDefaults is False, the
		''' record gets no default values at all. When it is True, ForceDefaults fills them instead.
		''' In both cases the instance is still marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wrapper that gives the three constructors one shared call to the base class SetDefaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Loads an existing row by its primary key, PK_CandidaturasNEE, the only column flagged
		''' IsPrimaryKey in GetTableSchema. Unlike the two constructors above, it never calls
		''' MarkNew.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads a row by the given column name and value. Pass a string from the Columns structure
		''' so that the name matches a ColumnName defined in GetTableSchema.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema property come through here. After the first build, the
		''' guard inside GetTableSchema makes later calls do nothing.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema lazily on first access. This lets CreateQuery and the Typed Columns
		''' accessors work before any instance has been constructed.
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
		''' Defines the columns of S_CandidaturasNEE once per type. The order of the Add calls fixes
		''' each column's position, and the Typed Columns region reads columns by that position.
		''' Inserting or reordering a column here shifts every later index.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("S_CandidaturasNEE", TableType.Table, DataService.GetInstance("SubSonicProviderSase"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Auto-incremented and not nullable, so the Pk_CandidaturasNEE property reads it
				' as a plain Integer rather than through Nullable.
				Dim colvarPk_CandidaturasNEE As New TableSchema.TableColumn(schema)
				colvarPk_CandidaturasNEE.ColumnName = "PK_CandidaturasNEE"
				colvarPk_CandidaturasNEE.DataType = DbType.Int32
				colvarPk_CandidaturasNEE.MaxLength = 0
				colvarPk_CandidaturasNEE.AutoIncrement = True
				colvarPk_CandidaturasNEE.IsNullable = False
				colvarPk_CandidaturasNEE.IsPrimaryKey = True
				colvarPk_CandidaturasNEE.IsForeignKey = False
				colvarPk_CandidaturasNEE.IsReadOnly = False
				schema.Columns.Add(colvarPk_CandidaturasNEE)

				' Nullable boolean column. Its property reports a database null as False, and
				' BeneficiaMaterialEspecificoHasValue tells the two cases apart.
				Dim colvarBeneficiaMaterialEspecifico As New TableSchema.TableColumn(schema)
				colvarBeneficiaMaterialEspecifico.ColumnName = "BeneficiaMaterialEspecifico"
				colvarBeneficiaMaterialEspecifico.DataType = DbType.Boolean
				colvarBeneficiaMaterialEspecifico.MaxLength = 0
				colvarBeneficiaMaterialEspecifico.AutoIncrement = False
				colvarBeneficiaMaterialEspecifico.IsNullable = True
				colvarBeneficiaMaterialEspecifico.IsPrimaryKey = False
				colvarBeneficiaMaterialEspecifico.IsForeignKey = False
				colvarBeneficiaMaterialEspecifico.IsReadOnly = False
				schema.Columns.Add(colvarBeneficiaMaterialEspecifico)

				Dim colvarCodTransporteME As New TableSchema.TableColumn(schema)
				colvarCodTransporteME.ColumnName = "CodTransporteME"
				colvarCodTransporteME.DataType = DbType.Int32
				colvarCodTransporteME.MaxLength = 0
				colvarCodTransporteME.AutoIncrement = False
				colvarCodTransporteME.IsNullable = True
				colvarCodTransporteME.IsPrimaryKey = False
				colvarCodTransporteME.IsForeignKey = False
				colvarCodTransporteME.IsReadOnly = False
				schema.Columns.Add(colvarCodTransporteME)

				Dim colvarDescricaoMaterial As New TableSchema.TableColumn(schema)
				colvarDescricaoMaterial.ColumnName = "DescricaoMaterial"
				colvarDescricaoMaterial.DataType = DbType.String
				colvarDescricaoMaterial.MaxLength = 0
				colvarDescricaoMaterial.AutoIncrement = False
				colvarDescricaoMaterial.IsNullable = True
				colvarDescricaoMaterial.IsPrimaryKey = False
				colvarDescricaoMaterial.IsForeignKey = False
				colvarDescricaoMaterial.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoMaterial)

				Dim colvarDescricaoTransporte As New TableSchema.TableColumn(schema)
				colvarDescricaoTransporte.ColumnName = "DescricaoTransporte"
				colvarDescricaoTransporte.DataType = DbType.String
				colvarDescricaoTransporte.MaxLength = 0
				colvarDescricaoTransporte.AutoIncrement = False
				colvarDescricaoTransporte.IsNullable = True
				colvarDescricaoTransporte.IsPrimaryKey = False
				colvarDescricaoTransporte.IsForeignKey = False
				colvarDescricaoTransporte.IsReadOnly = False
				schema.Columns.Add(colvarDescricaoTransporte)

				' The only foreign key in this table, pointing at S_Candidaturas. It is nullable,
				' so a row may carry no parent reference.
				Dim colvarFk_Candidatura As New TableSchema.TableColumn(schema)
				colvarFk_Candidatura.ColumnName = "FK_Candidatura"
				colvarFk_Candidatura.DataType = DbType.Int32
				colvarFk_Candidatura.MaxLength = 0
				colvarFk_Candidatura.AutoIncrement = False
				colvarFk_Candidatura.IsNullable = True
				colvarFk_Candidatura.IsPrimaryKey = False
				colvarFk_Candidatura.IsForeignKey = True
				colvarFk_Candidatura.IsReadOnly = False
				colvarFk_Candidatura.ForeignKeyTableName = "S_Candidaturas"
				schema.Columns.Add(colvarFk_Candidatura)

				' Distinct from PK_CandidaturasNEE above; note the missing "s". This column is a
				' nullable integer with no key flag and no auto increment.
				Dim colvarPk_CandidaturaNEE As New TableSchema.TableColumn(schema)
				colvarPk_CandidaturaNEE.ColumnName = "PK_CandidaturaNEE"
				colvarPk_CandidaturaNEE.DataType = DbType.Int32
				colvarPk_CandidaturaNEE.MaxLength = 0
				colvarPk_CandidaturaNEE.AutoIncrement = False
				colvarPk_CandidaturaNEE.IsNullable = True
				colvarPk_CandidaturaNEE.IsPrimaryKey = False
				colvarPk_CandidaturaNEE.IsForeignKey = False
				colvarPk_CandidaturaNEE.IsReadOnly = False
				schema.Columns.Add(colvarPk_CandidaturaNEE)

				' BaseSchema is assigned only after all seven columns are added. The same table
				' object is then registered with the SubSonicProviderSase provider under the table
				' name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderSase").AddSchema("S_CandidaturasNEE", schema)
			End If
		End Sub

		''' <summary>
		''' Goes through Schema, which guarantees the table definition exists before the query is
		''' bound to it.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' Read as a non-nullable Integer, matching the key column's IsNullable = False.
		''' </summary>
		<XmlAttribute("Pk_CandidaturasNEE")> _
		Public Property Pk_CandidaturasNEE() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CandidaturasNEE)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CandidaturasNEE, value)
			End Set
		End Property

		<XmlAttribute("BeneficiaMaterialEspecifico")> _
		Public Property BeneficiaMaterialEspecifico() As Boolean
			Get
				' A null column comes back as Nothing and is returned as False. So False here can
				' mean either a stored False or no value; BeneficiaMaterialEspecificoHasValue
				' distinguishes them.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.BeneficiaMaterialEspecifico)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.BeneficiaMaterialEspecifico, value)
			End Set
		End Property

		''' <summary>
		''' Marked XmlIgnore, so XML output carries only the folded value of the main property, and
		''' a null is written as False.
		''' </summary>
		<XmlIgnore()> _
		Public Property BeneficiaMaterialEspecificoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.BeneficiaMaterialEspecifico) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes a database null. Setting True acts only when the column is
				' null, storing False as a starting value; an existing True or False is left
				' alone. Example: null, then HasValue = True gives False; setting True again
				' changes nothing.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.BeneficiaMaterialEspecifico)
				If Not value Then
					SetColumnValue(Columns.BeneficiaMaterialEspecifico, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.BeneficiaMaterialEspecifico, False)
				End If
			End Set
		End Property

		<XmlAttribute("CodTransporteME")> _
		Public Property CodTransporteME() As Integer
			Get
				' Null maps to 0, so a stored 0 and a missing code look identical here; use
				' CodTransporteMEHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodTransporteME)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CodTransporteME, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property CodTransporteMEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CodTransporteME) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Same rules as the other HasValue setters. False clears the column to null, True
				' on a null column stores 0, and True on a non-null column keeps the current
				' value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CodTransporteME)
				If Not value Then
					SetColumnValue(Columns.CodTransporteME, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CodTransporteME, 0)
				End If
			End Set
		End Property

		<XmlAttribute("DescricaoMaterial")> _
		Public Property DescricaoMaterial() As String
			Get
				' Strings need no Nullable wrapper: a database null reaches callers as Nothing,
				' with no substitute value.
				Return GetColumnValue(Of String)(Columns.DescricaoMaterial)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoMaterial, value)
			End Set
		End Property

		<XmlAttribute("DescricaoTransporte")> _
		Public Property DescricaoTransporte() As String
			Get
				Return GetColumnValue(Of String)(Columns.DescricaoTransporte)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DescricaoTransporte, value)
			End Set
		End Property

		<XmlAttribute("Fk_Candidatura")> _
		Public Property Fk_Candidatura() As Integer
			Get
				' A row with no parent reference reads as 0 here.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Candidatura, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_CandidaturaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes the null the schema allows for this foreign key. True on a null
				' column stores 0.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Candidatura)
				If Not value Then
					SetColumnValue(Columns.Fk_Candidatura, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Candidatura, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Pk_CandidaturaNEE")> _
		Public Property Pk_CandidaturaNEE() As Integer
			Get
				' Uses the same null-to-0 fold as the other nullable integers, independent of the
				' real primary key Pk_CandidaturasNEE.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_CandidaturaNEE)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CandidaturaNEE, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Pk_CandidaturaNEEHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_CandidaturaNEE) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears to null, and True stores 0 only if the column is currently null.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Pk_CandidaturaNEE)
				If Not value Then
					SetColumnValue(Columns.Pk_CandidaturaNEE, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Pk_CandidaturaNEE, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first column added in GetTableSchema. Each accessor in this region finds
		''' its column by position, not by name.
		''' </summary>
		Public Shared ReadOnly Property Pk_CandidaturasNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property BeneficiaMaterialEspecificoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property CodTransporteMEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoMaterialColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property DescricaoTransporteColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_CandidaturaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		''' <summary>
		''' Index 6 is the last of the seven columns. A column appended to the schema would need an
		''' accessor at index 7.
		''' </summary>
		Public Shared ReadOnly Property Pk_CandidaturaNEEColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Holds the column name strings that the properties pass to GetColumnValue and
		''' SetColumnValue. Each must be spelled exactly like the ColumnName set in GetTableSchema,
		''' for example "PK_CandidaturasNEE" and "FK_Candidatura", not the property names.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_CandidaturasNEE As String = "PK_CandidaturasNEE"
			Public Shared BeneficiaMaterialEspecifico As String = "BeneficiaMaterialEspecifico"
			Public Shared CodTransporteME As String = "CodTransporteME"
			Public Shared DescricaoMaterial As String = "DescricaoMaterial"
			Public Shared DescricaoTransporte As String = "DescricaoTransporte"
			Public Shared Fk_Candidatura As String = "FK_Candidatura"
			Public Shared Pk_CandidaturaNEE As String = "PK_CandidaturaNEE"
		End Structure
#End Region
	End Class
End Namespace
