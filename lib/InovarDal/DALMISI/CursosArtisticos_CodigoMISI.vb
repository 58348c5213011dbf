Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALMISI
	''' <summary>
	''' This is an ActiveRecord class which wraps the CursosArtisticos_CodigoMISI table.
	''' </summary>
	<Serializable()> _
	Public Partial Class CursosArtisticos_CodigoMISI
		Inherits ActiveRecord(Of CursosArtisticos_CodigoMISI)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Creates an unsaved record. The schema is built first so that SetDefaults and MarkNew can
		''' work on the five columns, and MarkNew makes the next Save an insert.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' With useDatabaseDefaults False, no default step runs at all, because InitSetDefaults is
		''' not called on this path. With True, ForceDefaults runs instead.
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
		''' Loads a row by primary key. The schema and defaults are set up first, so the key column
		''' is known before LoadByKey runs.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' Loads the row matching one column value. Use the constants in Columns, for example
		''' Columns.Fk_Turma, whose value is "FK_Turma" in the database spelling.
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
		''' Builds the schema on first static access when BaseSchema is Nothing, so CreateQuery and
		''' the typed column properties need no instance.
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
		''' Runs once per type under IsSchemaInitialized. It adds five columns in the order the
		''' typed column properties index them (0 to 4), then stores the table in BaseSchema and
		''' registers it with the "SubSonicProviderMISI" provider.
		''' </summary>
		Private Shared Sub GetTableSchema()
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("CursosArtisticos_CodigoMISI", TableType.Table, DataService.GetInstance("SubSonicProviderMISI"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' An auto-increment, non-nullable Int32 key that the database fills on insert.
				Dim colvarPk_CursosArtisticos_CodigoMISI As New TableSchema.TableColumn(schema)
				colvarPk_CursosArtisticos_CodigoMISI.ColumnName = "PK_CursosArtisticos_CodigoMISI"
				colvarPk_CursosArtisticos_CodigoMISI.DataType = DbType.Int32
				colvarPk_CursosArtisticos_CodigoMISI.MaxLength = 0
				colvarPk_CursosArtisticos_CodigoMISI.AutoIncrement = True
				colvarPk_CursosArtisticos_CodigoMISI.IsNullable = False
				colvarPk_CursosArtisticos_CodigoMISI.IsPrimaryKey = True
				colvarPk_CursosArtisticos_CodigoMISI.IsForeignKey = False
				colvarPk_CursosArtisticos_CodigoMISI.IsReadOnly = False
				schema.Columns.Add(colvarPk_CursosArtisticos_CodigoMISI)

				Dim colvarCodCurso As New TableSchema.TableColumn(schema)
				colvarCodCurso.ColumnName = "CodCurso"
				colvarCodCurso.DataType = DbType.String
				colvarCodCurso.MaxLength = 0
				colvarCodCurso.AutoIncrement = False
				colvarCodCurso.IsNullable = True
				colvarCodCurso.IsPrimaryKey = False
				colvarCodCurso.IsForeignKey = False
				colvarCodCurso.IsReadOnly = False
				schema.Columns.Add(colvarCodCurso)

				Dim colvarDeletedBy As New TableSchema.TableColumn(schema)
				colvarDeletedBy.ColumnName = "DeletedBy"
				colvarDeletedBy.DataType = DbType.String
				colvarDeletedBy.MaxLength = 0
				colvarDeletedBy.AutoIncrement = False
				colvarDeletedBy.IsNullable = True
				colvarDeletedBy.IsPrimaryKey = False
				colvarDeletedBy.IsForeignKey = False
				colvarDeletedBy.IsReadOnly = False
				schema.Columns.Add(colvarDeletedBy)

				' DeletedOn is nullable in the schema. The DeletedOn property maps its null to a
				' placeholder date, and DeletedOnHasValue reports the real null state.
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

				' FK_Turma is nullable and marked as a foreign key. ForeignKeyTableName records
				' "T_Turma" as the referenced table in the schema metadata.
				Dim colvarFk_Turma As New TableSchema.TableColumn(schema)
				colvarFk_Turma.ColumnName = "FK_Turma"
				colvarFk_Turma.DataType = DbType.Int32
				colvarFk_Turma.MaxLength = 0
				colvarFk_Turma.AutoIncrement = False
				colvarFk_Turma.IsNullable = True
				colvarFk_Turma.IsPrimaryKey = False
				colvarFk_Turma.IsForeignKey = True
				colvarFk_Turma.IsReadOnly = False
				colvarFk_Turma.ForeignKeyTableName = "T_Turma"
				schema.Columns.Add(colvarFk_Turma)

				' Setting BaseSchema is what makes later reads of Schema skip the build.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderMISI").AddSchema("CursosArtisticos_CodigoMISI", schema)
			End If
		End Sub

		''' <summary>
		''' Returns a query over this table's schema. Reading Schema builds the schema if it does
		''' not exist yet.
		''' </summary>
		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_CursosArtisticos_CodigoMISI")> _
		Public Property Pk_CursosArtisticos_CodigoMISI() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_CursosArtisticos_CodigoMISI)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_CursosArtisticos_CodigoMISI, value)
			End Set
		End Property

		<XmlAttribute("CodCurso")> _
		Public Property CodCurso() As String
			Get
				Return GetColumnValue(Of String)(Columns.CodCurso)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.CodCurso, value)
			End Set
		End Property

		<XmlAttribute("DeletedBy")> _
		Public Property DeletedBy() As String
			Get
				Return GetColumnValue(Of String)(Columns.DeletedBy)
			End Get
			Set(ByVal value As String)
				SetColumnValue(Columns.DeletedBy, value)
			End Set
		End Property

		''' <summary>
		''' A null column reads as the placeholder DateTime created in the getter, never as Nothing.
		''' A caller cannot tell a stored placeholder from null without checking DeletedOnHasValue.
		''' With XmlSerializer, only this placeholder is written for a null column, because the
		''' HasValue flag is ignored.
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
		''' Gives callers the null state that the DeletedOn property hides behind its placeholder.
		''' </summary>
		<XmlIgnore()> _
		Public Property DeletedOnHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of DateTime) = GetColumnValue(Of Nullable(Of DateTime))(Columns.DeletedOn)
				' Setting False clears the column to null. Setting True writes the same
				' placeholder the getter returns, and only when the column is currently null. An
				' existing date is left unchanged.
				If Not value Then
					SetColumnValue(Columns.DeletedOn, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.DeletedOn, New DateTime(1900, 1, 1))
				End If
			End Set
		End Property

		''' <summary>
		''' A null FK_Turma reads as 0, so a stored 0 and null look alike here. Fk_TurmaHasValue
		''' separates the two cases.
		''' </summary>
		<XmlAttribute("Fk_Turma")> _
		Public Property Fk_Turma() As Integer
			Get
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_Turma, value)
			End Set
		End Property

		''' <summary>
		''' Example: with FK_Turma null, Fk_Turma reads 0 and this reads False. Setting True stores
		''' 0 and it then reads True. Setting False stores null again. Setting True when a value
		''' such as 12 is already stored changes nothing.
		''' </summary>
		<XmlIgnore()> _
		Public Property Fk_TurmaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_Turma)
				If Not value Then
					SetColumnValue(Columns.Fk_Turma, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_Turma, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' Index 0 is the first Add in GetTableSchema. Each typed column property below depends on
		''' that insertion order.
		''' </summary>
		Public Shared ReadOnly Property Pk_CursosArtisticos_CodigoMISIColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property CodCursoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedByColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

		Public Shared ReadOnly Property DeletedOnColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(3)
			End Get
		End Property

		''' <summary>
		''' FK_Turma is the fifth column added, hence index 4.
		''' </summary>
		Public Shared ReadOnly Property Fk_TurmaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(4)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' Column names in the database spelling, such as "PK_CursosArtisticos_CodigoMISI" and
		''' "FK_Turma", which differ in case from the property names. x is present only because a
		''' Visual Basic structure needs one instance member.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_CursosArtisticos_CodigoMISI As String = "PK_CursosArtisticos_CodigoMISI"
			Public Shared CodCurso As String = "CodCurso"
			Public Shared DeletedBy As String = "DeletedBy"
			Public Shared DeletedOn As String = "DeletedOn"
			Public Shared Fk_Turma As String = "FK_Turma"
		End Structure
#End Region
	End Class
End Namespace
