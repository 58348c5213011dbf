Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the P_SumariosNaoIntegradosBlocos table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SumariosNaoIntegradosBloco
		Inherits ActiveRecord(Of SumariosNaoIntegradosBloco)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. SetSQLProps runs first so the shared schema exists before
		''' SetDefaults fills in column defaults. MarkNew comes last so that a later save inserts a
		''' row instead of updating one.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults True, ForceDefaults supplies the starting values. With False,
		''' no defaults are applied at all, unlike the parameterless constructor, so the columns
		''' stay unset until they are assigned.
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
		''' Defaults are applied first, then LoadByKey fills the record from the row whose
		''' PK_SumariosNaoIntegradosBlocos equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads by a single column. columnName must match a ColumnName set in GetTableSchema, and
		''' the Columns strings below hold exactly those names.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor calls this before it touches any column value, because the record's
		''' columns come from the schema built in GetTableSchema.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		''' <summary>
		''' The IsSchemaInitialized guard makes this body run once per type, and later calls do
		''' nothing. Columns are added with the key first and FK_SumariosNaoIntegrados second, and
		''' the typed column properties read them back by those positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("P_SumariosNaoIntegradosBlocos", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_SumariosNaoIntegradosBlocos As New TableSchema.TableColumn(schema)
				colvarPk_SumariosNaoIntegradosBlocos.ColumnName = "PK_SumariosNaoIntegradosBlocos"
				colvarPk_SumariosNaoIntegradosBlocos.DataType = DbType.Int32
				colvarPk_SumariosNaoIntegradosBlocos.MaxLength = 0
				colvarPk_SumariosNaoIntegradosBlocos.AutoIncrement = True
				colvarPk_SumariosNaoIntegradosBlocos.IsNullable = False
				colvarPk_SumariosNaoIntegradosBlocos.IsPrimaryKey = True
				colvarPk_SumariosNaoIntegradosBlocos.IsForeignKey = False
				colvarPk_SumariosNaoIntegradosBlocos.IsReadOnly = False
				schema.Columns.Add(colvarPk_SumariosNaoIntegradosBlocos)

				Dim colvarFk_SumariosNaoIntegrados As New TableSchema.TableColumn(schema)
				colvarFk_SumariosNaoIntegrados.ColumnName = "FK_SumariosNaoIntegrados"
				colvarFk_SumariosNaoIntegrados.DataType = DbType.Int32
				colvarFk_SumariosNaoIntegrados.MaxLength = 0
				colvarFk_SumariosNaoIntegrados.AutoIncrement = False
				colvarFk_SumariosNaoIntegrados.IsNullable = True
				colvarFk_SumariosNaoIntegrados.IsPrimaryKey = False
				colvarFk_SumariosNaoIntegrados.IsForeignKey = False
				colvarFk_SumariosNaoIntegrados.IsReadOnly = False
				schema.Columns.Add(colvarFk_SumariosNaoIntegrados)

				' BaseSchema is what Schema returns. The same description is registered under the
				' table name with the SubSonicProviderEnsinoBasico provider, so queries through
				' that provider can find it.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("P_SumariosNaoIntegradosBlocos", schema)
			End If
		End Sub

		''' <summary>
		''' Going through Schema rather than BaseSchema builds the table description if no record
		''' exists yet, so a query can be the first use of this type.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SumariosNaoIntegradosBlocos")> _
		Public Property Pk_SumariosNaoIntegradosBlocos() As Integer
			Get
				' Read as a plain Integer because the key column is declared non-nullable and
				' auto-incrementing.
				Return GetColumnValue(Of Integer)(Columns.Pk_SumariosNaoIntegradosBlocos)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SumariosNaoIntegradosBlocos, value)
			End Set
		End Property

		<XmlAttribute("Fk_SumariosNaoIntegrados")> _
		Public Property Fk_SumariosNaoIntegrados() As Integer
			Get
				' A NULL foreign key comes back as 0, so a 0 here does not prove that 0 is stored.
				' Fk_SumariosNaoIntegradosHasValue tells the two apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumariosNaoIntegrados)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SumariosNaoIntegrados, value)
			End Set
		End Property

		''' <summary>
		''' Left out of XML. Setting False stores NULL. Setting True replaces only a NULL with 0 and
		''' leaves any stored number alone, so NULL becomes 0 but 42 stays 42.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_SumariosNaoIntegradosHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumariosNaoIntegrados) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SumariosNaoIntegrados)
				If Not value Then
					SetColumnValue(Columns.Fk_SumariosNaoIntegrados, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SumariosNaoIntegrados, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_SumariosNaoIntegradosBlocosColumn() As TableSchema.TableColumn
			Get
				' Index 0 is correct only while the key is the first column added in
				' GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SumariosNaoIntegradosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic Structure must declare at least one instance field, and x supplies
			''' it. The shared strings hold the exact ColumnName values from GetTableSchema and are
			''' the keys passed to GetColumnValue and SetColumnValue.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_SumariosNaoIntegradosBlocos As String = "PK_SumariosNaoIntegradosBlocos"
			Public Shared Fk_SumariosNaoIntegrados As String = "FK_SumariosNaoIntegrados"
		End Structure
#End Region
	End Class
End Namespace
