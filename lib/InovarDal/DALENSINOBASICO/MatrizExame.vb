Option Strict Off
Option Explicit On

Imports SubSonic
Imports System.Xml.Serialization

Namespace DALENSINOBASICO
	''' <summary>
	''' This is an ActiveRecord class which wraps the C_MatrizExames table.
	''' </summary>
	<Serializable()> _
	Public Partial Class MatrizExame
		Inherits ActiveRecord(Of MatrizExame)

#Region ".ctors and Default Settings"
		''' <summary>
		''' Builds or reuses the shared table schema first, because the default and load steps that
		''' follow work by column name against it. It then applies the defaults and flags the
		''' instance as new.
		''' </summary>
		Public Sub New()
			SetSQLProps()
			InitSetDefaults()
			MarkNew()
		End Sub

		''' <summary>
		''' Skips InitSetDefaults. Defaults come only from ForceDefaults, and only when
		''' useDatabaseDefaults is True, so passing False applies no defaults before MarkNew.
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
		''' Defaults are set before LoadByKey, so values read from the row overwrite them. MarkNew
		''' is not called on this path.
		''' </summary>
		Public Sub New(ByVal keyID As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByKey(keyID)
		End Sub

		''' <summary>
		''' columnName is expected to be one of the Columns names, for example
		''' Columns.Fk_MatrizCurricular, and it is matched against columnValue.
		''' </summary>
		Public Sub New(ByVal columnName As String, ByVal columnValue As Object)
			SetSQLProps()
			InitSetDefaults()
			LoadByParam(columnName, columnValue)
		End Sub

		''' <summary>
		''' Every constructor and the Schema getter go through this one entry point to make sure the
		''' table description exists.
		''' </summary>
		Protected Shared Sub SetSQLProps()
			GetTableSchema()
		End Sub
#End Region

#Region "Schema and Query Accessor"
		''' <summary>
		''' Builds the schema on first access, so CreateQuery and the typed column properties work
		''' even before any instance has been constructed.
		''' </summary>
		Public Shared ReadOnly Property Schema() As TableSchema.Table
			Get
				If BaseSchema Is Nothing Then
					SetSQLProps()
				End If
				Return BaseSchema
			End Get
		End Property

		Private Shared Sub GetTableSchema()
			' IsSchemaInitialized guards the build, so the columns are described and registered
			' with the provider once rather than on every construction.
			If Not IsSchemaInitialized Then
				Dim schema As New TableSchema.Table("C_MatrizExames", TableType.Table, DataService.GetInstance("SubSonicProviderEnsinoBasico"))
				schema.Columns = New TableSchema.TableColumnCollection()
				schema.SchemaName = "dbo"

				' Columns are added in this order, and the typed column properties fetch them by
				' position (0 key, 1 FK_MatrizCurricular, 2 TemExame). Inserting or reordering
				' columns here shifts those indexes.
				Dim colvarPk_MatrizExames As New TableSchema.TableColumn(schema)
				colvarPk_MatrizExames.ColumnName = "PK_MatrizExames"
				colvarPk_MatrizExames.DataType = DbType.Int32
				colvarPk_MatrizExames.MaxLength = 0
				' Marked as an auto-incremented primary key, meaning the database generates its
				' value.
				colvarPk_MatrizExames.AutoIncrement = True
				colvarPk_MatrizExames.IsNullable = False
				colvarPk_MatrizExames.IsPrimaryKey = True
				colvarPk_MatrizExames.IsForeignKey = False
				colvarPk_MatrizExames.IsReadOnly = False
				schema.Columns.Add(colvarPk_MatrizExames)

				Dim colvarFk_MatrizCurricular As New TableSchema.TableColumn(schema)
				colvarFk_MatrizCurricular.ColumnName = "FK_MatrizCurricular"
				colvarFk_MatrizCurricular.DataType = DbType.Int32
				colvarFk_MatrizCurricular.MaxLength = 0
				colvarFk_MatrizCurricular.AutoIncrement = False
				colvarFk_MatrizCurricular.IsNullable = True
				colvarFk_MatrizCurricular.IsPrimaryKey = False
				colvarFk_MatrizCurricular.IsForeignKey = False
				colvarFk_MatrizCurricular.IsReadOnly = False
				schema.Columns.Add(colvarFk_MatrizCurricular)

				Dim colvarTemExame As New TableSchema.TableColumn(schema)
				colvarTemExame.ColumnName = "TemExame"
				colvarTemExame.DataType = DbType.Boolean
				colvarTemExame.MaxLength = 0
				colvarTemExame.AutoIncrement = False
				colvarTemExame.IsNullable = True
				colvarTemExame.IsPrimaryKey = False
				colvarTemExame.IsForeignKey = False
				colvarTemExame.IsReadOnly = False
				schema.Columns.Add(colvarTemExame)

				' The Schema getter returns BaseSchema. Registering the same description with the
				' named provider, under the table name, makes it known to that provider as well.
				BaseSchema = schema
				DataService.Providers("SubSonicProviderEnsinoBasico").AddSchema("C_MatrizExames", schema)
			End If
		End Sub

		Public Shared Function CreateQuery() As Query
			Return New Query(Schema)
		End Function
#End Region

#Region "Props"

		<XmlAttribute("Pk_MatrizExames")> _
		Public Property Pk_MatrizExames() As Integer
			Get
				Return GetColumnValue(Of Integer)(Columns.Pk_MatrizExames)
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Pk_MatrizExames, value)
			End Set
		End Property

		<XmlAttribute("Fk_MatrizCurricular")> _
		Public Property Fk_MatrizCurricular() As Integer
			Get
				' A null FK_MatrizCurricular reads as 0, so a 0 here can mean either null or a
				' stored 0. Use Fk_MatrizCurricularHasValue to tell them apart.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If columnValue Is Nothing Then
					Return 0
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Integer)
				SetColumnValue(Columns.Fk_MatrizCurricular, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property Fk_MatrizCurricularHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Setting False writes null. Setting True writes 0 only when the column is null
				' and leaves an existing value alone. Example: column null, set True, then the
				' column holds 0, the getter returns 0 and HasValue is True. Column 5, set True,
				' and it stays 5.
				Dim columnValue As Nullable(Of Integer) = GetColumnValue(Of Nullable(Of Integer))(Columns.Fk_MatrizCurricular)
				If Not value Then
					SetColumnValue(Columns.Fk_MatrizCurricular, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.Fk_MatrizCurricular, 0)
				End If
			End Set
		End Property

		<XmlAttribute("TemExame")> _
		Public Property TemExame() As Boolean
			Get
				' A null TemExame reads as False, the same result as a stored False.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemExame)
				If columnValue Is Nothing Then
					Return False
				Else
					Return columnValue.Value
				End If
			End Get
			Set(ByVal value As Boolean)
				SetColumnValue(Columns.TemExame, value)
			End Set
		End Property

		<XmlIgnore()> _
		Public Property TemExameHasValue() As Boolean
			Get
				Return GetColumnValue(Of Nullable(Of Boolean))(Columns.TemExame) IsNot Nothing
			End Get
			Set(ByVal value As Boolean)
				' Follows the same rules as the FK flag. False clears the column to null, True on
				' a null column stores False, and True on an existing value keeps that value.
				Dim columnValue As Nullable(Of Boolean) = GetColumnValue(Of Nullable(Of Boolean))(Columns.TemExame)
				If Not value Then
					SetColumnValue(Columns.TemExame, Nothing)
				ElseIf columnValue Is Nothing Then
					SetColumnValue(Columns.TemExame, False)
				End If
			End Set
		End Property
#End Region

#Region "Typed Columns"
		Public Shared ReadOnly Property Pk_MatrizExamesColumn() As TableSchema.TableColumn
			Get
				' Index 0 relies on the order in which GetTableSchema adds the columns.
				Return Schema.Columns(0)
			End Get
		End Property

		Public Shared ReadOnly Property Fk_MatrizCurricularColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(1)
			End Get
		End Property

		Public Shared ReadOnly Property TemExameColumn() As TableSchema.TableColumn
			Get
				Return Schema.Columns(2)
			End Get
		End Property

#End Region

#Region "Columns Struct"
		Public Structure Columns
			''' <summary>
			''' A Visual Basic structure must declare at least one instance member, and x provides
			''' it. The shared strings are the database column names that every property accessor
			''' passes to the base class.
			''' </summary>
			Dim x As Integer
			Public Shared Pk_MatrizExames As String = "PK_MatrizExames"
			Public Shared Fk_MatrizCurricular As String = "FK_MatrizCurricular"
			Public Shared TemExame As String = "TemExame"
		End Structure
#End Region
	End Class
End Namespace
