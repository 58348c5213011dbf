Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALIDENT
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_TipoFiltroValores table.
	''' </summary>
	<Serializable()> _
	Public Partial Class TipoFiltroValore
		Inherits ActiveRecord(Of TipoFiltroValore)

#Region ".ctors and Default Settings"
		''' <summary>
		''' SetSQLProps must run first, because SetDefaults, MarkNew and every column accessor
		''' resolve columns through the shared schema. The new instance is unsaved, so saving it
		''' inserts a row.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' This constructor skips SetDefaults. True applies ForceDefaults; False applies neither
		''' default step. In both cases the record is marked new.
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
		''' After defaults are set, LoadByKey fills this instance from the row whose
		''' PK_TipoFiltroValores equals keyID.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName should come from the Columns structure, for example Columns.Fk_TipoFiltro,
		''' whose value is "FK_TipoFiltro".
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Called by every constructor and by the Schema getter. GetTableSchema does its work only
		''' while the schema is uninitialized.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' The first read builds the schema if no instance has been created. CreateQuery and all
		''' the typed column properties depend on this.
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
		''' The schema is built once and stored both in BaseSchema and in the
		''' SubSonicProviderIdentificacao provider under "D_TipoFiltroValores". The nine Add calls
		''' run in a fixed order that gives the indexes 0 through 8: key, ColunaCol, ColunaOp,
		''' ColunaOrd, ColunaPos, ColunaVal, ColunaVis, DeletedOn, FK_TipoFiltro. The typed column
		''' properties rely on those positions.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_TipoFiltroValores", TableType.Table, DataService.GetInstance("SubSonicProviderIdentificacao"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				Dim colvarPk_TipoFiltroValores As New TableSchema.TableColumn(schema)
				colvarPk_TipoFiltroValores.ColumnName = "PK_TipoFiltroValores"
				colvarPk_TipoFiltroValores.DataType = DbType.Int32
				colvarPk_TipoFiltroValores.MaxLength = 0
				' Auto-increment and not nullable: the key value of a new row comes from the
				' database on insert.
				colvarPk_TipoFiltroValores.AutoIncrement = True
				colvarPk_TipoFiltroValores.IsNullable = False
				colvarPk_TipoFiltroValores.IsPrimaryKey = True
				colvarPk_TipoFiltroValores.IsForeignKey = False
				colvarPk_TipoFiltroValores.IsReadOnly = False
				schema.Columns.Add(colvarPk_TipoFiltroValores)

				' All six Coluna columns are nullable strings, and their properties return
				' whatever text is stored without conversion.
				Dim colvarColunaCol As New TableSchema.TableColumn(schema)
				colvarColunaCol.ColumnName = "ColunaCol"
				colvarColunaCol.DataType = DbType.String
				colvarColunaCol.MaxLength = 0
				colvarColunaCol.AutoIncrement = False
				colvarColunaCol.IsNullable = True
				colvarColunaCol.IsPrimaryKey = False
				colvarColunaCol.IsForeignKey = False
				colvarColunaCol.IsReadOnly = False
				schema.Columns.Add(colvarColunaCol)

				Dim colvarColunaOp As New TableSchema.TableColumn(schema)
				colvarColunaOp.ColumnName = "ColunaOp"
				colvarColunaOp.DataType = DbType.String
				colvarColunaOp.MaxLength = 0
				colvarColunaOp.AutoIncrement = False
				colvarColunaOp.IsNullable = True
				colvarColunaOp.IsPrimaryKey = False
				colvarColunaOp.IsForeignKey = False
				colvarColunaOp.IsReadOnly = False
				schema.Columns.Add(colvarColunaOp)

				Dim colvarColunaOrd As New TableSchema.TableColumn(schema)
				colvarColunaOrd.ColumnName = "ColunaOrd"
				colvarColunaOrd.DataType = DbType.String
				colvarColunaOrd.MaxLength = 0
				colvarColunaOrd.AutoIncrement = False
				colvarColunaOrd.IsNullable = True
				colvarColunaOrd.IsPrimaryKey = False
				colvarColunaOrd.IsForeignKey = False
				colvarColunaOrd.IsReadOnly = False
				schema.Columns.Add(colvarColunaOrd)

				Dim colvarColunaPos As New TableSchema.TableColumn(schema)
				colvarColunaPos.ColumnName = "ColunaPos"
				colvarColunaPos.DataType = DbType.String
				colvarColunaPos.MaxLength = 0
				colvarColunaPos.AutoIncrement = False
				colvarColunaPos.IsNullable = True
				colvarColunaPos.IsPrimaryKey = False
				colvarColunaPos.IsForeignKey = False
				colvarColunaPos.IsReadOnly = False
				schema.Columns.Add(colvarColunaPos)

				Dim colvarColunaVal As New TableSchema.TableColumn(schema)
				colvarColunaVal.ColumnName = "ColunaVal"
				colvarColunaVal.DataType = DbType.String
				colvarColunaVal.MaxLength = 0
				colvarColunaVal.AutoIncrement = False
				colvarColunaVal.IsNullable = True
				colvarColunaVal.IsPrimaryKey = False
				colvarColunaVal.IsForeignKey = False
				colvarColunaVal.IsReadOnly = False
				schema.Columns.Add(colvarColunaVal)

				Dim colvarColunaVis As New TableSchema.TableColumn(schema)
				colvarColunaVis.ColumnName = "ColunaVis"
				colvarColunaVis.DataType = DbType.String
				colvarColunaVis.MaxLength = 0
				colvarColunaVis.AutoIncrement = False
				colvarColunaVis.IsNullable = True
				colvarColunaVis.IsPrimaryKey = False
				colvarColunaVis.IsForeignKey = False
				colvarColunaVis.IsReadOnly = False
				schema.Columns.Add(colvarColunaVis)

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

				' This nullable integer is flagged as a foreign key, so a row may have no filter
				' type at all.
				Dim colvarFk_TipoFiltro As New TableSchema.TableColumn(schema)
				colvarFk_TipoFiltro.ColumnName = "FK_TipoFiltro"
				colvarFk_TipoFiltro.DataType = DbType.Int32
				colvarFk_TipoFiltro.MaxLength = 0
				colvarFk_TipoFiltro.AutoIncrement = False
				colvarFk_TipoFiltro.IsNullable = True
				colvarFk_TipoFiltro.IsPrimaryKey = False
				colvarFk_TipoFiltro.IsForeignKey = True
				colvarFk_TipoFiltro.IsReadOnly = False
				' The referenced table name must match the name TipoFiltro registers its own
				' schema under, "D_TipoFiltro".
				colvarFk_TipoFiltro.ForeignKeyTableName = "D_TipoFiltro"
				schema.Columns.Add(colvarFk_TipoFiltro)

				BaseSchema = schema
				DataService.Providers("SubSonicProviderIdentificacao").AddSchema("D_TipoFiltroValores", schema)
			End If
		End Sub

		''' <summary>
		''' A query built from Schema, so it works even before any record exists.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_TipoFiltroValores")> _
		Public Property Pk_TipoFiltroValores() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_TipoFiltroValores)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_TipoFiltroValores, value)
			End Set
		End Property

		<XmlAttribute("ColunaCol")> _
		Public Property ColunaCol() As String
			Get
				Return GetColumnValue(Of String)(Columns.ColunaCol)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ColunaCol, value)
			End Set
		End Property

		<XmlAttribute("ColunaOp")> _
		Public Property ColunaOp() As String
			Get
				Return GetColumnValue(Of String)(Columns.ColunaOp)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ColunaOp, value)
			End Set
		End Property

		<XmlAttribute("ColunaOrd")> _
		Public Property ColunaOrd() As String
			Get
				Return GetColumnValue(Of String)(Columns.ColunaOrd)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ColunaOrd, value)
			End Set
		End Property

		<XmlAttribute("ColunaPos")> _
		Public Property ColunaPos() As String
			Get
				Return GetColumnValue(Of String)(Columns.ColunaPos)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ColunaPos, value)
			End Set
		End Property

		<XmlAttribute("ColunaVal")> _
		Public Property ColunaVal() As String
			Get
				Return GetColumnValue(Of String)(Columns.ColunaVal)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ColunaVal, value)
			End Set
		End Property

		<XmlAttribute("ColunaVis")> _
		Public Property ColunaVis() As String
			Get
				Return GetColumnValue(Of String)(Columns.ColunaVis)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.ColunaVis, value)
			End Set
		End Property

		<XmlAttribute("DeletedOn")> _
		Public Property DeletedOn() As DateTime
			Get
				' A null column comes back as 1 January 1900, which cannot be told apart from a
				' stored 1900-01-01; DeletedOnHasValue tells the two apart.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If columnValue Is Nothing Then
					Return New DateTime(1900, 1, 1)
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As DateTime)
				' Always stores a date. To store null, set DeletedOnHasValue to False.
				SetColumnValue(Columns.DeletedOn, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes null. True writes 1 January 1900 only when the column is currently
				' null, and otherwise keeps the existing date.
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		<XmlAttribute("Fk_TipoFiltro")> _
		Public Property Fk_TipoFiltro() As Integer
			Get
				' A null foreign key is returned as 0. So a row with no filter type reads as
				' Fk_TipoFiltro = 0, the same as a stored 0; Fk_TipoFiltroHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFiltro)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				' Stores a plain integer, so this setter cannot clear the link. Clearing goes
				' through Fk_TipoFiltroHasValue = False.
				SetColumnValue(Columns.Fk_TipoFiltro, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_TipoFiltroHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFiltro) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False sets the column to null. True on a null column stores 0, matching the
				' getter's null result. True on an existing value, for example 7, leaves 7 in
				' place.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_TipoFiltro)
				If Not value Then
					SetColumnValue(Columns.Fk_TipoFiltro, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_TipoFiltro, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Positional lookups: each index here must match the order of the Add calls in
		''' GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_TipoFiltroValoresColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaColColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaOpColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaOrdColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaPosColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaValColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(5)
			End Get
		End Property

		Public Shared ReadOnly Property ColunaVisColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(6)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(7)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_TipoFiltroColumn() As TableSchema.TableColumn
			Get
				' Index 8 is the ninth and last column added, FK_TipoFiltro.
				Return Schema.Columns(8)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Strings used to address columns in accessors, LoadByParam and queries. The key and
		''' foreign key strings use "PK_" and "FK_", while the properties are spelled Pk_ and Fk_.
		''' </summary>
		Public Structure Columns
			''' <summary>
			''' Visual Basic structures need at least one instance member.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_TipoFiltroValores As String = "PK_TipoFiltroValores"
			Public Shared ColunaCol As String = "ColunaCol"
			Public Shared ColunaOp As String = "ColunaOp"
			Public Shared ColunaOrd As String = "ColunaOrd"
			Public Shared ColunaPos As String = "ColunaPos"
			Public Shared ColunaVal As String = "ColunaVal"
			Public Shared ColunaVis As String = "ColunaVis"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Fk_TipoFiltro As String = "FK_TipoFiltro"
		End Structure
#End Region
	End Class
End Namespace
