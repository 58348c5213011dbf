Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_DistribuicaoModuloVocacional table.
	''' </summary>
	<Serializable()> _
	Public Partial Class DistribuicaoModuloVocacional
		Inherits ActiveRecord(Of DistribuicaoModuloVocacional)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates a fresh record. The schema is ensured, SetDefaults is applied, and then MarkNew
		''' is called so the instance is treated as new rather than loaded.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. ForceDefaults runs only when useDatabaseDefaults is True, and then
		''' the record is marked new.
		''' </summary>
		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		''' <summary>
		''' Wraps SetDefaults for the parameterless, key and column/value constructors, so all three
		''' begin from the same defaults.
		''' </summary>
		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		''' <summary>
		''' Defaults are set first, then LoadByKey overwrites them from the row. MarkNew is not
		''' called, unlike the two constructors above.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be one of the Columns strings, which match the schema's ColumnName
		''' values.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on demand while BaseSchema is Nothing, so the shared column accessors
		''' and CreateQuery work before any instance exists.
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
		''' Describes C_DistribuicaoModuloVocacional in dbo through the SubSonicProviderEnsinoBasico
		''' provider, and runs only while IsSchemaInitialized is False. Five columns are added in a
		''' fixed order. The typed column properties index them by position, from 0 for the key
		''' through 4 for DeletedOn.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_DistribuicaoModuloVocacional", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_DistribuicaoModuloVocacional As New TableSchema.TableColumn(schema)
				colvarPk_DistribuicaoModuloVocacional.ColumnName = "PK_DistribuicaoModuloVocacional"
				colvarPk_DistribuicaoModuloVocacional.DataType = DbType.Int32
				colvarPk_DistribuicaoModuloVocacional.MaxLength = 0
				colvarPk_DistribuicaoModuloVocacional.AutoIncrement = True
				colvarPk_DistribuicaoModuloVocacional.IsNullable = False
				colvarPk_DistribuicaoModuloVocacional.IsPrimaryKey = True
				colvarPk_DistribuicaoModuloVocacional.IsForeignKey = False
				colvarPk_DistribuicaoModuloVocacional.IsReadOnly = False
				schema.Columns.Add(colvarPk_DistribuicaoModuloVocacional)

				Dim colvarCargaHoraria As New TableSchema.TableColumn(schema)
				colvarCargaHoraria.ColumnName = "CargaHoraria"
				colvarCargaHoraria.DataType = DbType.Int32
				colvarCargaHoraria.MaxLength = 0
				colvarCargaHoraria.AutoIncrement = False
				colvarCargaHoraria.IsNullable = True
				colvarCargaHoraria.IsPrimaryKey = False
				colvarCargaHoraria.IsForeignKey = False
				colvarCargaHoraria.IsReadOnly = False
				schema.Columns.Add(colvarCargaHoraria)

				Dim colvarFk_Ano As New TableSchema.TableColumn(schema)
				colvarFk_Ano.ColumnName = "FK_Ano"
				colvarFk_Ano.DataType = DbType.Int32
				colvarFk_Ano.MaxLength = 0
				colvarFk_Ano.AutoIncrement = False
				colvarFk_Ano.IsNullable = True
				colvarFk_Ano.IsPrimaryKey = False
				colvarFk_Ano.IsForeignKey = False
				colvarFk_Ano.IsReadOnly = False
				schema.Columns.Add(colvarFk_Ano)

				Dim colvarFk_MatrizModuloVocacional As New TableSchema.TableColumn(schema)
				colvarFk_MatrizModuloVocacional.ColumnName = "FK_MatrizModuloVocacional"
				colvarFk_MatrizModuloVocacional.DataType = DbType.Int32
				colvarFk_MatrizModuloVocacional.MaxLength = 0
				colvarFk_MatrizModuloVocacional.AutoIncrement = False
				colvarFk_MatrizModuloVocacional.IsNullable = True
				colvarFk_MatrizModuloVocacional.IsPrimaryKey = False
				colvarFk_MatrizModuloVocacional.IsForeignKey = False
				colvarFk_MatrizModuloVocacional.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizModuloVocacional)

				' DeletedOn is the only DateTime column and, like every column except the key, it
				' is nullable. Its property maps NULL to 1 January 1900.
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

				' The same table object becomes BaseSchema and is registered with the provider
				' under the table name.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_DistribuicaoModuloVocacional", schema)
			End If
		End Sub

		''' <summary>
		''' Each call returns a fresh Query over Schema, so conditions do not leak between queries.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		''' <summary>
		''' The key is non-nullable and auto-incremented, and is read directly as Integer with no
		''' NULL branch.
		''' </summary>
		<XmlAttribute("Pk_DistribuicaoModuloVocacional")> _
		Public Property Pk_DistribuicaoModuloVocacional() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_DistribuicaoModuloVocacional)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_DistribuicaoModuloVocacional, value)
			End Set
		End Property

		''' <summary>
		''' NULL reads as 0, so use CargaHorariaHasValue to tell NULL from a stored 0. XML
		''' serialization writes NULL as 0 through this getter.
		''' </summary>
		<XmlAttribute("CargaHoraria")> _
		Public Property CargaHoraria() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHoraria)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.CargaHoraria, value)
			End Set
		End Property

		''' <summary>
		''' Setting False writes NULL. Setting True writes 0 only when the column is NULL and leaves
		''' a stored value alone. This property is not serialized to XML.
		''' </summary>
		<XmlIgnore()> _
		Public Property CargaHorariaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHoraria) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.CargaHoraria)
				If Not value Then
					SetColumnValue(Columns.CargaHoraria, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.CargaHoraria, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Uses the same NULL-to-0 mapping. Assigning any Integer, 0 included, stores it and makes
		''' Fk_AnoHasValue True.
		''' </summary>
		<XmlAttribute("Fk_Ano")> _
		Public Property Fk_Ano() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Ano, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_AnoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Ano)
				If Not value Then
					SetColumnValue(Columns.Fk_Ano, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Ano, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' Returns 0 when FK_MatrizModuloVocacional is NULL. The setter cannot store NULL, so
		''' clearing goes through Fk_MatrizModuloVocacionalHasValue = False.
		''' </summary>
		<XmlAttribute("Fk_MatrizModuloVocacional")> _
		Public Property Fk_MatrizModuloVocacional() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizModuloVocacional, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizModuloVocacionalHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizModuloVocacional)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizModuloVocacional, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizModuloVocacional, 0)
				End If
			End Set
		End Property

		''' <summary>
		''' A NULL DeletedOn reads as 1 January 1900 rather than DateTime.MinValue. A row whose
		''' column is NULL therefore looks the same here as one storing 1900-01-01;
		''' DeletedOnHasValue separates them. XML output carries 1900-01-01 for NULL.
		''' </summary>
		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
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

		''' <summary>
		''' Example: if DeletedOn is NULL and this is set True, it becomes 1900-01-01 00:00. If
		''' DeletedOn is already set and this is set True, it is kept. Setting False makes it NULL.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Position 0 matches the first Columns.Add in GetTableSchema, and each typed column
		''' property here depends on that order.
		''' </summary>
		Public Shared ReadOnly Property Pk_DistribuicaoModuloVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CargaHorariaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_AnoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizModuloVocacionalColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' Index 4 is the last column. Adding one in GetTableSchema would need a new property at
		''' index 5.
		''' </summary>
		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' The values must equal the ColumnName strings in GetTableSchema, PK_ and FK_ casing
		''' included, because the properties pass them straight to GetColumnValue and
		''' SetColumnValue.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Satisfies the rule that a VB Structure declares at least one instance member, since
			''' shared fields do not count. Nothing reads this field.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_DistribuicaoModuloVocacional As String = "PK_DistribuicaoModuloVocacional"
			Public Shared CargaHoraria As String = "CargaHoraria"
			Public Shared Fk_Ano As String = "FK_Ano"
			Public Shared Fk_MatrizModuloVocacional As String = "FK_MatrizModuloVocacional"
			Public Shared DeletedOn As String = "DeletedOn"
		End Structure
#End Region
	End Class
End Namespace
