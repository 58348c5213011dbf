Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DAL
	''' <summary>
	''' This is an ActiveRecord class which wraps the D_SituacaoMatriculaNivelEnsino table.
	''' </summary>
	<Serializable()> _
	Public Partial Class SituacaoMatriculaNivelEnsino
		Inherits ActiveRecord(Of SituacaoMatriculaNivelEnsino)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Maps D_SituacaoMatriculaNivelEnsino onto a SubSonic ActiveRecord. It is a link table
		''' whose rows pair a C_NivelEnsino key with a D_SituacaoMatricula key. As in the other
		''' records, each constructor builds the shared schema through SetSQLProps before defaults,
		''' MarkNew or a load, and the Schema getter builds it on demand for shared callers. Both
		''' foreign keys are nullable. Each therefore has an Integer property that reads NULL as 0
		''' and a HasValue property that tells NULL from 0 and can clear the column or seed it.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' True applies ForceDefaults instead of SetDefaults and False applies neither. The new
		''' link row has no keys until they are set.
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
		''' keyID is the link row's own PK_SituacaoMatriculaNivelEnsino, not a level or situation
		''' key. To load by one of those, use the two-argument constructor with
		''' Columns.Fk_SituacaoMatricula or Columns.Fk_NivelEnsino.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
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
				' Building lazily here lets CreateQuery and the typed column accessors run before
				' any link row is constructed.
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' The guard keeps the build and the provider registration to one pass per type.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("D_SituacaoMatriculaNivelEnsino", TableType.Table, DataService.GetInstance("SubSonicProvider"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' The Add order sets the indexes read below: 0 for the key, 1 for FK_NivelEnsino,
				' 2 for FK_SituacaoMatricula.
				Dim colvarPk_SituacaoMatriculaNivelEnsino As New TableSchema.TableColumn(schema)
				colvarPk_SituacaoMatriculaNivelEnsino.ColumnName = "PK_SituacaoMatriculaNivelEnsino"
				colvarPk_SituacaoMatriculaNivelEnsino.DataType = DbType.Int32
				colvarPk_SituacaoMatriculaNivelEnsino.MaxLength = 0
				colvarPk_SituacaoMatriculaNivelEnsino.AutoIncrement = True
				colvarPk_SituacaoMatriculaNivelEnsino.IsNullable = False
				colvarPk_SituacaoMatriculaNivelEnsino.IsPrimaryKey = True
				colvarPk_SituacaoMatriculaNivelEnsino.IsForeignKey = False
				colvarPk_SituacaoMatriculaNivelEnsino.IsReadOnly = False
				schema.Columns.Add(colvarPk_SituacaoMatriculaNivelEnsino)

				Dim colvarFk_NivelEnsino As New TableSchema.TableColumn(schema)
				colvarFk_NivelEnsino.ColumnName = "FK_NivelEnsino"
				colvarFk_NivelEnsino.DataType = DbType.Int32
				colvarFk_NivelEnsino.MaxLength = 0
				colvarFk_NivelEnsino.AutoIncrement = False
				colvarFk_NivelEnsino.IsNullable = True
				colvarFk_NivelEnsino.IsPrimaryKey = False
				colvarFk_NivelEnsino.IsForeignKey = True
				colvarFk_NivelEnsino.IsReadOnly = False
				' Each foreign key records its target table. Neither key is required, so a row may
				' carry a level without a situation, or the reverse.
				colvarFk_NivelEnsino.ForeignKeyTableName = "C_NivelEnsino"
				schema.Columns.Add(colvarFk_NivelEnsino)

				Dim colvarFk_SituacaoMatricula As New TableSchema.TableColumn(schema)
				colvarFk_SituacaoMatricula.ColumnName = "FK_SituacaoMatricula"
				colvarFk_SituacaoMatricula.DataType = DbType.Int32
				colvarFk_SituacaoMatricula.MaxLength = 0
				colvarFk_SituacaoMatricula.AutoIncrement = False
				colvarFk_SituacaoMatricula.IsNullable = True
				colvarFk_SituacaoMatricula.IsPrimaryKey = False
				colvarFk_SituacaoMatricula.IsForeignKey = True
				colvarFk_SituacaoMatricula.IsReadOnly = False
				' This key points at D_SituacaoMatricula, whose key values are the ones named by
				' that class's Estado enum and constants.
				colvarFk_SituacaoMatricula.ForeignKeyTableName = "D_SituacaoMatricula"
				schema.Columns.Add(colvarFk_SituacaoMatricula)

				BaseSchema = schema
				DataService.Providers("SubSonicProvider").AddSchema("D_SituacaoMatriculaNivelEnsino", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_SituacaoMatriculaNivelEnsino")> _
		Public Property Pk_SituacaoMatriculaNivelEnsino() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_SituacaoMatriculaNivelEnsino)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_SituacaoMatriculaNivelEnsino, value)
			End Set
		End Property

		<XmlAttribute("Fk_NivelEnsino")> _
		Public Property Fk_NivelEnsino() As Integer
			Get
				' Because NULL reads as 0, a row with no level and a row whose level key is 0 look
				' the same here. Fk_NivelEnsinoHasValue separates them.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_NivelEnsino, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_NivelEnsinoHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False clears the column to NULL. True seeds 0 only into a NULL column, so a
				' stored level such as 2 survives setting HasValue to True.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_NivelEnsino)
				If Not value Then
					SetColumnValue(Columns.Fk_NivelEnsino, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_NivelEnsino, 0)
				End If
			End Set
		End Property

		<XmlAttribute("Fk_SituacaoMatricula")> _
		Public Property Fk_SituacaoMatricula() As Integer
			Get
				' The same NULL-to-0 rule applies here. With FK_SituacaoMatricula NULL this
				' returns 0, which is none of the values from 1 to 6 that SituacaoMatricula's
				' Estado enum and constants use.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_SituacaoMatricula, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_SituacaoMatriculaHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' False writes NULL, and True writes 0 only if the column is NULL, so an existing
				' situation key such as 3 is kept.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_SituacaoMatricula)
				If Not value Then
					SetColumnValue(Columns.Fk_SituacaoMatricula, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_SituacaoMatricula, 0)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		''' <summary>
		''' These indexes must track the Add order in GetTableSchema.
		''' </summary>
		Public Shared ReadOnly Property Pk_SituacaoMatriculaNivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_NivelEnsinoColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_SituacaoMatriculaColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		''' <summary>
		''' These strings must match the ColumnName values in GetTableSchema. The field x is the
		''' instance member that a Visual Basic structure requires.
		''' </summary>
		Public Structure Columns
			Dim x As Integer
			Public Shared Pk_SituacaoMatriculaNivelEnsino As String = "PK_SituacaoMatriculaNivelEnsino"
			Public Shared Fk_NivelEnsino As String = "FK_NivelEnsino"
			Public Shared Fk_SituacaoMatricula As String = "FK_SituacaoMatricula"
		End Structure
#End Region
	End Class
End Namespace
