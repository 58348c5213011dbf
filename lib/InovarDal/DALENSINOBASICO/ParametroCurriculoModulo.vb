Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_ParametroCurriculoModulo table.
	''' </summary>
	<Serializable()> _
	Public Partial Class ParametroCurriculoModulo
		Inherits ActiveRecord(Of ParametroCurriculoModulo)

#Region ".ctors and Default Settings"
		''' <summary>
		''' New unsaved record. The schema is set up before defaults because SetDefaults and the
		''' column accessors read it, and MarkNew makes saving insert rather than update.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Bypasses SetDefaults. False means no defaults are applied; True applies ForceDefaults.
		''' The record is marked new either way.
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
		''' Loads a stored row by key. Without MarkNew, the instance represents that existing row.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads using a column name and value; pass a Columns constant to get the exact column
		''' spelling.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Shared hook called by the constructors and by Schema. GetTableSchema's
		''' IsSchemaInitialized guard means only the first call builds anything.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Lazily builds the schema when BaseSchema is Nothing. Shared helpers therefore work
		''' without an instance.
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
		''' Describes dbo.C_ParametroCurriculoModulo for the SubSonicProviderEnsinoBasico provider.
		''' The five columns are added in the order that the typed column properties index, 0 to 4;
		''' changing the order here requires changing those indexes.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_ParametroCurriculoModulo", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_ParametroCurriculoModulo As New TableSchema.TableColumn(schema)
				colvarPk_ParametroCurriculoModulo.ColumnName = "PK_ParametroCurriculoModulo"
				colvarPk_ParametroCurriculoModulo.DataType = DbType.Int32
				colvarPk_ParametroCurriculoModulo.MaxLength = 0
				' The key is an identity column whose value is generated by the database.
				colvarPk_ParametroCurriculoModulo.AutoIncrement = True
				colvarPk_ParametroCurriculoModulo.IsNullable = False
				colvarPk_ParametroCurriculoModulo.IsPrimaryKey = True
				colvarPk_ParametroCurriculoModulo.IsForeignKey = False
				colvarPk_ParametroCurriculoModulo.IsReadOnly = False
				schema.Columns.Add(colvarPk_ParametroCurriculoModulo)

				Dim colvarAnoLectivoParametro As New TableSchema.TableColumn(schema)
				colvarAnoLectivoParametro.ColumnName = "AnoLectivoParametro"
				colvarAnoLectivoParametro.DataType = DbType.Int32
				colvarAnoLectivoParametro.MaxLength = 0
				colvarAnoLectivoParametro.AutoIncrement = False
				colvarAnoLectivoParametro.IsNullable = True
				colvarAnoLectivoParametro.IsPrimaryKey = False
				colvarAnoLectivoParametro.IsForeignKey = False
				colvarAnoLectivoParametro.IsReadOnly = False
				schema.Columns.Add(colvarAnoLectivoParametro)

				Dim colvarFk_AreaParametroCurriculoModulo As New TableSchema.TableColumn(schema)
				colvarFk_AreaParametroCurriculoModulo.ColumnName = "FK_AreaParametroCurriculoModulo"
				colvarFk_AreaParametroCurriculoModulo.DataType = DbType.Int32
				colvarFk_AreaParametroCurriculoModulo.MaxLength = 0
				colvarFk_AreaParametroCurriculoModulo.AutoIncrement = False
				colvarFk_AreaParametroCurriculoModulo.IsNullable = True
				colvarFk_AreaParametroCurriculoModulo.IsPrimaryKey = False
				colvarFk_AreaParametroCurriculoModulo.IsForeignKey = False
				colvarFk_AreaParametroCurriculoModulo.IsReadOnly = False
				schema.Columns.Add(colvarFk_AreaParametroCurriculoModulo)

				Dim colvarFk_MatrizModular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizModular.ColumnName = "FK_MatrizModular"
				colvarFk_MatrizModular.DataType = DbType.Int32
				colvarFk_MatrizModular.MaxLength = 0
				colvarFk_MatrizModular.AutoIncrement = False
				colvarFk_MatrizModular.IsNullable = True
				colvarFk_MatrizModular.IsPrimaryKey = False
				colvarFk_MatrizModular.IsForeignKey = False
				colvarFk_MatrizModular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizModular)

				Dim colvarParametro As New TableSchema.TableColumn(schema)
				colvarParametro.ColumnName = "Parametro"
				colvarParametro.DataType = DbType.String
				colvarParametro.MaxLength = 0
				colvarParametro.AutoIncrement = False
				colvarParametro.IsNullable = True
				colvarParametro.IsPrimaryKey = False
				colvarParametro.IsForeignKey = False
				colvarParametro.IsReadOnly = False
				schema.Columns.Add(colvarParametro)

				' Cached in BaseSchema for later Schema reads, then registered with the provider
				' under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_ParametroCurriculoModulo", schema)
			End If
		End Sub

		''' <summary>
		''' Creates a Query on Schema, which builds the schema first if no record has done so yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_ParametroCurriculoModulo")> _
		Public Property Pk_ParametroCurriculoModulo() As Integer
			Get
				' Read as a plain Integer because the key column is not nullable.
				Return GetColumnValue(Of Integer)(Columns.Pk_ParametroCurriculoModulo)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_ParametroCurriculoModulo, value)
			End Set
		End Property

		''' <summary>
		''' A NULL column reads as 0, indistinguishable from a stored 0 except through
		''' AnoLectivoParametroHasValue. For example, NULL gives 0 with HasValue False, while a
		''' stored 0 gives 0 with HasValue True.
		''' </summary>
		<XmlAttribute("AnoLectivoParametro")> _
		Public Property AnoLectivoParametro() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoParametro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.AnoLectivoParametro, value)
			End Set
		End Property

		''' <summary>
		''' Not serialized to XML. Setting False stores NULL. Setting True stores 0 only when the
		''' column is NULL, so a stored 2015 is kept.
		''' </summary>
		<XmlIgnore()> _
		Public Property AnoLectivoParametroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoParametro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Reading the current value first is what keeps True from overwriting an existing
				' value.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.AnoLectivoParametro)
				If Not value Then
					SetColumnValue(Columns.AnoLectivoParametro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.AnoLectivoParametro, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Maps NULL to 0; use Fk_AreaParametroCurriculoModuloHasValue to detect an unset value.
		''' </summary>
		<XmlAttribute("Fk_AreaParametroCurriculoModulo")> _
		Public Property Fk_AreaParametroCurriculoModulo() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametroCurriculoModulo)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_AreaParametroCurriculoModulo, value)
			End Set
		End Property

		''' <summary>
		''' False writes NULL; True initialises a NULL column to 0 and leaves other values as they
		''' are.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_AreaParametroCurriculoModuloHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametroCurriculoModulo) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_AreaParametroCurriculoModulo)
				If Not value Then
					SetColumnValue(Columns.Fk_AreaParametroCurriculoModulo, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_AreaParametroCurriculoModulo, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so check Fk_MatrizModularHasValue before relying on 0.
		''' </summary>
		<XmlAttribute("Fk_MatrizModular")> _
		Public Property Fk_MatrizModular() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizModular, value)
			End Set
		End Property

		''' <summary>
		''' Same clear-or-initialise rule as the other HasValue flags.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_MatrizModularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizModular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizModular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Parametro")> _
		Public Property Parametro() As String
			Get
				' Returned unchanged, so a NULL column gives Nothing.
				Return GetColumnValue(Of String)(Columns.Parametro)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Parametro, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Accessors read columns by position in GetTableSchema's Add order. Position 0 is the key;
		''' each call can trigger schema construction through Schema.
		''' </summary>
		Public Shared ReadOnly Property Pk_ParametroCurriculoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property AnoLectivoParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AreaParametroCurriculoModuloColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizModularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Parametro is the fifth and last column, at index 4.
		''' </summary>
		Public Shared ReadOnly Property ParametroColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Database column names used by the properties and for building queries; the PK_ and FK_
		''' prefixes are upper-case, unlike the property names.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic requires a structure to have at least one instance member. This field
			''' fills that requirement, since the names themselves are Shared.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_ParametroCurriculoModulo As String = "PK_ParametroCurriculoModulo"
			Public Shared AnoLectivoParametro As String = "AnoLectivoParametro"
			Public Shared Fk_AreaParametroCurriculoModulo As String = "FK_AreaParametroCurriculoModulo"
			Public Shared Fk_MatrizModular As String = "FK_MatrizModular"
			Public Shared Parametro As String = "Parametro"
		End Structure
#End Region
	End Class
End Namespace
