Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALVENC
	''' <summary>
	''' This is an ActiveRecord class which wraps the FicheiroSSValores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class FicheiroSSValore
		Inherits ActiveRecord(Of FicheiroSSValore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds the schema, applies SetDefaults and marks the record new, so a later save inserts
		''' a FicheiroSSValores row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips SetDefaults. Defaults are applied only via ForceDefaults when useDatabaseDefaults
		''' is True.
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
		''' Loads the row whose PK_FicheiroSSValore key equals keyID, without marking it new.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should be a Columns string so it matches a schema column name.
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
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				' Builds the schema on first access so shared members work before any instance
				' exists.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' Built and registered once; subsequent calls leave BaseSchema as it is.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("FicheiroSSValores", TableType.Table, DataService.GetInstance("SubSonicProviderVencimentos"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' NomeBeneficiario is added first (index 0) and the key second (index 1). The
				' typed column properties depend on that order.
				Dim colvarNomeBeneficiario As New TableSchema.TableColumn(schema)
				colvarNomeBeneficiario.ColumnName = "NomeBeneficiario"
				colvarNomeBeneficiario.DataType = DbType.String
				colvarNomeBeneficiario.MaxLength = 0
				colvarNomeBeneficiario.AutoIncrement = False
				colvarNomeBeneficiario.IsNullable = True
				colvarNomeBeneficiario.IsPrimaryKey = False
				colvarNomeBeneficiario.IsForeignKey = False
				colvarNomeBeneficiario.IsReadOnly = False
				schema.Columns.Add(colvarNomeBeneficiario)

				' The primary key is non-nullable and auto-increment, so the database supplies its
				' value on insert.
				Dim colvarPk_FicheiroSSValore As New TableSchema.TableColumn(schema)
				colvarPk_FicheiroSSValore.ColumnName = "PK_FicheiroSSValore"
				colvarPk_FicheiroSSValore.DataType = DbType.Int32
				colvarPk_FicheiroSSValore.MaxLength = 0
				colvarPk_FicheiroSSValore.AutoIncrement = True
				colvarPk_FicheiroSSValore.IsNullable = False
				colvarPk_FicheiroSSValore.IsPrimaryKey = True
				colvarPk_FicheiroSSValore.IsForeignKey = False
				colvarPk_FicheiroSSValore.IsReadOnly = False
				schema.Columns.Add(colvarPk_FicheiroSSValore)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderVencimentos").AddSchema("FicheiroSSValores", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("NomeBeneficiario")> _
		Public Property NomeBeneficiario() As String
			Get
				' String columns need no placeholder: a null is returned to the caller as Nothing
				' rather than mapped to an empty value. For that reason, no HasValue companion
				' exists for this column.
				Return GetColumnValue(Of String)(Columns.NomeBeneficiario)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.NomeBeneficiario, value)
			End Set
		End Property

		<XmlAttribute("Pk_FicheiroSSValore")> _
		Public Property Pk_FicheiroSSValore() As Integer
			Get
				' The key is non-nullable, so it is read directly as Integer.
				Return GetColumnValue(Of Integer)(Columns.Pk_FicheiroSSValore)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_FicheiroSSValore, value)
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property NomeBeneficiarioColumn() As TableSchema.TableColumn
			Get
				' Index 0 matches the first Add in GetTableSchema.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Pk_FicheiroSSValoreColumn() As TableSchema.TableColumn
			Get
				' Index 1 is the primary key, the second column added.
				Return Schema.Columns(1)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A structure must declare an instance member, which this field provides.
			''' Pk_FicheiroSSValore holds the schema spelling PK_FicheiroSSValore.
			''' </summary>
			Dim x As Integer
			Public Shared NomeBeneficiario As String = "NomeBeneficiario"
			Public Shared Pk_FicheiroSSValore As String = "PK_FicheiroSSValore"
		End Structure
#End Region
	End Class
End Namespace
