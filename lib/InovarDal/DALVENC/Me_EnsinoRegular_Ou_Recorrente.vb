Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the ME_EnsinoRegular_ou_Recorrente table.
	''' </summary>
	<Serializable()> _
	Public Partial Class Me_EnsinoRegular_Ou_Recorrente
		Inherits ActiveRecord(Of Me_EnsinoRegular_Ou_Recorrente)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Loads the schema first, because defaults and column tracking need it. MarkNew then makes
		''' a later save insert a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		Public Sub New(ByVal useDatabaseDefaults As Boolean)
			SetSQLProps()
			If useDatabaseDefaults Then
				' Defaults come only from ForceDefaults on this path; SetDefaults is never called
				' here.
				ForceDefaults()
			End If
			MarkNew()
		End Sub

		Private Sub InitSetDefaults()
			SetDefaults()
		End Sub

		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			' Loads by the primary key, which here is PK_EnsinoRegular_Ou_Recorrente rather than a
			' column named Id.
			LoadByKey(keyID)
		End Sub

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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				' Builds the schema once and registers it with the provider under the same table
				' name. Every constructor and Schema call this, and later calls skip the body.
				Dim schema As New TableSchema.Table("ME_EnsinoRegular_ou_Recorrente", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Codigo is added at index 0 and the key at index 1. CodigoColumn and
				' Pk_EnsinoRegular_Ou_RecorrenteColumn depend on this order.
				Dim colvarCodigo As New TableSchema.TableColumn(schema)
				colvarCodigo.ColumnName = "Codigo"
				colvarCodigo.DataType = DbType.String
				colvarCodigo.MaxLength = 0
				colvarCodigo.AutoIncrement = False
				' Codigo allows NULL, so a row may have no code.
				colvarCodigo.IsNullable = True
				colvarCodigo.IsPrimaryKey = False
				colvarCodigo.IsForeignKey = False
				colvarCodigo.IsReadOnly = False
				schema.Columns.Add(colvarCodigo)

				Dim colvarPk_EnsinoRegular_Ou_Recorrente As New TableSchema.TableColumn(schema)
				' The database column name is spelled with an upper-case PK, while the property
				' and its XML attribute use Pk. The Columns entry carries the database spelling.
				colvarPk_EnsinoRegular_Ou_Recorrente.ColumnName = "PK_EnsinoRegular_Ou_Recorrente"
				colvarPk_EnsinoRegular_Ou_Recorrente.DataType = DbType.Int32
				colvarPk_EnsinoRegular_Ou_Recorrente.MaxLength = 0
				' This auto-increment key is generated by the database on insert.
				colvarPk_EnsinoRegular_Ou_Recorrente.AutoIncrement = True
				colvarPk_EnsinoRegular_Ou_Recorrente.IsNullable = False
				colvarPk_EnsinoRegular_Ou_Recorrente.IsPrimaryKey = True
				colvarPk_EnsinoRegular_Ou_Recorrente.IsForeignKey = False
				colvarPk_EnsinoRegular_Ou_Recorrente.IsReadOnly = False
				schema.Columns.Add(colvarPk_EnsinoRegular_Ou_Recorrente)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("ME_EnsinoRegular_ou_Recorrente", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Codigo")> _
		Public Property Codigo() As String
			Get
				Return GetColumnValue(Of String)(Columns.Codigo)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.Codigo, value)
			End Set
		End Property

		''' <summary>
		''' The XML attribute name follows the property spelling Pk_, not the column's PK_, so
		''' serialized XML uses a different name from the database column.
		''' </summary>
		<XmlAttribute("Pk_EnsinoRegular_Ou_Recorrente")> _
		Public Property Pk_EnsinoRegular_Ou_Recorrente() As Integer
			Get
				' The column is looked up through Columns.Pk_EnsinoRegular_Ou_Recorrente, whose
				' value is the database spelling.
				Return GetColumnValue(Of Integer)(Columns.Pk_EnsinoRegular_Ou_Recorrente)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_EnsinoRegular_Ou_Recorrente, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property CodigoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_EnsinoRegular_Ou_RecorrenteColumn() As TableSchema.TableColumn
			Get
				' Index 1 holds the key only because it is added second in GetTableSchema.
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' This unused field satisfies the VB rule that a structure needs at least one instance
			''' field.
			''' </summary>
			Dim x As Integer
			Public Shared Codigo As String = "Codigo"
			''' <summary>
			''' The value keeps the upper-case PK_ so that it equals the ColumnName set in
			''' GetTableSchema.
			''' </summary>
			Public Shared Pk_EnsinoRegular_Ou_Recorrente As String = "PK_EnsinoRegular_Ou_Recorrente"
		End Structure
#End Region
	End Class
End Namespace
